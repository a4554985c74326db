' Defines fixed-layout records for illiquid scrip, scrip-wise exposure, open interest, circuit
' observation, shortage and commodity margin data, each laid out field by field so it can be
' marshalled to or from a flat byte block. Text is held in fixed-width ASCII byte arrays: the
' setters space-pad or cut the string to the declared SizeConst, and the getters pass the bytes to
' Byte2String from mdlCommon. Many money and rate fields are stored as Long counts of hundredths
' behind Single properties that multiply by 100 on write and divide by 100 on read. Only the
' declared fields, in declaration order, make up the binary layout, and properties add no bytes.
' Option Strict Off is what lets those setters assign a Single product straight to a Long.
Option Strict Off
Option Explicit On

Imports System.Text
Imports xHawkEyeStructures.mdlCommon
Imports System.Runtime.InteropServices

Partial Public Module mdlStructures


    ''' <summary>
    ''' Sequential layout with Pack:=2 places each field right after the previous one, aligned to at
    ''' most two bytes. The text arrays total 151 bytes (10+10+50+10+15+50+4+2), so BOD starts at
    ''' offset 152 after one pad byte. Reordering, resizing or inserting a field shifts every offset
    ''' after it, and anything reading the same bytes would then see different values.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=2)> _
    Public Structure stIlliquidScripData
        ''' <summary>
        ''' Each array is Nothing in a new structure until its setter runs or marshalling fills it.
        ''' The setters always produce exactly SizeConst bytes, which is the embedded array length
        ''' that ByValArray marshalling expects.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _ScripCodeNse() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Private _Exch() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Private _Series() As Byte
        ''' <summary>
        ''' The numeric fields here are raw, with no scaling property. A VB Long is 8 bytes, so each
        ''' one takes 8 bytes in the block.
        ''' </summary>
        Public BOD As Long
        Public Rate As Long
        Public BuyQty As Long
        Public BuyAvgRate As Long
        Public SellQty As Long
        Public SellAvgRate As Long
        Public NetQty As Long
        Public NetAmt As Long
        Public OurQty As Long
        Public ExchQty As Long
        ''' <summary>
        ''' QtyPerC is the only 4-byte float in this record and sits between Long fields, so
        ''' changing its type moves TerminalID and every field after it.
        ''' </summary>
        Public QtyPerC As Single
        Public TerminalID As Long
        Public LastRate As Long
        Public NetIncDec As Long
        Public OI As Long

        Public Property BranchID As String
            Get
                BranchID = Byte2String(_BranchID)
            End Get
            Set(ByVal Value As String)
                ' Padding to 11 and then removing from index 10 always leaves exactly 10
                ' characters. "B1" becomes "B1" followed by eight spaces, and a 13-character code
                ' keeps only its first 10. Encoding.ASCII writes one byte per character and
                ' substitutes '?' for anything outside ASCII, so the array is always 10 bytes. A
                ' Nothing value throws at PadRight.
                _BranchID = Encoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientCode As String
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                ' ASCIIEncoding.ASCII is the same shared Encoding.ASCII instance used above,
                ' reached through the derived class name.
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientName As String
            Get
                ClientName = Byte2String(_ClientName)
            End Get
            Set(ByVal Value As String)
                ' Same pad-then-cut rule at a width of 50: a 60-character name keeps its first 50
                ' characters, and a short one is space-filled to 50.
                _ClientName = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property ScripCode As String
            Get
                ScripCode = Byte2String(_ScripCode)
            End Get
            Set(ByVal Value As String)
                _ScripCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ScripCodeNse As String
            Get
                ScripCodeNse = Byte2String(_ScripCodeNse)
            End Get
            Set(ByVal Value As String)
                ' The NSE code field is 15 bytes wide, so padding goes to 16 before the cut at 15.
                _ScripCodeNse = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property


        Public Property SymbolSeries As String
            Get
                SymbolSeries = Byte2String(_SymbolSeries)
            End Get
            Set(ByVal Value As String)
                _SymbolSeries = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property Exch As String
            Get
                Exch = Byte2String(_Exch)
            End Get
            Set(ByVal Value As String)
                ' Only four characters are kept, so a longer exchange text is silently shortened,
                ' and a shorter one is stored with trailing spaces.
                _Exch = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(5).Remove(4))
            End Set
        End Property

        Public Property Series As String
            Get
                Series = Byte2String(_Series)
            End Get
            Set(ByVal Value As String)
                ' A two-character field: "E" is stored as "E" plus a space, and "EQX" is stored as
                ' "EQ".
                _Series = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(3).Remove(2))
            End Set
        End Property


    End Structure

#Region "Script Wise Exposure"
    ''' <summary>
    ''' The text arrays here total 95 bytes (10+10+10+15+50), so TokenNo starts at 96 after one pad
    ''' byte. As a 4-byte Integer it is followed by BOD at 100 and the remaining Longs every 8
    ''' bytes.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=2)> _
    Public Structure stScripWiseQtyData

        ''' <summary>
        ''' _BranchCode is Public while the other arrays are Private, so callers can assign bytes
        ''' directly and skip the setter's width handling. Any array assigned that way still has to
        ''' be exactly 10 bytes for marshalling.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public _BranchCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        ''' <summary>
        ''' In memory the BSE code precedes the NSE code, even though the properties below list NSE
        ''' first. Only field order counts for layout.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BSEScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _NSEScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries() As Byte
        Public TokenNo As Integer
        ''' <summary>
        ''' One declaration line creates four separate Long fields, laid out in the order written.
        ''' </summary>
        Public BOD, BuyQty, SellQty, NetQty As Long
        ''' <summary>
        ''' These private Longs hold hundredths and are reached only through the Single properties
        ''' below, which apply the factor of 100.
        ''' </summary>
        Private _Rate As Long
        Private _BuyPrice As Long
        Private _SellPrice As Long
        Private _LastRate As Long
        Private _BODValue As Long
        Private _BuyValue As Long
        Private _SellValue As Long
        Private _NetValue As Long


        Public Property BranchCode As String
            Get
                BranchCode = Byte2String(_BranchCode)
            End Get
            Set(ByVal Value As String)
                _BranchCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))

            End Set
        End Property

        Public Property ClientCode As String
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property NSEScripCode As String
            Get
                NSEScripCode = Byte2String(_NSEScripCode)
            End Get
            Set(ByVal Value As String)
                _NSEScripCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property BSEScripCode As String
            Get
                BSEScripCode = Byte2String(_BSEScripCode)
            End Get
            Set(ByVal Value As String)
                _BSEScripCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property


        Public Property SymbolSeries As String
            Get
                SymbolSeries = Byte2String(_SymbolSeries)
            End Get
            Set(ByVal Value As String)
                _SymbolSeries = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property Rate As Single
            Get
                ' Dividing by 100 uses floating division, so 12345 reads back as 123.45 rather
                ' than being truncated. The Double result is narrowed to Single on return.
                Rate = _Rate / 100
            End Get
            Set(ByVal Value As Single)
                ' Value * 100 is a Single converted to Long on assignment, which rounds to the
                ' nearest whole number with halves going to even. So 123.456 is stored as 12346
                ' and the third decimal is lost. A value large enough that the product exceeds the
                ' Long range throws an overflow.
                _Rate = (Value * 100)
            End Set
        End Property

        Public Property BuyPrice As Single
            Get
                BuyPrice = _BuyPrice / 100
            End Get
            Set(ByVal Value As Single)
                _BuyPrice = (Value * 100)
            End Set
        End Property

        Public Property SellPrice As Single
            Get
                SellPrice = _SellPrice / 100
            End Get
            Set(ByVal Value As Single)
                _SellPrice = (Value * 100)
            End Set
        End Property

        Public Property LastRate As Single
            Get
                LastRate = _LastRate / 100
            End Get
            Set(ByVal Value As Single)
                _LastRate = (Value * 100)
            End Set
        End Property

        Public Property BODValue As Single
            Get
                ' Values follow the same hundredths rule as rates: a BOD value of 2500.5 is stored
                ' as 250050.
                BODValue = _BODValue / 100
            End Get
            Set(ByVal Value As Single)
                _BODValue = (Value * 100)
            End Set
        End Property

        Public Property BuyValue As Single
            Get
                BuyValue = _BuyValue / 100
            End Get
            Set(ByVal Value As Single)
                _BuyValue = (Value * 100)
            End Set
        End Property

        Public Property SellValue As Single
            Get
                SellValue = _SellValue / 100
            End Get
            Set(ByVal Value As Single)
                _SellValue = (Value * 100)
            End Set
        End Property

        Public Property NetValue As Single
            Get
                NetValue = _NetValue / 100
            End Get
            Set(ByVal Value As Single)
                _NetValue = (Value * 100)
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Open interest record of 82 bytes: a 50-byte symbol followed by four 8-byte Longs at offsets
    ''' 50, 58, 66 and 74. DiffPercent is a raw Long with no scaling property, so its unit is
    ''' whatever the sender writes.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=2)> _
    Public Structure stOpenInterestData

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries() As Byte
        Public CurrentOI As Long
        Public PreviousOI As Long
        Public IncDecOI As Long
        Public DiffPercent As Long

        Public Property SymbolSeries As String
            Get
                SymbolSeries = Byte2String(_SymbolSeries)
            End Get
            Set(ByVal Value As String)
                _SymbolSeries = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property

    End Structure

#End Region

#Region "Circuit Observation"

    ''' <summary>
    ''' The request is 36 bytes: 25 text bytes, one pad byte, three 2-byte Shorts at 26, 28 and 30,
    ''' then a 4-byte Single at 32.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=2)> _
    Public Structure stCircuitObservRequest
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _LoginID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _NSEScripCode() As Byte
        Public iPriceBy As Short
        Public iLongShort As Short
        Public iHolding As Short
        ''' <summary>
        ''' This Single holds a value already multiplied by 100, so the float field carries
        ''' hundredths rather than the percentage itself.
        ''' </summary>
        Private _CirCuitPerC As Single

        Public Property LoginID As String
            Get
                ' This getter returns an empty string when the array was never set, as in a
                ' freshly declared request, instead of passing Nothing to Byte2String.
                ' NSEScripCode below does the same.
                If Not IsNothing(_LoginID) Then
                    LoginID = Byte2String(_LoginID)
                Else
                    LoginID = ""
                End If
            End Get
            Set(ByVal Value As String)
                _LoginID = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property NSEScripCode As String
            Get
                If Not IsNothing(_NSEScripCode) Then
                    NSEScripCode = Byte2String(_NSEScripCode)
                Else
                    NSEScripCode = ""
                End If
            End Get
            Set(ByVal Value As String)
                _NSEScripCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property CirCuitPerC As Single
            Get
                CirCuitPerC = _CirCuitPerC / 100
            End Get
            Set(ByVal Value As Single)
                ' CLng rounds Value * 100 to a whole number before it goes back into the Single
                ' field. So 5.257 is stored as 526 and reads back as 5.26, keeping percentages to
                ' two decimals.
                _CirCuitPerC = CLng(Value * 100)
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Text arrays total 83 bytes (10+15+15+6+2+15+20), so CurrecntPerC starts at 84 after one pad
    ''' byte, with thirteen Longs following.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=2)> _
    Public Structure stCircuitObservationData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _NSEScripCode() As Byte
        ''' <summary>
        ''' The BSE code is 15 bytes in this record but 10 in the exposure and shortage records, and
        ''' its setter pads to match.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _BSEScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Private _ExchType() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Private _Series() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _Observation() As Byte
        ''' <summary>
        ''' SymbolSeries is 20 bytes here against 50 in the other records, so the same symbol text
        ''' can be cut shorter in this record.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _SymbolSeries() As Byte
        Public CurrecntPerC As Long
        ''' <summary>
        ''' CirCuitPerC here is a plain Long with no property. The request's CirCuitPerC property,
        ''' by contrast, divides its stored value by 100 on read.
        ''' </summary>
        Public CirCuitPerC As Long
        Public ExchQty As Long
        Public TradedQty As Long
        Public TurnOver As Long
        Public M2M As Long
        Public LTP As Long
        Public ExchQtyNSE As Long
        Public ExchQtyBSE As Long
        Public NoofClient As Long
        Public BkdPL As Long
        Public BKDM2M As Long
        Public Haircut As Long


        Public Property ScripCode As String
            Get
                ScripCode = Byte2String(_ScripCode)
            End Get
            Set(ByVal Value As String)
                _ScripCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property NSEScripCode As String
            Get
                NSEScripCode = Byte2String(_NSEScripCode)
            End Get
            Set(ByVal Value As String)
                _NSEScripCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property BSEScripCode As String
            Get
                BSEScripCode = Byte2String(_BSEScripCode)
            End Get
            Set(ByVal Value As String)
                _BSEScripCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property Series As String
            Get
                Series = Byte2String(_Series)
            End Get
            Set(ByVal Value As String)
                _Series = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(3).Remove(2))
            End Set
        End Property

        Public Property ExchType As String
            Get
                ExchType = Byte2String(_ExchType)
            End Get
            Set(ByVal Value As String)
                ' ExchType is six characters wide, so it pads to 7 and cuts at 6.
                _ExchType = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(7).Remove(6))
            End Set
        End Property

        Public Property Observation As String
            Get
                Observation = Byte2String(_Observation)
            End Get
            Set(ByVal Value As String)
                ' Observation text is cut to 15 characters. Longer text in the record keeps only
                ' its leading part.
                _Observation = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property


        Public Property SymbolSeries As String
            Get
                SymbolSeries = Byte2String(_SymbolSeries)
            End Get
            Set(ByVal Value As String)
                _SymbolSeries = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(21).Remove(20))
            End Set
        End Property


    End Structure


#End Region

#Region "Shortage Report"

    ''' <summary>
    ''' The text block totals 198 bytes (10+10+10+15+50+1+1+40+50+1+10), an even number, so BODQty
    ''' starts at 198 with no pad byte. The five Longs end at 238, TokenNo takes 238 to 242, and
    ''' FNOM2M follows.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=2)> _
    Public Structure stShortageReportData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public _BranchCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BSEScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _NSEScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries() As Byte
        ''' <summary>
        ''' BSE, NSE and FNOAvlb are single-byte fields that hold one ASCII character each.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Private _BSE() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Private _NSE() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Private _BranchName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Private _FNOAvlb() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Exchange() As Byte
        ''' <summary>
        ''' LiqValue and FNOM2M stay as raw Longs, while the private Longs below are scaled by 100
        ''' through properties.
        ''' </summary>
        Public BODQty As Long, BuyQty As Long, SellQty As Long, NetQty As Long, LiqValue As Long
        Public TokenNo As Integer
        Public FNOM2M As Long
        Private _Rate As Long
        Private _LastRate As Long
        Private _BuyAvgRate As Long
        Private _BuyValue As Long
        Private _SellAvgRate As Long
        Private _SellValue As Long
        Private _LedBal As Long
        Private _Perc As Long
        Private _CircuitLmt As Long

        Public Property BranchCode As String
            Get
                BranchCode = Byte2String(_BranchCode)
            End Get
            Set(ByVal Value As String)
                _BranchCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientCode As String
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property Exchange As String
            Get
                Exchange = Byte2String(_Exchange)
            End Get
            Set(ByVal Value As String)
                ' Exchange is 10 characters in this record, while the commodity shortage record
                ' below holds only 5.
                _Exchange = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property BSEScripCode As String
            Get
                BSEScripCode = Byte2String(_BSEScripCode)
            End Get
            Set(ByVal Value As String)
                _BSEScripCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property NSEScripCode As String
            Get
                NSEScripCode = Byte2String(_NSEScripCode)
            End Get
            Set(ByVal Value As String)
                _NSEScripCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property SymbolSeries As String
            Get
                SymbolSeries = Byte2String(_SymbolSeries)
            End Get
            Set(ByVal Value As String)
                _SymbolSeries = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property BSE As String
            Get
                BSE = Byte2String(_BSE)
            End Get
            Set(ByVal Value As String)
                ' PadRight(2).Remove(1) keeps only the first character. "Y" stays "Y", "Yes"
                ' becomes "Y", and an empty string becomes a single space.
                _BSE = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(2).Remove(1))
            End Set
        End Property

        Public Property NSE As String
            Get
                NSE = Byte2String(_NSE)
            End Get
            Set(ByVal Value As String)
                _NSE = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(2).Remove(1))
            End Set
        End Property

        Public Property Rate As Single
            Get
                Rate = _Rate / 100
            End Get
            Set(ByVal Value As Single)
                _Rate = (Value * 100)
            End Set
        End Property

        Public Property BuyAvgRate As Single
            Get
                BuyAvgRate = _BuyAvgRate / 100
            End Get
            Set(ByVal Value As Single)
                _BuyAvgRate = (Value * 100)
            End Set
        End Property

        Public Property SellAvgRate As Single
            Get
                SellAvgRate = _SellAvgRate / 100
            End Get
            Set(ByVal Value As Single)
                _SellAvgRate = (Value * 100)
            End Set
        End Property


        Public Property BuyValue As Single
            Get
                BuyValue = _BuyValue / 100
            End Get
            Set(ByVal Value As Single)
                _BuyValue = (Value * 100)
            End Set
        End Property

        Public Property SellValue As Single
            Get
                SellValue = _SellValue / 100
            End Get
            Set(ByVal Value As Single)
                _SellValue = (Value * 100)
            End Set
        End Property

        Public Property LastRate As Single
            Get
                LastRate = _LastRate / 100
            End Get
            Set(ByVal Value As Single)
                _LastRate = (Value * 100)
            End Set
        End Property


        Public Property BranchName As String
            Get
                ' Trim drops the padding the setter adds, so a branch set as "North" reads back
                ' without 35 trailing spaces. Only BranchName and ClientName trim in this record.
                BranchName = Byte2String(_BranchName).Trim
            End Get
            Set(ByVal Value As String)
                _BranchName = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(41).Remove(40))
            End Set
        End Property

        Public Property ClientName As String
            Get
                ClientName = Byte2String(_ClientName).Trim
            End Get
            Set(ByVal Value As String)
                _ClientName = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property LedBal As Single
            Get
                LedBal = _LedBal / 100
            End Get
            Set(ByVal Value As Single)
                ' Ledger balance may be negative and still scales the same way: -250.5 is stored
                ' as -25050.
                _LedBal = (Value * 100)
            End Set
        End Property

        Public Property Perc As Single
            Get
                ' A percentage of 12.5 is kept as 1250 and read back as 12.5.
                Perc = _Perc / 100
            End Get
            Set(ByVal Value As Single)
                _Perc = (Value * 100)
            End Set
        End Property

        Public Property CircuitLmt As Single
            Get
                CircuitLmt = _CircuitLmt / 100
            End Get
            Set(ByVal Value As Single)
                ' The circuit limit is scaled here, while stCircuitObservationData carries its
                ' CirCuitPerC as an unscaled Long.
                _CircuitLmt = (Value * 100)
            End Set
        End Property

        Public Property FNOAvlb As String
            Get
                FNOAvlb = Byte2String(_FNOAvlb)
            End Get
            Set(ByVal Value As String)
                ' Same single-character rule as BSE and NSE.
                _FNOAvlb = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(2).Remove(1))
            End Set
        End Property

    End Structure


    ''' <summary>
    ''' Text arrays total 182 bytes (10+10+10+15+50+1+1+5+50+30), so BODQty starts at offset 182
    ''' with no padding. The Longs, TokenNo and the margin fields follow in declaration order.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=2)> _
    Public Structure stShortageReportCommData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public _BranchCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _NCDEXScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Private _MCX() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Private _NCDEX() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Private _Exchange() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _ClientCat() As Byte
        Public BODQty As Long, BuyQty As Long, SellQty As Long, NetQty As Long
        Public BkdPL As Long
        Public MTMPL As Long
        Public BkdMTM As Long
        Public LiqValue As Long
        Public TokenNo As Integer
        Private _Rate As Long
        Private _LastRate As Long
        Private _BuyAvgRate As Long
        Private _BuyValue As Long
        Private _SellAvgRate As Long
        Private _SellValue As Long

        Private _PriceDE As Long
        Private _GeneralDE As Long
        Private _MktLot As Long
        Private _SPANMgn As Long
        Private _ExpMgn As Long
        ''' <summary>
        ''' These three margin fields are Public and are also wrapped by scaled properties. Writing
        ''' the field stores hundredths directly, while writing the property stores units times 100,
        ''' so a single value has to go through one path or the other.
        ''' </summary>
        Public _TenderMGN As Long
        Public _ADDMGN As Long
        Public _SpecialMGN As Long
        ''' <summary>
        ''' NetValue and AllowQty are raw Longs with no property.
        ''' </summary>
        Public NetValue As Long
        Public AllowQty As Long


        Public Property BranchCode As String
            Get
                BranchCode = Byte2String(_BranchCode)
            End Get
            Set(ByVal Value As String)
                _BranchCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientCode As String
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ScripCode As String
            Get
                ScripCode = Byte2String(_ScripCode)
            End Get
            Set(ByVal Value As String)
                _ScripCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property NCDEXScripCode As String
            Get
                NCDEXScripCode = Byte2String(_NCDEXScripCode)
            End Get
            Set(ByVal Value As String)
                _NCDEXScripCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property SymbolSeries As String
            Get
                SymbolSeries = Byte2String(_SymbolSeries)
            End Get
            Set(ByVal Value As String)
                _SymbolSeries = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property MCX As String
            Get
                MCX = Byte2String(_MCX)
            End Get
            Set(ByVal Value As String)
                _MCX = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(2).Remove(1))
            End Set
        End Property

        Public Property NCDEX As String
            Get
                NCDEX = Byte2String(_NCDEX)
            End Get
            Set(ByVal Value As String)
                _NCDEX = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(2).Remove(1))
            End Set
        End Property

        Public Property Rate As Single
            Get
                Rate = _Rate / 100
            End Get
            Set(ByVal Value As Single)
                _Rate = (Value * 100)
            End Set
        End Property

        Public Property BuyAvgRate As Single
            Get
                BuyAvgRate = _BuyAvgRate / 100
            End Get
            Set(ByVal Value As Single)
                _BuyAvgRate = (Value * 100)
            End Set
        End Property

        Public Property SellAvgRate As Single
            Get
                SellAvgRate = _SellAvgRate / 100
            End Get
            Set(ByVal Value As Single)
                _SellAvgRate = (Value * 100)
            End Set
        End Property


        Public Property BuyValue As Single
            Get
                BuyValue = _BuyValue / 100
            End Get
            Set(ByVal Value As Single)
                _BuyValue = (Value * 100)
            End Set
        End Property

        Public Property SellValue As Single
            Get
                SellValue = _SellValue / 100
            End Get
            Set(ByVal Value As Single)
                _SellValue = (Value * 100)
            End Set
        End Property

        Public Property LastRate As Single
            Get
                LastRate = _LastRate / 100
            End Get
            Set(ByVal Value As Single)
                _LastRate = (Value * 100)
            End Set
        End Property

        Public Property Exchange As String
            Get
                Exchange = Byte2String(_Exchange)
            End Get
            Set(ByVal Value As String)
                ' This Exchange field is five characters wide, half the width used by
                ' stShortageReportData.
                _Exchange = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(6).Remove(5))
            End Set
        End Property


        Public Property ClientName As String
            Get
                ClientName = Byte2String(_ClientName)
            End Get
            Set(ByVal Value As String)
                _ClientName = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property ClientCat As String
            Get
                ClientCat = Byte2String(_ClientCat)
            End Get
            Set(ByVal Value As String)
                ' Client category text is kept to 30 characters.
                _ClientCat = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(31).Remove(30))
            End Set
        End Property


        Public Property PriceDE As Single
            Get
                PriceDE = _PriceDE / 100
            End Get
            Set(ByVal Value As Single)
                _PriceDE = (Value * 100)
            End Set
        End Property

        Public Property GeneralDE As Single
            Get
                GeneralDE = _GeneralDE / 100
            End Get
            Set(ByVal Value As Single)
                _GeneralDE = (Value * 100)
            End Set
        End Property

        Public Property MktLot As Single
            Get
                MktLot = _MktLot / 100
            End Get
            Set(ByVal Value As Single)
                ' The market lot is scaled like the money fields, so a lot of 50 is stored as
                ' 5000.
                _MktLot = (Value * 100)
            End Set
        End Property

        Public Property SPANMgn As Single
            Get
                SPANMgn = _SPANMgn / 100
            End Get
            Set(ByVal Value As Single)
                _SPANMgn = (Value * 100)
            End Set
        End Property

        Public Property ExpMgn As Single
            Get
                ExpMgn = _ExpMgn / 100
            End Get
            Set(ByVal Value As Single)
                _ExpMgn = (Value * 100)
            End Set
        End Property

        Public Property ADDMGN As Single
            Get
                ADDMGN = _ADDMGN / 100
            End Get
            Set(ByVal Value As Single)
                _ADDMGN = (Value * 100)
            End Set
        End Property

        Public Property TenderMGN As Single
            Get
                TenderMGN = _TenderMGN / 100
            End Get
            Set(ByVal Value As Single)
                _TenderMGN = (Value * 100)
            End Set
        End Property

        Public Property SpecialMGN As Single
            Get
                SpecialMGN = _SpecialMGN / 100
            End Get
            Set(ByVal Value As Single)
                _SpecialMGN = (Value * 100)
            End Set
        End Property

        Public ReadOnly Property TotalMgn As Single
            Get
                ' The five raw hundredth fields are added as Long values before a single division,
                ' so no rounding happens per term. For SPAN 1000.50, exposure 200.25 and zero for
                ' the rest, the sum is 120075, which reads as 1200.75. Public writes to
                ' _TenderMGN, _ADDMGN and _SpecialMGN flow straight into this total.
                TotalMgn = (_SPANMgn + _ExpMgn + _ADDMGN + _TenderMGN + _SpecialMGN) / 100

            End Get
        End Property

        Public ReadOnly Property TotalMgnCurr As Single
            Get
                ' Only the SPAN and exposure margins are counted here, leaving out the additional,
                ' tender and special parts that TotalMgn includes.
                TotalMgnCurr = (_SPANMgn + _ExpMgn) / 100
            End Get
        End Property


    End Structure


    <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=2)> _
    Partial Public Structure stCommMarginShortfallData
        ''' <summary>
        ''' Three text arrays total 70 bytes (10+10+50), so the first Long starts at offset 70 with
        ''' no padding. The MCX and NCDEX Longs follow in pairs, in declaration order.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public _BranchCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        ''' <summary>
        ''' Each of these Longs is 8 bytes in the block. The ones wrapped below hold hundredths.
        ''' </summary>
        Private _T1LedMCX As Long
        Private _T1LedNCDEX As Long
        Private _CurrLedMCX As Long
        Private _CurrLedNCDEX As Long
        Private _InitMgnMCX As Long
        Private _InitMgnNCDEX As Long
        Private _OthersMgnMCX As Long
        Private _OthersMgnNCDEX As Long
        Private _TotalMgn As Long
        Private _CollMgnMCX As Long
        Private _CollMgnNCDEX As Long
        Private _TotColl As Long
        Private _MCXMTM As Long
        Private _NCDEXMTM As Long
        Private _TotMTM As Long
        Private _MgnShortfallMCX As Long
        Private _MgnShortfallNCDEX As Long

        Public Property BranchCode As String
            Get
                BranchCode = Byte2String(_BranchCode)
            End Get
            Set(ByVal Value As String)
                _BranchCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientCode As String
            Get
                ' ClientCode trims its padding here, while BranchCode in the same record returns
                ' the bytes untrimmed.
                ClientCode = Byte2String(_ClientCode).Trim
            End Get
            Set(ByVal Value As String)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientName As String
            Get
                ClientName = Byte2String(_ClientName).Trim
            End Get
            Set(ByVal Value As String)
                _ClientName = ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property T1LedMCX As Single
            Get
                ' Ledger amounts use the hundredths rule: a T+1 ledger of 1500.75 is stored as
                ' 150075.
                T1LedMCX = _T1LedMCX / 100
            End Get
            Set(ByVal Value As Single)
                _T1LedMCX = (Value * 100)
            End Set
        End Property

        Public Property T1LedNCDEX As Single
            Get
                T1LedNCDEX = _T1LedNCDEX / 100
            End Get
            Set(ByVal Value As Single)
                _T1LedNCDEX = (Value * 100)
            End Set
        End Property

        Public Property CurrLedMCX As Single
            Get
                CurrLedMCX = _CurrLedMCX / 100
            End Get
            Set(ByVal Value As Single)
                _CurrLedMCX = (Value * 100)
            End Set
        End Property

        Public Property CurrLedNCDEX As Single
            Get
                CurrLedNCDEX = _CurrLedNCDEX / 100
            End Get
            Set(ByVal Value As Single)
                _CurrLedNCDEX = (Value * 100)
            End Set
        End Property

        Public Property InitMgnMCX As Single
            Get
                InitMgnMCX = _InitMgnMCX / 100
            End Get
            Set(ByVal Value As Single)
                ' The initial margin is scaled by 100 on write. Reading it divides by 100, so
                ' 3200.4 round-trips as 3200.4 within Single precision.
                _InitMgnMCX = (Value * 100)
            End Set
        End Property


    End Structure

#End Region

End Module
