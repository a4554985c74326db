' Declares fixed-layout records for margin shortfall, shortage, market turnover, derivative and
' stock trends, ALM and dealer codes, plus the request records that select some of them. Each
' sequential, 2-byte-packed structure keeps text in fixed-size ASCII byte arrays and numbers in
' Int16, Int32, UInt32, Int64 or Double fields, so the interop marshaler can copy a record to and
' from a flat byte buffer. String properties pad or cut their input to the array's declared size
' and read back through Byte2String. Several money and rate properties store scaled integers and
' divide on read: by 100 for amounts and by 10000 for rates. Field order and sizes fix every byte
' offset, so both producer and consumer of a record must change together.
Imports System.Runtime.InteropServices
Imports ClassLibrary
Imports System.Text

Partial Public Module mdlStructures

    Partial Public Structure stCommMarginShortfallData
        ''' <summary>
        ''' Keeps the amount as its value times 100 in the backing field and divides by 100 on read,
        ''' so 1234.56 is held as 123456 and read back as 1234.56. Every property in this structure
        ''' uses the same two-decimal scaling, so a raw backing value is never in display units.
        ''' </summary>
        Public Property InitMgnNCDEX() As Single
            Get
                Return _InitMgnNCDEX / 100
            End Get
            Set(ByVal value As Single)
                _InitMgnNCDEX = value * 100
            End Set
        End Property

        Public Property OthersMgnMCX() As Single
            Get
                Return _OthersMgnMCX / 100
            End Get
            Set(ByVal value As Single)
                _OthersMgnMCX = value * 100
            End Set
        End Property

        Public Property OthersMgnNCDEX() As Single
            Get
                Return _OthersMgnNCDEX / 100
            End Get
            Set(ByVal value As Single)
                _OthersMgnNCDEX = value * 100
            End Set
        End Property

        Public Property TotalMgn() As Single
            Get
                Return _TotalMgn / 100
            End Get
            Set(ByVal value As Single)
                _TotalMgn = value * 100
            End Set
        End Property

        Public Property CollMgnMCX() As Single
            Get
                Return _CollMgnMCX / 100
            End Get
            Set(ByVal value As Single)
                _CollMgnMCX = value * 100
            End Set
        End Property

        Public Property TotColl() As Single
            Get
                Return _TotColl / 100
            End Get
            Set(ByVal value As Single)
                _TotColl = value * 100
            End Set
        End Property

        Public Property CollMgnNCDEX() As Single
            Get
                Return _CollMgnNCDEX / 100
            End Get
            Set(ByVal value As Single)
                _CollMgnNCDEX = value * 100
            End Set
        End Property
        Public Property MCXMTM() As Single
            Get
                Return _MCXMTM / 100
            End Get
            Set(ByVal value As Single)
                _MCXMTM = value * 100
            End Set
        End Property

        Public Property NCDEXMTM() As Single
            Get
                Return _NCDEXMTM / 100
            End Get
            Set(ByVal value As Single)
                _NCDEXMTM = value * 100
            End Set
        End Property

        Public Property TotMTM() As Single
            Get
                Return _TotMTM / 100
            End Get
            Set(ByVal value As Single)
                _TotMTM = value * 100
            End Set
        End Property


        Public Property MgnShortfallMCX() As Single
            Get
                Return _MgnShortfallMCX / 100
            End Get
            Set(ByVal value As Single)
                _MgnShortfallMCX = value * 100
            End Set
        End Property


        Public Property MgnShortfallNCDEX() As Single
            Get
                Return _MgnShortfallNCDEX / 100
            End Get
            Set(ByVal value As Single)
                _MgnShortfallNCDEX = value * 100
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Sequential layout with Pack 2 places fields in declaration order with at most 2-byte
    ''' alignment padding. Moving, adding or resizing any field shifts every later byte offset,
    ''' including the private arrays and Int64 fields that have no property here.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stShortageReportCurrData
        ''' <summary>
        ''' _BranchCode is public, so it can be assigned directly, but the array must still hold
        ''' exactly 10 bytes to match SizeConst. The BranchCode setter guarantees that length.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
        Public _BranchCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
        Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
        Private _ScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=15)> _
        Private _NCDEXScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> _
        Private _SymbolSeries() As Byte
        ''' <summary>
        ''' MCX and NCDEX are one-byte fields. The setters keep only the first character of the
        ''' input, and an empty string becomes a single space.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
        Private _MCX() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
        Private _NCDEX() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)> _
        Private _Exchange() As Byte
        ''' <summary>
        ''' These Int64 and Int32 fields have no property and no scaling in this structure. They
        ''' travel in whatever units the other side of the record uses.
        ''' </summary>
        Public BODQty As Int64
        Public BuyQty As Int64
        Public SellQty As Int64
        Public NetQty As Int64
        Public BkdPL As Int64
        Public MTMPL As Int64
        Public BkdMTM As Int64
        Public LiqValue As Int64
        Public TokenNo As Int32

        ''' <summary>
        ''' These rates and amounts are stored as scaled integers and exposed through Single
        ''' properties. _PriceDE and _GeneralDE have no property but still take 8 bytes each in the
        ''' layout.
        ''' </summary>
        Private _Rate As Int64
        Private _LastRate As Int64
        Private _BuyAvgRate As Int64
        Private _BuyValue As Int64
        Private _SellAvgRate As Int64
        Private _SellValue As Int64
        Private _PriceDE As Int64
        Private _GeneralDE As Int64
        Private _MktLot As Int64
        Private _SPANMgn As Int64
        Private _ExpMgn As Int64
        ''' <summary>
        ''' These three margins are public raw fields and also have properties. Writing a field
        ''' directly skips the times-100 scaling, so a 250.75 margin must be assigned as 25075.
        ''' </summary>
        Public _TenderMGN As Int64
        Public _ADDMGN As Int64
        Public _SpecialMGN As Int64

        ''' <summary>
        ''' NetValue is a plain Int64 with no scaling property, unlike BuyValue and SellValue.
        ''' </summary>
        Public NetValue As Int64


        ''' <summary>
        ''' Getter hands the raw 10 bytes to Byte2String. Setter pads with spaces to 11 characters,
        ''' then removes everything from index 10 onward, giving exactly 10 characters: "B01"
        ''' becomes "B01" plus seven spaces, and a 14-character input loses its last 4. A Nothing
        ''' value throws on PadRight.
        ''' </summary>
        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                ' Padding to length 11 first guarantees the string is longer than 10 before
                ' Remove(10), so short and empty inputs also come out as 10 characters. ASCII
                ' encoding then gives one byte per character, with non-ASCII characters encoded as
                ' '?', so the array length matches SizeConst. Every string setter in this file
                ' follows the same pad-then-cut pattern with its own size.
                _BranchCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property


        Public Property ScripCode() As String
            Get
                Return Byte2String(_ScripCode)
            End Get
            Set(ByVal value As String)
                _ScripCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property


        Public Property NCDEXScripCode() As String
            Get
                Return Byte2String(_NCDEXScripCode)
            End Get
            Set(ByVal value As String)
                ' Same pattern with a 15-byte array, so the stored code is always 15 characters.
                _NCDEXScripCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(15 + 1).Remove(15))
            End Set
        End Property


        Public Property SymbolSeries() As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(ByVal value As String)
                ' 50-byte field: inputs longer than 50 characters are cut, and shorter ones are
                ' space-filled to 50.
                _SymbolSeries = ASCIIEncoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        Public Property MCX() As String
            Get
                Return Byte2String(_MCX)
            End Get
            Set(ByVal value As String)
                _MCX = ASCIIEncoding.ASCII.GetBytes(value.PadRight(1 + 1).Remove(1))
            End Set
        End Property


        Public Property NCDEX() As String
            Get
                Return Byte2String(_NCDEX)
            End Get
            Set(ByVal value As String)
                _NCDEX = ASCIIEncoding.ASCII.GetBytes(value.PadRight(1 + 1).Remove(1))
            End Set
        End Property

        ''' <summary>
        ''' Rates use four decimal places: setting 245.5 stores 2455000, and the getter divides by
        ''' 10000 to give 245.5 again. The Single is converted to Int64 on assignment, which rounds
        ''' to the nearest whole number rather than truncating, and the division yields a Double
        ''' that is narrowed back to Single.
        ''' </summary>
        Public Property Rate() As Single
            Get
                Return _Rate / 10000
            End Get
            Set(ByVal value As Single)
                _Rate = value * 10000
            End Set
        End Property
        ''' <summary>
        ''' Average buy and sell rates use the same 10000 factor as Rate, so all three must be
        ''' scaled alike by the other side.
        ''' </summary>
        Public Property BuyAvgRate() As Single
            Get
                Return _BuyAvgRate / 10000
            End Get
            Set(ByVal value As Single)
                _BuyAvgRate = value * 10000
            End Set
        End Property
        Public Property SellAvgRate() As Single
            Get
                Return _SellAvgRate / 10000
            End Get
            Set(ByVal value As Single)
                _SellAvgRate = value * 10000
            End Set
        End Property
        ''' <summary>
        ''' Values, unlike rates, use two decimal places: 1500.25 is stored as 150025.
        ''' </summary>
        Public Property BuyValue() As Single
            Get
                Return _BuyValue / 100
            End Get
            Set(ByVal value As Single)
                _BuyValue = value * 100
            End Set
        End Property
        Public Property SellValue() As Single
            Get
                Return _SellValue / 100
            End Get
            Set(ByVal value As Single)
                _SellValue = value * 100
            End Set
        End Property
        ''' <summary>
        ''' LastRate shares the four-decimal scaling of Rate, even though its field sits after _Rate
        ''' in the layout.
        ''' </summary>
        Public Property LastRate() As Single
            Get
                Return _LastRate / 10000
            End Get
            Set(ByVal value As Single)
                _LastRate = value * 10000
            End Set
        End Property


        ''' <summary>
        ''' _Exchange is declared with the other arrays near the start of the record. Only the
        ''' property sits here, and the property has no effect on byte order.
        ''' </summary>
        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange)
            End Get
            Set(ByVal value As String)
                _Exchange = ASCIIEncoding.ASCII.GetBytes(value.PadRight(5 + 1).Remove(5))
            End Set
        End Property

        ''' <summary>
        ''' The lot size is scaled by 100 like the margins, so a lot of 50 is stored as 5000.
        ''' </summary>
        Public Property MktLot() As Single
            Get
                Return _MktLot / 100
            End Get
            Set(ByVal value As Single)
                _MktLot = value * 100
            End Set
        End Property
        ''' <summary>
        ''' SPAN and exposure margins use two-decimal scaling. TotalMgn and TotalMgnCurr read their
        ''' raw fields directly.
        ''' </summary>
        Public Property SPANMgn() As Single
            Get
                Return _SPANMgn / 100
            End Get
            Set(ByVal value As Single)
                _SPANMgn = value * 100
            End Set
        End Property

        Public Property ExpMgn() As Single
            Get
                Return _ExpMgn / 100
            End Get
            Set(ByVal value As Single)
                _ExpMgn = value * 100
            End Set
        End Property

        Public Property ADDMGN() As Single
            Get
                Return _ADDMGN / 100
            End Get
            Set(ByVal value As Single)
                _ADDMGN = value * 100
            End Set
        End Property
        Public Property TenderMGN() As Single
            Get
                Return _TenderMGN / 100
            End Get
            Set(ByVal value As Single)
                _TenderMGN = value * 100
            End Set
        End Property

        Public Property SpecialMGN() As Single
            Get
                Return _SpecialMGN / 100
            End Get
            Set(ByVal value As Single)
                _SpecialMGN = value * 100
            End Set
        End Property

        ''' <summary>
        ''' Sums the five raw scaled margins before a single division. With SPAN at 1000.00,
        ''' exposure at 200.50 and the other three at zero, the raw sum 120050 gives 1200.5. It is
        ''' computed on each read and occupies no space in the layout.
        ''' </summary>
        Public ReadOnly Property TotalMgn() As Single
            Get
                Return (_SPANMgn + _ExpMgn + _ADDMGN + _TenderMGN + _SpecialMGN) / 100
            End Get
        End Property

        ''' <summary>
        ''' Counts only SPAN and exposure, leaving out the additional, tender and special margins
        ''' that TotalMgn adds. With the figures above it also returns 1200.5, but any tender margin
        ''' makes the two totals differ.
        ''' </summary>
        Public ReadOnly Property TotalMgnCurr() As Single
            Get
                Return (_SPANMgn + _ExpMgn) / 100
            End Get
        End Property

    End Structure

    ''' <summary>
    ''' Array sizes are written as 11 - 1 and 4 - 1, so the marshaled arrays hold 10 and 3 bytes.
    ''' Those are the lengths the LoginID and Exchange setters produce.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stMktStatisicsRequest
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=11 - 1)> _
        Private _LoginID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4 - 1)> _
        Private _Exchange() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
        Private _InstrumentName() As Byte
        ''' <summary>
        ''' iExpiry is an Int64 right after an Int32. With Pack 2 it starts at the next 2-byte
        ''' boundary, not an 8-byte one.
        ''' </summary>
        Public iTrends As Int32
        Public iExpiry As Int64
        Public iNoOfRecords As Int32
        ''' <summary>
        ''' A Boolean inside a structure marshals by default as a 4-byte value, not one byte, and
        ''' that counts toward the record size.
        ''' </summary>
        Public sSearchByvalue As Boolean
        ''' <summary>
        ''' These getters check for Nothing because a newly created structure holds no arrays until
        ''' a setter runs. An unset field therefore reads as an empty string instead of passing
        ''' Nothing to Byte2String.
        ''' </summary>
        Public Property LoginID() As String
            Get
                If IsNothing(_LoginID) = False Then
                    Return Byte2String(_LoginID)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _LoginID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        Public Property Exchange() As String
            Get
                If IsNothing(_Exchange) = False Then
                    Return Byte2String(_Exchange)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                ' Only 3 characters are kept, matching the 4 - 1 SizeConst above. A longer
                ' exchange name is cut to its first three characters.
                _Exchange = ASCIIEncoding.ASCII.GetBytes(value.PadRight(3 + 1).Remove(3))
            End Set
        End Property
        Public Property InstrumentName() As String
            Get
                If IsNothing(_InstrumentName) = False Then
                    Return Byte2String(_InstrumentName)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _InstrumentName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(6 + 1).Remove(6))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Only the instrument name is text. The four counts are raw Int64 values with no scaling
    ''' applied in this structure.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
   Public Structure stMarketTurnOverData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
        Private _InstrumentName() As Byte
        Public TradedQtyInLacs As Int64
        Public ContractTraded As Int64
        Public TradedvalueInCrs As Int64
        Public PCRatio As Int64

        Public Property InstrumentName() As String
            Get
                Return Byte2String(_InstrumentName)
            End Get
            Set(ByVal value As String)
                _InstrumentName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(6 + 1).Remove(6))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Text arrays total 118 bytes, so Volume starts at offset 118 and the following Int64 at 122,
    ''' because Pack 2 allows no wider alignment. Any reordering changes those offsets.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stDerivsTrendsData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
        Private _InstrumentName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)>
        Private _ScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)>
        Private _ScripName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)>
        Private _Description() As Byte
        ''' <summary>
        ''' OptType holds exactly two characters; a single-character input is padded with one space.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
        Private _OptType() As Byte
        Public Volume As Int32
        Public Expiry As Int64
        Public StrikeRate As Int64
        Public PreviousOI As Int64
        Public LastRate As Int64
        ''' <summary>
        ''' ChangePerc is a Double carried as-is, while ChangeOIPerc and VolumePerc are Int64 and
        ''' get no scaling here.
        ''' </summary>
        Public ChangePerc As Double
        Public CurrentOI As Int64
        Public ChangeOIPerc As Int64
        Public UnderlyingValue As Int64
        Public PrevVol As Int32
        Public VolumePerc As Int64

        Public Property InstrumentName() As String
            Get
                Return Byte2String(_InstrumentName)
            End Get
            Set(ByVal value As String)
                _InstrumentName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(6 + 1).Remove(6))
            End Set
        End Property

        Public Property ScripCode() As String
            Get
                Return Byte2String(_ScripCode)
            End Get
            Set(ByVal value As String)
                _ScripCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(ByVal value As String)
                _ScripName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property
        Public Property Description() As String
            Get
                Return Byte2String(_Description)
            End Get
            Set(ByVal value As String)
                _Description = ASCIIEncoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        Public Property OptType() As String
            Get
                Return Byte2String(_OptType)
            End Get
            Set(ByVal value As String)
                _OptType = ASCIIEncoding.ASCII.GetBytes(value.PadRight(2 + 1).Remove(2))
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' Same pattern as the derivative record: three text arrays first, then numeric fields that
    ''' this structure does not scale.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stStocksTrendsData
        ''' <summary>
        ''' GroupSeries is 4 bytes, so inputs longer than four characters are cut by the setter.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
        Private _GroupSeries() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)>
        Private _ScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)>
        Private _ScripName() As Byte
        Public Volume As Int64
        Public PrevVolume As Int64
        Public LastRate As Int64
        Public PreviousClose As Int64
        Public OpenRate As Int64
        Public CloseRate As Int64
        Public High As Int64
        Public Low As Int64
        Public High52Wk As Int64
        Public Low52Wk As Int64
        ''' <summary>
        ''' ChangePerc is the only floating-point field; the surrounding prices are raw Int64
        ''' values.
        ''' </summary>
        Public ChangePerc As Double
        Public Trades As Int64

        Public Property GroupSeries() As String
            Get
                Return Byte2String(_GroupSeries)
            End Get
            Set(ByVal value As String)
                _GroupSeries = ASCIIEncoding.ASCII.GetBytes(value.PadRight(4 + 1).Remove(4))
            End Set
        End Property

        Public Property ScripCode() As String
            Get
                Return Byte2String(_ScripCode)
            End Get
            Set(ByVal value As String)
                _ScripCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(ByVal value As String)
                _ScripName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property


    End Structure
    ''' <summary>
    ''' Six text arrays (10, 30, 30, 10, 30 and 1 bytes) come first, then a run of Int64 figures. No
    ''' property scales those figures, so they reach callers exactly as stored.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stAlmData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)>
        Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)>
        Private _BranchName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)>
        Private _RMName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)>
        Private _CustType() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)>
        Private _ClientName() As Byte
        ''' <summary>
        ''' Remarks is a single byte here but 100 bytes in stAlmM2MData, so the two records cannot
        ''' share a Remarks buffer.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
        Private _Remarks() As Byte

        Public FNOLedBal As Int64
        Public CashLedBal As Int64
        Public UpdatedLedBal As Int64
        Public Collateral As Int64
        Public BPLM2M As Int64
        Public FNOM2M As Int64

        Public OptBuyPrem As Int64
        Public OptSellPrem As Int64
        Public M2MDayObligation As Int64
        Public BPLDayObligation As Int64
        Public PrevSPANMgn As Int64
        Public PrevExpMgn As Int64
        Public CurrSPANMgn As Int64
        Public CurrEXPMgn As Int64
        Public FNOM2MPercent1 As Int64
        Public FNOShortage1 As Int64
        Public VarStockMargin As Int64
        Public TotStockVal As Int64
        Public NetMarginAZCat As Int64
        Public MarginPercentAZCat As Int64
        Public ChequeRecd As Int64
        Public PayoutShortACat As Int64
        Public PayoutShortACatAHC As Int64
        Public CorpActACat As Int64
        Public CorpActACatAHC As Int64
        Public FundsReqFor50 As Int64
        Public StockReqFor50ACat As Int64
        Public StockReqFor50ZCat As Int64
        Public FutureMarginreleased As Int64
        Public OptionValue As Int64
        Public CashM2M As Int64
        Public NetM2M As Int64
        Public M2MPercent As Int64
        Public OptBrok As Int64
        Public TotalPrem As Int64
        Public CurrM2M As Int64
        Public CurrSPANMgnCurr As Int64
        Public CurrEXPMgnCurr As Int64
        Public PrevSPANMgnCURR As Int64
        Public PrevExpMgnCURR As Int64


        ''' <summary>
        ''' Same 10-byte pad-then-cut setter as the other client codes. The getters in this
        ''' structure do not guard against Nothing arrays.
        ''' </summary>
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName)
            End Get
            Set(ByVal value As String)
                _BranchName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        Public Property RMName() As String
            Get
                Return Byte2String(_RMName)
            End Get
            Set(ByVal value As String)
                _RMName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        Public Property CustType() As String
            Get
                Return Byte2String(_CustType)
            End Get
            Set(ByVal value As String)
                _CustType = ASCIIEncoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks)
            End Get
            Set(ByVal value As String)
                _Remarks = ASCIIEncoding.ASCII.GetBytes(value.PadRight(1 + 1).Remove(1))
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' The text arrays differ in order and size from stAlmData, which adds BranchID and uses a
    ''' 100-byte Remarks. The two records are therefore not interchangeable, even where field names
    ''' match.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stAlmM2MData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)>
        Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)>
        Private _BranchName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)>
        Private _RMName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)>
        Private _ClientName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=100)>
        Private _Remarks() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)>
        Private _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)>
        Private _CustType() As Byte
        ''' <summary>
        ''' All of these are plain Int64 fields read and written without any conversion in this
        ''' structure.
        ''' </summary>
        Public GrossLedBal As Int64
        Public ACat As Int64
        Public CashM2M As Int64
        Public CurrSPANMgn As Int64
        Public CurrEXPMgn As Int64
        Public NetM2M As Int64
        Public FNOM2M As Int64
        Public OptPrem As Int64
        Public TotMgnFNO As Int64
        Public ShortSelling As Int64
        Public NetFundMgn As Int64
        Public ACatAHC As Int64
        Public NetMgnCatA As Int64
        Public NetMgnPerCatA As Int64
        Public ZCat As Int64
        Public TotStockVal As Int64
        Public NetMarginAZCat As Int64
        Public MarginPercentAZCat As Int64
        Public FundsClearing As Int64
        Public PayoutShortACat As Int64
        Public PayoutShortACatAHC As Int64
        Public CorpActACat As Int64
        Public CorpActACatAHC As Int64
        Public FundsReqFor50 As Int64
        Public StockReqFor50ACat As Int64
        Public StockReqFor50ZCat As Int64
        Public FutureMarginreleased As Int64
        Public OptionValue As Int64
        Public OptionPerCent As Int64
        Public OptionBrok As Int64
        Public CurrM2M As Int64
        Public LedBal As Int64
        Public Cheque As Int64
        Public DayLedger As Int64
        Public Collateral As Int64
        Public NetBuy As Int64
        Public NetSell As Int64
        Public NetBuySell As Int64
        Public OptionDrCr As Int64
        Public TotalSpan As Int64
        Public TotalExposure As Int64
        Public TotalMgn As Int64
        Public TotalM2M As Int64
        Public M2MPerC As Int64
        Public Shortage As Int64
        Public FNOMargin As Int64
        Public ShortSell As Int64
        Public GrossBalance As Int64
        Public NetMargin As Int64
        Public MarginPerc As Int64
        Public LiquidateValue As Int64
        Public SPANMargin As Int64
        Public OnlineClients As Int64


        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName)
            End Get
            Set(ByVal value As String)
                _BranchName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        Public Property RMName() As String
            Get
                Return Byte2String(_RMName)
            End Get
            Set(ByVal value As String)
                _RMName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks)
            End Get
            Set(ByVal value As String)
                ' Remarks keeps up to 100 characters, padded with spaces to exactly 100.
                _Remarks = ASCIIEncoding.ASCII.GetBytes(value.PadRight(100 + 1).Remove(100))
            End Set
        End Property
        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        Public Property CustType() As String
            Get
                Return Byte2String(_CustType)
            End Get
            Set(ByVal value As String)
                _CustType = ASCIIEncoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' Six text arrays precede the numeric fields: 10, 30, 30, 20, 20 and 10 bytes, totalling 120.
    ''' The Int16 fields that follow fit Pack 2 without padding.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stEVNOBEXDataRequest
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)>
        Private _LoginID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)>
        Private _FilterOption() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)>
        Private _FilterOption1() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20)>
        Private _Segment() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20)>
        Private _SymbolSeries() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)>
        Private _ClientCode() As Byte
        Public FilterType As Int16
        Public TradedToday As Int16
        ''' <summary>
        ''' _FromDate and _ToDate are public UInt32 values normally filled through FromDt and ToDt.
        ''' Writing them directly bypasses that date conversion.
        ''' </summary>
        Public _FromDate As UInt32
        Public _ToDate As UInt32
        Public Mode As Int16
        Public FilterType1 As Int16
        ''' <summary>
        ''' Amt is a raw Int64 with no scaling property.
        ''' </summary>
        Public Amt As Int64

        Public Property SymbolSeries() As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(ByVal value As String)
                _SymbolSeries = ASCIIEncoding.ASCII.GetBytes(value.PadRight(20 + 1).Remove(20))
            End Set
        End Property
        Public Property FilterOption() As String
            Get
                Return Byte2String(_FilterOption)
            End Get
            Set(ByVal value As String)
                _FilterOption = ASCIIEncoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property

            Public Property FilterOption1() As String
            Get
                Return Byte2String(_FilterOption1)
            End Get
            Set(ByVal value As String)
                _FilterOption1 = ASCIIEncoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property

        ''' <summary>
        ''' LoginID, ClientCode and Segment trim their results, so padding added by the setters is
        ''' removed on read. The SymbolSeries and filter option getters do not call Trim.
        ''' </summary>
        Public Property LoginID() As String
            Get
                Return Byte2String(_LoginID).Trim()
            End Get
            Set(ByVal value As String)
                _LoginID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode).Trim()
            End Get
            Set(ByVal value As String)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        Public Property Segment() As String
            Get
                Return Byte2String(_Segment).Trim()
            End Get
            Set(ByVal value As String)
                _Segment = ASCIIEncoding.ASCII.GetBytes(value.PadRight(20 + 1).Remove(20))
            End Set
        End Property

        ''' <summary>
        ''' The Date is converted to a UInt32 only through the ClassLibrary.mdlCommon helpers
        ''' SecondsFrom1980 and Conv2UInt, and back through SecondsFrom1980ToDt. Getter and setter
        ''' must keep using that matching pair, or a stored value will read back as a different
        ''' date.
        ''' </summary>
        Public Property FromDt() As Date
            Get
                Return ClassLibrary.mdlCommon.SecondsFrom1980ToDt(_FromDate)
            End Get
            Set(ByVal value As Date)
                _FromDate = ClassLibrary.mdlCommon.Conv2UInt(ClassLibrary.mdlCommon.SecondsFrom1980(value))
            End Set
        End Property
        ''' <summary>
        ''' ToDt follows the same conversion as FromDt. Nothing here checks that ToDt is not earlier
        ''' than FromDt.
        ''' </summary>
        Public Property ToDt() As Date
            Get
                Return ClassLibrary.mdlCommon.SecondsFrom1980ToDt(_ToDate)
            End Get
            Set(ByVal value As Date)
                _ToDate = ClassLibrary.mdlCommon.Conv2UInt(ClassLibrary.mdlCommon.SecondsFrom1980(value))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Two text arrays only: a 50-byte ID and a 100-byte name, with no numeric fields.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stDealerCodes
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)>
        Private _DealerID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=100)>
        Private _DealerName() As Byte

        Public Property DealerID() As String
            Get
                ' Any NUL characters in the decoded text are removed, so a zero-filled array reads
                ' without embedded NULs. The setter pads with spaces, not NULs, so text written
                ' through it still carries trailing spaces.
                Return Byte2String(_DealerID).Replace(vbNullChar, "")
            End Get
            Set(ByVal value As String)
                _DealerID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property
        Public Property DealerName() As String
            Get
                ' Same NUL removal as DealerID, applied to the 100-byte name.
                Return Byte2String(_DealerName).Replace(vbNullChar, "")
            End Get
            Set(ByVal value As String)
                _DealerName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(100 + 1).Remove(100))
            End Set
        End Property
    End Structure

End Module
