' Defines fixed-layout record structures for client, branch, segment and margin report rows that
' are converted to and from raw byte buffers by interop marshalling. Each text value is held in a
' private byte array of constant size and reached through a public property: the setter turns a
' string into exactly that many ASCII bytes, and the getter passes the bytes to Byte2String.
' Numeric columns are public Long fields (8 bytes each), with a few Double, Single or Short
' fields. With Sequential layout and Pack:=2, byte offsets follow the declaration order of the
' fields, not the order of the properties, so reordering, resizing or inserting a field changes
' the byte layout every matching buffer must follow.
Imports System
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Module mdlStructures

    ''' <summary>
    ''' Per-client row with nine text arrays totalling 182 bytes, followed by 89 Long fields, for a
    ''' marshalled size of 182 + 89 × 8 = 894 bytes. Because every text array comes before the
    ''' numbers, a numeric field's offset is 182 plus 8 times its position among the Longs:
    ''' CashLedBal starts at 182, FNOLedBal at 190.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure stNFNOSegment
        Public Property BranchName() As String
            Get
                ' Decoding is left to Byte2String. In a structure whose setter has never run, this
                ' array is still Nothing, which is the default for any field of a Structure.
                Return Byte2String(_BranchName)
            End Get
            Set(ByVal value As String)
                ' PadRight(41) makes the text longer than 40 characters, so Remove(40) always
                ' leaves exactly 40, matching SizeConst. For example, "ABC" becomes "ABC" plus 37
                ' spaces, and a 45-character name loses its last 5. ASCII gives one byte per
                ' character, and characters outside ASCII are written as '?'. A Nothing value
                ' throws at PadRight.
                _BranchName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(40 + 1).Remove(40))
            End Set
        End Property
        ''' <summary>
        ''' The byte offsets come from the order of the private arrays, not the properties. This
        ''' 40-byte block is at offset 0, so BranchCode follows at 40 and FamilyCode at 50.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Private _BranchName As Byte()
        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                ' The same fit-to-width rule at 10 bytes: "B01" is stored as "B01" plus 7 spaces,
                ' and an 11-character code keeps only its first 10.
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchCode As Byte()
        Public Property FamilyCode() As String
            Get
                Return Byte2String(_FamilyCode)
            End Get
            Set(ByVal value As String)
                _FamilyCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _FamilyCode As Byte()
        Public Property RMCode() As String
            Get
                Return Byte2String(_RMCode)
            End Get
            Set(ByVal value As String)
                ' The RMCode property is written before GroupCode, but its backing array is
                ' declared after _GroupCode, so RMCode's bytes come second in the record.
                _RMCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        Public Property GroupCode() As String
            Get
                Return Byte2String(_GroupCode)
            End Get
            Set(ByVal value As String)
                _GroupCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        ''' <summary>
        ''' _GroupCode is declared before _RMCode, so in the marshalled record GroupCode occupies
        ''' bytes 60–69 and RMCode bytes 70–79. Swapping these two declarations would swap the two
        ''' codes in every buffer read or written with this structure.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _GroupCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _RMCode As Byte()
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                ' ClientCode and ClientName are 30 bytes each, at offsets 80 and 110. A
                ' 31-character name is cut to 30 without any error.
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _ClientCode As Byte()
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _ClientName As Byte()
        Public Property Category() As String
            Get
                Return Byte2String(_Category)
            End Get
            Set(ByVal value As String)
                ' A two-byte field: a single character gets one trailing space, and anything after
                ' the second character is dropped.
                _Category = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2 + 1).Remove(2))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Private _Category As Byte()
        Public Property SalesPerson() As String
            Get
                Return Byte2String(_SalesPerson)
            End Get
            Set(ByVal value As String)
                ' SalesPerson fills bytes 142–181, which ends the text block at 182.
                _SalesPerson = System.Text.Encoding.ASCII.GetBytes(value.PadRight(40 + 1).Remove(40))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Private _SalesPerson As Byte()
        ''' <summary>
        ''' The first numeric field is at offset 182. A VB Long is 64-bit, and Pack:=2 needs no
        ''' padding here because 182 is already even.
        ''' </summary>
        Public CashLedBal As Long
        Public FNOLedBal As Long
        Public Ledger As Long
        Public CashHolding As Long
        Public CollValue As Long
        Public Holding As Long
        Public FNObkdPL As Long
        Public FNOM2M As Long
        Public FNOM2MbkdPL As Long
        Public Pspan As Long
        Public pExposure As Long
        Public pTotalreq As Long
        Public Span As Long
        Public Exposure As Long
        Public TotalReq As Long
        Public PremiumDrCr As Long
        Public OptionM2M As Long
        Public Expenses As Long
        Public IncrDecMargin As Long
        Public ReqCash As Long
        Public ReqColl As Long
        Public FinalLedgerBal As Long
        Public FinalCashReq As Long
        Public FinalCollReq As Long
        Public PRisk As Long
        Public ActRisk As Long
        Public UnClrChq As Long
        Public BODRMSLmt As Long
        Public DPHolding As Long
        Public CashMTM As Long
        Public FNOMTM As Long
        Public CurrMTM As Long
        Public TotMTM As Long
        Public CashVol As Long
        Public FNOVol As Long
        Public CurrVol As Long
        Public TotVol As Long
        Public QtyToPullBOMToVSL As Long
        Public BSEPullQty As Long
        Public NSEPullQty As Long
        Public QtytotranfNSEPoolVB As Long
        Public QtytotranfBSEPoolVB As Long
        Public Position As Long
        ''' <summary>
        ''' MobileNo is held as a 64-bit integer, not text, so it cannot keep leading zeros or
        ''' non-digit characters.
        ''' </summary>
        Public MobileNo As Long
        Public CashTrxObli As Long
        Public FNOTrxObli As Long
        Public UpdatedLed As Long
        Public MCXAgriSpanMgn As Long
        Public MCXNonAgriSpanMgn As Long
        Public NCDEXAgriSpanMgn As Long
        Public NCDEXNonAgriSpanMgn As Long
        Public MCXNCDEXAgriSpanMgn As Long
        Public MCXNCDEXNonAgriSpanMgn As Long
        Public NetAvailable As Long
        Public MCXAddMgn As Long
        Public NCDEXAddMgn As Long
        Public TotMgn As Long
        Public MgnShortfall As Long
        Public MgnPerc As Long
        Public MTM As Long
        Public MTMPerc As Long
        Public TotalCollaterals As Long
        Public InitMgn As Long
        Public AddHocMgn As Long
        Public OtherMgn As Long
        Public IMUtilization As Long
        Public OtherUtilization As Long
        Public TotUtilization As Long
        Public Difference As Long
        Public PO As Long
        Public ChequeRec As Long
        Public FNOSpanMgn As Long
        Public FNOExpMgn As Long
        Public FNONetPrem As Long
        Public OptVal As Long
        Public CurrNetPrem As Long
        Public CurrOptVal As Long
        Public CurrTotMgn As Long
        Public IncDecMgn As Long
        Public TotMTM1 As Long
        Public Adjst As Long
        Public NBFCLedger As Long
        Public NBFCColl As Long
        Public GreaterDebit As Long
        Public TotHoldingAHC As Long
        Public MTFLedger As Long
        Public MTFHolding As Long
        Public MTFHoldingAHC As Long
        ''' <summary>
        ''' The last field occupies bytes 886–893, which closes the 894-byte record.
        ''' </summary>
        Public GreaterDebit90 As Long
    End Structure

    ''' <summary>
    ''' All seven text arrays are declared first (Symbol, Series, CallPut, ClientCode, Expiry,
    ''' Username, Portfolio), and that order fixes the layout whatever the order of the properties
    ''' below. They total 165 bytes. Pack:=2 moves the Double Trade to the next even offset, so one
    ''' padding byte follows, Trade sits at 166, and the 21 Longs bring the size to 166 + 8 + 168 =
    ''' 342 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure StOptionGreekRes
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _Symbol As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Series As Byte()
        ''' <summary>
        ''' This 5-byte width makes the text block's total odd, which is where the padding byte
        ''' before Trade comes from. Widening or narrowing it by one byte removes that padding and
        ''' moves every numeric field.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Private _CallPut As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _Expiry As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _Username As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _Portfolio As Byte()
        Public Property Portfolio() As String
            Get
                Return Byte2String(_Portfolio)
            End Get
            Set(ByVal value As String)
                ' A 20-byte slot at offset 145 in the layout, although the property is listed
                ' first. "P1" is stored as "P1" plus 18 spaces.
                _Portfolio = System.Text.Encoding.ASCII.GetBytes(value.PadRight(20 + 1).Remove(20))
            End Set
        End Property
        Public Property Username() As String
            Get
                Return Byte2String(_Username)
            End Get
            Set(ByVal value As String)
                _Username = System.Text.Encoding.ASCII.GetBytes(value.PadRight(20 + 1).Remove(20))
            End Set
        End Property
        Public Property Series() As String
            Get
                Return Byte2String(_Series)
            End Get
            Set(ByVal value As String)
                _Series = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        Public Property Expiry() As String
            Get
                Return Byte2String(_Expiry)
            End Get
            Set(ByVal value As String)
                _Expiry = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        Public Property Symbol() As String
            Get
                Return Byte2String(_Symbol)
            End Get
            Set(ByVal value As String)
                _Symbol = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        Public Property CallPut() As String
            Get
                Return Byte2String(_CallPut)
            End Get
            Set(ByVal value As String)
                ' CallPut is cut or padded to exactly five characters. "AB" becomes "AB" plus
                ' three spaces, and "ABCDEFG" becomes "ABCDE".
                _CallPut = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5 + 1).Remove(5))
            End Set
        End Property
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                ' ClientCode is 50 bytes wide here, wider than in the other structures, so the
                ' same code string fills a different number of bytes depending on which record it
                ' is set in.
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property
        ''' <summary>
        ''' Trade is the only floating-point field. Every numeric field after it is a 64-bit
        ''' integer, so those fields hold whole numbers only.
        ''' </summary>
        Public Trade As Double
        Public StrikePrice As Long
        Public SpotPrice As Long
        Public Qty As Long
        Public TradePrice As Long
        Public EqPayinout As Long
        Public LTP As Long
        Public Bal As Long
        Public DeltaNeutral As Long
        Public Ttheta As Long
        Public Tdelta As Long
        Public Tvega As Long
        Public Tgamma As Long
        Public Lotsize As Long
        Public ExpSpanMargin As Long
        Public Equity As Long
        Public TotMargin As Long
        Public DN As Long
        Public Deltaval As Long
        Public Thetaval As Long
        Public Vegaval As Long
        Public Gammaval As Long
    End Structure

    ''' <summary>
    ''' The text arrays total 50 + 10 + 50 + 50 + 10 + 10 = 180 bytes. They are followed by 22
    ''' Longs: five columns repeated under the Eq, Comm, Curr and Tot prefixes, then DPHolding and
    ''' Adjst. The marshalled size is 180 + 176 = 356 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure stBPTRMS
        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName)
            End Get
            Set(ByVal value As String)
                ' A 50-byte slot: PadRight(51) then Remove(50) gives exactly 50 characters, for
                ' example "X" plus 49 spaces.
                _BranchName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _BranchName As Byte()
        Public Property AccCode() As String
            Get
                Return Byte2String(_AccCode)
            End Get
            Set(ByVal value As String)
                ' AccCode is only 10 bytes, while AccName and FamilyName get 50, so a long account
                ' code is cut at character 10.
                _AccCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _AccCode As Byte()
        Public Property AccName() As String
            Get
                Return Byte2String(_AccName)
            End Get
            Set(ByVal value As String)
                _AccName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _AccName As Byte()
        Public Property FamilyName() As String
            Get
                Return Byte2String(_FamilyName)
            End Get
            Set(ByVal value As String)
                _FamilyName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _FamilyName As Byte()
        Public Property GroupCode() As String
            Get
                Return Byte2String(_GroupCode)
            End Get
            Set(ByVal value As String)
                _GroupCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _GroupCode As Byte()
        Public Property RMCode() As String
            Get
                Return Byte2String(_RMCode)
            End Get
            Set(ByVal value As String)
                _RMCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _RMCode As Byte()
        Public EqActualRisk As Long
        Public EqProjectedRisk As Long
        Public EqCollection As Long
        Public EqMargin As Long
        Public EqPayinout As Long
        Public CommActualRisk As Long
        Public CommProjectedRisk As Long
        Public CommCollection As Long
        Public CommMargin As Long
        Public CommPayinout As Long
        Public CurrActualRisk As Long
        Public CurrProjectedRisk As Long
        Public CurrCollection As Long
        Public CurrMargin As Long
        Public CurrPayinout As Long
        ''' <summary>
        ''' The Tot fields are plain storage. Nothing in this structure derives them from the Eq,
        ''' Comm and Curr fields, so whoever fills the record must set them.
        ''' </summary>
        Public TotActualRisk As Long
        Public TotProjectedRisk As Long
        Public TotCollection As Long
        Public TotMargin As Long
        Public TotPayinout As Long
        Public DPHolding As Long
        Public Adjst As Long
    End Structure

    ''' <summary>
    ''' A branch turnover row: 10 + 50 text bytes, then seven Longs, for a marshalled size of 60 +
    ''' 56 = 116 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure stAllSegBranchwiseTO
        Public Property BranchID() As String
            Get
                ' Unlike BranchName, this getter trims the decoded text. The spaces the setter
                ' pads with therefore do not come back: setting "B7" and reading it back yields
                ' "B7", not a 10-character string.
                Return Byte2String(_BranchID).Trim()
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID As Byte()
        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName)
            End Get
            Set(ByVal value As String)
                _BranchName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _BranchName As Byte()
        Public CashNSEBSE As Long
        Public NSEFO As Long
        Public CurrNSEMCX As Long
        Public CommMCXNCDEX As Long
        Public Spot As Long
        Public Total As Long
        Public NoOfClients As Long
    End Structure

    ''' <summary>
    ''' Seven text arrays, including a 100-byte Remarks, total 210 bytes, followed by 60 Longs,
    ''' giving 210 + 480 = 690 bytes when marshalled.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure stGalvetroResp
        Public Property ClientLocation() As String
            Get
                Return Byte2String(_ClientLocation)
            End Get
            Set(ByVal value As String)
                _ClientLocation = System.Text.Encoding.ASCII.GetBytes(value.PadRight(40 + 1).Remove(40))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Private _ClientLocation As Byte()
        Public Property AddlChar1() As String
            Get
                Return Byte2String(_AddlChar1)
            End Get
            Set(ByVal value As String)
                ' AddlChar1, AddlChar2 and AddlChar3 are identical 10-byte slots laid out one
                ' after another at offsets 40, 50 and 60, directly after ClientLocation.
                _AddlChar1 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _AddlChar1 As Byte()
        Public Property AddlChar2() As String
            Get
                Return Byte2String(_AddlChar2)
            End Get
            Set(ByVal value As String)
                _AddlChar2 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _AddlChar2 As Byte()
        Public Property AddlChar3() As String
            Get
                Return Byte2String(_AddlChar3)
            End Get
            Set(ByVal value As String)
                _AddlChar3 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _AddlChar3 As Byte()
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode As Byte()
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _ClientName As Byte()
        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks)
            End Get
            Set(ByVal value As String)
                ' Remarks is the widest field in this record. Any remark longer than 100
                ' characters is silently cut at that point, and a shorter one is padded with
                ' spaces to 100.
                _Remarks = System.Text.Encoding.ASCII.GetBytes(value.PadRight(100 + 1).Remove(100))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _Remarks As Byte()
        Public DervExpTot As Long
        Public DervExpNCDEX As Long
        Public DervExpMCX As Long
        Public CurrDervExpTot As Long
        Public CurrDervExpNCDEX As Long
        Public CurrDervExpMCX As Long
        Public InitMgnReversal As Long
        Public ExpMgnReversal As Long
        Public AddMgnReversal As Long
        Public SpreadMargin As Long
        Public CurrTotMargin As Long
        Public CurrNCDEXMargin As Long
        Public CurrMCXMargin As Long
        Public Ledger As Long
        Public NetLedgerMTM As Long
        Public SecurityB As Long
        Public OtherMgn As Long
        Public MutualFund As Long
        Public PledgeStock As Long
        Public NLV As Long
        ''' <summary>
        ''' Percentage columns here are 64-bit integers, so a fractional percentage cannot be stored
        ''' in them.
        ''' </summary>
        Public MarginPerc As Long
        Public UnclearCheques As Long
        Public CurrMTM As Long
        Public AddMgnCPRS As Long
        Public AddExp As Long
        Public RevisedMgn As Long
        Public RevisedExp As Long
        Public RevisedMgnPerc As Long
        Public ShortFall As Long
        Public K2xLimit As Long
        Public K3xLimit As Long
        Public K10Exp As Long
        Public K2xClients As Long
        Public K3xClients As Long
        Public SumExchMgn As Long
        Public AddlNum1 As Long
        Public AddlNum2 As Long
        Public AddlNum3 As Long
        Public DealerTO As Long
        Public DWBW As Long
        Public BranchTO As Long
        Public BWSW As Long
        Public StateTO As Long
        Public SWTot As Long
        Public TotTO As Long
        Public FutMTM As Long
        Public MgnBlocked As Long
        Public OptBSPrem As Long
        Public OptLiqVal As Long
        Public LedBal As Long
        Public HoldingVal As Long
        Public HoldingValAHC As Long
        Public FundSTRF As Long
        Public NetCoverBHC As Long
        Public NetLossBHC As Long
        Public OptMTMBHC As Long
        Public NetCoverAHC As Long
        Public NetLossAHC As Long
        Public OptMTMAHC As Long
        Public OptBrokerage As Long
    End Structure

    ''' <summary>
    ''' Six text arrays total 195 bytes. Under Pack:=2 the first Long must start on an even offset,
    ''' so one padding byte is inserted, the numbers begin at 196, and the nine Longs give 196 + 72
    ''' = 268 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure stMCXRepData
        Public Property ClientCode() As String
            Get
                ' This getter trims the decoded code, as stAllSegBranchwiseTO.BranchID does, so
                ' "C1" set here reads back as "C1". ClientName and the other text getters in this
                ' structure are not trimmed by this code.
                Return Byte2String(_ClientCode).Trim()
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode As Byte()
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName As Byte()
        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName)
            End Get
            Set(ByVal value As String)
                _BranchName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(40 + 1).Remove(40))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Private _BranchName As Byte()
        Public Property EntityID() As String
            Get
                Return Byte2String(_EntityID)
            End Get
            Set(ByVal value As String)
                _EntityID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(40 + 1).Remove(40))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Private _EntityID As Byte()
        ''' <summary>
        ''' No property reads or writes _BranchCode, yet its 40 bytes still sit between EntityID
        ''' (bytes 100–139) and FamilyName (starting at 180). Removing the declaration would shift
        ''' FamilyName and every numeric field 40 bytes earlier.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Private _BranchCode As Byte()
        Public Property FamilyName() As String
            Get
                Return Byte2String(_FamilyName)
            End Get
            Set(ByVal value As String)
                ' FamilyName's 15-byte width is what makes the text block end at an odd offset and
                ' forces the padding byte before MCXLedBal.
                _FamilyName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(15 + 1).Remove(15))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _FamilyName As Byte()
        Public MCXLedBal As Long
        Public MCXBooked As Long
        Public MCXM2M As Long
        Public MCXBkdM2M As Long
        Public PrevMCXSPANMgn As Long
        Public TodaysMCXExpMgn As Long
        Public IncDecMargin As Long
        Public FinalLedBal As Long
        Public FinalCollReq As Long
    End Structure
    ''' <summary>
    ''' 10 + 50 + 40 = 100 text bytes and 15 Longs, for 220 bytes when marshalled. BranchCode here
    ''' is 40 bytes against 10 in stNFNOSegment, so the same value may be cut at different lengths
    ''' in the two records.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure stVenMarginSortfall
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode As Byte()
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName As Byte()
        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                ' A 40-character limit: a 41-character branch code keeps its first 40, and "B1" is
                ' padded with 38 spaces.
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(40 + 1).Remove(40))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Private _BranchCode As Byte()
        Public CashLedBal As Long
        Public StockReceivable As Long
        Public NetCMBal As Long
        Public FNOLedBal As Long
        Public CollaterAHC As Long
        Public PayReceiv As Long
        Public DPAHC As Long
        Public IncDecMargin As Long
        Public NetOptValueBS As Long
        Public NetObligation As Long
        Public CurrExpMgn As Long
        Public CurrSpanMgn As Long
        Public ShortFall As Long
        Public PenaltyAmt As Long
        Public MgnAvailable As Long
    End Structure
    ''' <summary>
    ''' Text arrays of 10 + 50 + 40 + 15 = 115 bytes end at an odd offset, so one padding byte
    ''' precedes the nine Longs. The total is 116 + 72 = 188 bytes, with no EntityID or hidden
    ''' branch block as in stMCXRepData.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure stNCDEXRepData
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode As Byte()
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName As Byte()
        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName)
            End Get
            Set(ByVal value As String)
                _BranchName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(40 + 1).Remove(40))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Private _BranchName As Byte()
        Public Property FamilyName() As String
            Get
                Return Byte2String(_FamilyName)
            End Get
            Set(ByVal value As String)
                ' The same 15-byte width as in stMCXRepData, so a family name moves between the
                ' two records without extra truncation.
                _FamilyName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(15 + 1).Remove(15))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _FamilyName As Byte()
        Public NCDEXLedBal As Long
        Public NCDEXBooked As Long
        Public NCDEXM2M As Long
        Public NCDEXBkdM2M As Long
        Public PrevNCDEXSPANMgn As Long
        Public TodaysNCDEXExpMgn As Long
        Public IncDecMargin As Long
        Public FinalLedBal As Long
        Public FinalCollReq As Long
    End Structure

    ''' <summary>
    ''' Two 30-byte text fields, nine Longs and two Singles, giving 60 + 72 + 8 = 140 bytes. Both
    ''' text getters return Byte2String's result untrimmed.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure stSummaryData
        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _BranchID As Byte()
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _ClientCode As Byte()
        Public LedgerBal As Long
        Public Collteral As Long
        Public NETM2M As Long
        Public NetBal As Long
        Public BuyValue As Long
        Public SellValue As Long
        Public NetBuySell As Long
        Public PrevTotalMgn As Long
        Public CurrTotalMgn As Long
        ''' <summary>
        ''' TotalUtilization and M2MPerc are 4-byte Singles at offsets 132 and 136, the only
        ''' fractional values in this record. Changing them to Long would add 8 bytes and break any
        ''' buffer of this format.
        ''' </summary>
        Public TotalUtilization As Single
        Public M2MPerc As Single
    End Structure

    ''' <summary>
    ''' 10 + 12 + 50 + 100 = 172 text bytes and 26 Longs, for a marshalled size of 172 + 208 = 380
    ''' bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure stGlobeM2MData
        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID As Byte()
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                ' ClientCode is 12 bytes here, but 10 in stGlobeSummData. A 12-character code read
                ' from this record and set on that structure loses its last two characters there.
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(12 + 1).Remove(12))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Private _ClientCode As Byte()
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName As Byte()
        Public Property Remarks() As String
            Get
                ' Remarks is the only trimmed getter in this structure, so a blank remark reads
                ' back as an empty string rather than 100 spaces.
                Return Byte2String(_Remarks).Trim()
            End Get
            Set(ByVal value As String)
                _Remarks = System.Text.Encoding.ASCII.GetBytes(value.PadRight(100 + 1).Remove(100))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _Remarks As Byte()
        Public Deposit As Long
        Public TotalM2M As Long
        ''' <summary>
        ''' Despite the percentage-style name, this is a 64-bit integer field, so any fraction has
        ''' to be dropped or scaled before it is stored.
        ''' </summary>
        Public M2MPerC As Long
        Public FNOMargin As Long
        Public CDSMargin As Long
        Public TotalMargin As Long
        Public PrevMargin As Long
        Public NetIncDecMargin As Long
        Public FNOUtilisationPerc As Long
        Public MarginPerc As Long
        Public CurrLedBal As Long
        Public CurrTotalStock As Long
        Public NetCashBSVal As Long
        Public ApprovedStkMgnPerc As Long
        Public ApprovedStock As Long
        Public NonApprovedStock As Long
        Public ApprovedStockReq As Long
        Public ApprovedStockRelease As Long
        Public NonApprovedStockRelease As Long
        Public ChequeRecd As Long
        Public NetFund As Long
        Public NetOpitionRisk As Long
        Public ComNetFund As Long
        Public CurNetFund As Long
        Public FundsOnPositionRequired As Long
        Public Expenses As Long
    End Structure

    ''' <summary>
    ''' 10 + 10 + 30 = 50 text bytes, 11 Longs (88 bytes) and a final 2-byte Short, giving 50 + 88 +
    ''' 2 = 140 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure stGlobeSummData
        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID As Byte()
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode As Byte()
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                ' ClientName is 30 bytes here versus 50 in stGlobeM2MData, so a name copied from
                ' that record may lose up to 20 characters.
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _ClientName As Byte()
        Public LedBal As Long
        Public Holding As Long
        Public HoldingAHC As Long
        Public BuyValue As Long
        Public SellValue As Long
        Public TotalMargin As Long
        Public BkdM2M As Long
        Public OptPremium As Long
        Public ShortSell As Long
        Public NetLedBal As Long
        Public UtilizationPerc As Long
        ''' <summary>
        ''' ClearedNotCleared is the only Short in the module. At offset 138 it is already 2-byte
        ''' aligned, so no padding precedes it, and the record ends at an even 140.
        ''' </summary>
        Public ClearedNotCleared As Short
    End Structure

End Module
