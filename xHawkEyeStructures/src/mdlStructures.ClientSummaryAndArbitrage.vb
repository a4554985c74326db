' Defines fixed-layout record types for client summaries, arbitrage and net-position reports,
' terminal and client details, market and trading-member position limits, and M2M summaries, all
' laid out for marshaling to and from flat byte buffers. Every text value lives in a private byte
' array whose length is fixed by MarshalAs SizeConst, and a public String property sits in front
' of it. The setter pads or cuts the string to exactly that many characters and ASCII-encodes it,
' and the getter converts back through Byte2String. Sequential layout with 2-byte packing means
' the binary order follows the private field declarations, not the order the properties appear in.
' The structures share no state, so the only contract is that both ends of the byte stream agree
' on each layout.
Imports System.Runtime.InteropServices
Imports ClientServer
Imports System.Text

Partial Public Module mdlStructures

#Region "Simple Structures"

    ''' <summary>
    ''' Binary layout is _BranchID (0–9), _ClientCode (10–29) and _ClientName (30–79), then 65
    ''' eight-byte numeric fields from offset 80 to 599, then the remaining text arrays from offset
    ''' 600 in their declaration order near the end of the structure. Because of Pack:=2, no numeric
    ''' field is aligned beyond a 2-byte boundary, so an odd-sized text block before a number would
    ''' add one padding byte.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stClientSummaryData

        ''' <summary>
        ''' First field, so it sits at offset 0. The arrays behind SubFamily, Family, ClientGroup
        ''' and Remarks are declared at the bottom, and it is those declarations, not these property
        ''' positions, that fix their place in the byte layout.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _BranchID() As Byte

        ''' <summary>
        ''' Reads and writes _SubFamily, the last field of the structure (bytes 1075–1084). Moving
        ''' this property changes nothing in memory, but moving or resizing the field shifts the
        ''' binary layout.
        ''' </summary>
        Public Property SubFamily() As String
            Get
                Return Byte2String(_SubFamily)
            End Get
            Set(ByVal value As String)
                ' Pattern used by every setter in this file: PadRight(N+1) makes the string at
                ' least N+1 characters long, so Remove(N) can never throw, and the result is
                ' exactly N characters. Since ASCII encodes one byte per character, the array then
                ' matches SizeConst. Example for N=10: "ABC" pads to 11 characters and Remove(10)
                ' leaves "ABC" plus 7 spaces. A 15-character value keeps only its first 10.
                _SubFamily = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property Family() As String
            Get
                Return Byte2String(_Family)
            End Get
            Set(ByVal value As String)
                _Family = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientGroup() As String
            Get
                Return Byte2String(_ClientGroup)
            End Get
            Set(ByVal value As String)
                ' ClientGroup is 50 bytes wide, so a 60-character group name is silently cut to
                ' its first 50 characters with no error.
                _ClientGroup = ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks)
            End Get
            Set(ByVal value As String)
                ' Remarks is the widest field at 200 bytes. An empty string becomes 200 spaces,
                ' and characters outside ASCII are encoded as '?' by ASCIIEncoding, so such text
                ' does not round-trip through the getter.
                _Remarks = ASCIIEncoding.ASCII.GetBytes(value.PadRight(201).Remove(200))
            End Set
        End Property

        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                ' The setter calls PadRight on value directly, so assigning Nothing raises a
                ' NullReferenceException. The same precondition holds for every string setter in
                ' these structures.
                _BranchID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                ' Client code is 20 bytes here, but 15 in stArbitrageReportVI and 10 in most other
                ' structures. Copying a code from this record into one of those others can
                ' truncate it, e.g. a 12-character code keeps only 10.
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _ClientName() As Byte
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        ''' <summary>
        ''' First numeric field, at offset 80. VB Long is 64-bit, and 80 is even, so Pack:=2 inserts
        ''' no padding before it.
        ''' </summary>
        Public BuyValue As Long
        Public BOD As Long
        Public SellValue As Long
        Public TotalClients As Long
        Public NetTurnOver As Long
        Public TotalTurnOver As Long
        Public LedgerBal As Long
        Public Holding As Long
        Public ProfitLoss As Long
        Public NetLedger As Long
        Public NetSummPerc As Long
        Public SPAN As Long
        Public Exposure As Long
        Public TotalMgn As Long
        Public FNOGrossExpo As Long
        Public CoveredUnCovered As Long
        Public ColLedBal As Long
        Public BenHolding As Long
        Public StockInTransit As Long
        Public IncDecMgn As Long
        Public Shortfall As Long
        Public SpanShortfall As Long
        Public RiskCoverageperc As Long
        Public LedgerMTM As Long
        Public CashHoldingMTM As Long
        Public CashIntradayMTM As Long
        Public AtoEBHC As Long
        Public FtoHBHC As Long
        Public ZBHC As Long
        ''' <summary>
        ''' MezzaninePer and the other Double fields in this run take the same 8 bytes as a Long.
        ''' Switching a field between Long and Double keeps every offset but changes how the other
        ''' side must interpret those bytes.
        ''' </summary>
        Public MezzaninePer As Double
        Public OP As Long
        Public CollateralValue As Long
        Public CollateralValueAHC As Long
        Public AHCMargin As Double
        Public BHCMargin As Double
        Public AHCMarginPerc As Double
        Public BHCMarginPerc As Double
        Public AHCMarginPercNew As Double
        Public BHCMarginPercNew As Double
        Public RiskPerc As Long
        Public SafetyCover As Long
        Public M2MIntraday As Long
        Public TenderMGN As Long
        Public ADDMGN As Long
        Public SpecialMGN As Long
        Public NoOfClients As Long
        Public DrAmt As Long
        Public BuyOptPrem As Long
        Public SellOptPrem As Long
        Public BSOptPrem As Long
        Public OptValLTP As Long
        Public OptM2M As Long
        Public CollAHCExch As Long
        Public CollGrossVal As Long
        Public CombinedLed As Long
        Public OtherMgn As Long
        Public deposit As Double
        Public BodHolding As Long
        Public ShortSell As Long
        Public MTM As Long
        Public CFS As Long
        Public OptionPremium As Long
        Public Rate As Long
        Public LastRate As Long
        Public IncDec As Long
        ''' <summary>
        ''' First of the trailing text arrays, at offset 600. The tail runs _ScripCodeNse (15
        ''' bytes), _BranchName, _RM, _Region and _Product (50 each), _Remarks (200), _ClientGroup
        ''' (50), _Family (10) and _SubFamily (10). All are byte arrays, so no padding falls between
        ''' them.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Private _ScripCodeNse() As Byte

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _BranchName() As Byte
        Public Property BranchName() As String
            Get
                ' BranchName, RM, Region and Product additionally Trim the converted text, which
                ' removes the space padding their setters add. The other getters return
                ' Byte2String's result without this extra step.
                Return Byte2String(_BranchName).Trim
            End Get
            Set(ByVal value As String)
                _BranchName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property


        Public Property ScripCodeNse() As String
            Get
                Return Byte2String(_ScripCodeNse)
            End Get
            Set(ByVal value As String)
                ' ScripCodeNse is 15 bytes, so the setter pads to 16 and removes from index 15.
                ' The PadRight width must always be SizeConst plus one for the byte count to
                ' match.
                _ScripCodeNse = ASCIIEncoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _RM() As Byte
        Public Property RM() As String
            Get
                Return Byte2String(_RM).Trim
            End Get
            Set(ByVal value As String)
                _RM = ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _Region() As Byte
        Public Property Region() As String
            Get
                Return Byte2String(_Region).Trim
            End Get
            Set(ByVal value As String)
                _Region = ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _Product() As Byte
        Public Property Product() As String
            Get
                Return Byte2String(_Product).Trim
            End Get
            Set(ByVal value As String)
                _Product = ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        ''' <summary>
        ''' Remarks occupies bytes 815–1014. It is declared after Product, so its bytes follow
        ''' Product's even though its property is near the top.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=200)> _
        Private _Remarks() As Byte

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _ClientGroup() As Byte

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Family() As Byte

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _SubFamily() As Byte
    End Structure

#End Region

#Region " Arbitrage Reports "

#Region " New Added on July 06, 2013 "
    ''' <summary>
    ''' Layout is a 10-byte segment name followed by seven 64-bit quantities and values starting at
    ''' offset 10, giving 66 bytes of fields.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stNetPositionSymbolWise

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Segment() As Byte
        Public Property Segment() As String
            Get
                Return Byte2String(_Segment)
            End Get
            Set(ByVal value As String)
                _Segment = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public BuyQty As Long
        Public BuyValue As Long
        Public SellQuantity As Long
        Public SellValue As Long
        Public NetQuantity As Long
        Public NetQuantityAfterDelta As Long
        Public NetValue As Long
    End Structure

    ''' <summary>
    ''' The six text arrays take 20+15+30+30+50+50 = 195 bytes. Since 195 is odd, Pack:=2 places one
    ''' padding byte after them, so the first Long, BSEQty, starts at offset 196. Resizing any text
    ''' field here moves or removes that pad.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stArbitrageReportVI

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _DealerCode() As Byte
        Public Property DealerCode() As String
            Get
                Return Byte2String(_DealerCode)
            End Get
            Set(ByVal value As String)
                _DealerCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        ''' <summary>
        ''' Client code is only 15 bytes in this record, so the setter pads to 16 and keeps the
        ''' first 15 characters.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Private _Clientname() As Byte
        Public Property Clientname() As String
            Get
                Return Byte2String(_Clientname)
            End Get
            Set(ByVal value As String)
                _Clientname = ASCIIEncoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Private _BranchName() As Byte
        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName)
            End Get
            Set(ByVal value As String)
                _BranchName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _ScripName() As Byte
        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(ByVal value As String)
                _ScripName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _NewScripName() As Byte
        Public Property NewScripName() As String
            Get
                Return Byte2String(_NewScripName)
            End Get
            Set(ByVal value As String)
                _NewScripName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        ''' <summary>
        ''' Runs of Long fields follow, 38 in all, from offset 196 to 500. Both ProfitLoss and the
        ''' later ProfLoss are separate 8-byte slots, and each must stay in place to keep the
        ''' offsets of the fields after it.
        ''' </summary>
        Public BSEQty As Long
        Public BseRate As Long
        Public NSEQty As Long
        Public NseRate As Long
        Public TotalQty As Long
        Public AvgRate As Long
        Public FnoCurr As Long
        Public FnoRate As Long
        Public NetPosn As Long
        Public FADi As Long
        Public BPS As Long

        Public FNONext As Long
        Public FNONextRate As Long
        Public RollDif As Long
        Public RollBps As Long
        Public NetRoll As Long
        Public FnoFar As Long
        Public FnoFarRATE As Long
        Public Dividend As Long
        Public AmountDeposit As Long
        Public Cumm As Long
        Public Bips As Long
        Public CorpusPerc As Long
        Public ProfitLoss As Long
        Public BanSecurities As Long

        ''' <summary>
        ''' Continues the numeric block without any gap. Blank lines between groups have no effect
        ''' on layout; only declaration order and type sizes do.
        ''' </summary>
        Public CashBODQty As Long
        Public BODFutOpenQty As Long
        Public NetQty As Long
        Public CashQty As Long
        Public CashExp As Long
        Public FNOExp As Long
        Public FutCurrQty As Long
        Public TotFutQty As Long
        Public CashPayingShort As Long
        Public FutMktIOOwnQty As Long
        Public TMPerc As Long
        Public MWPLPerc As Long
        Public ProfLoss As Long

    End Structure

    ''' <summary>
    ''' Text takes 10+15+30 = 55 bytes, so one padding byte follows and FinBalance starts at offset
    ''' 56. The 14 Long fields then run to offset 168.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stArbitrageReportVIII

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Branch() As Byte
        Public Property Branch() As String
            Get
                Return Byte2String(_Branch)
            End Get
            Set(ByVal value As String)
                _Branch = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Private _Code() As Byte
        Public Property Code() As String
            Get
                Return Byte2String(_Code)
            End Get
            Set(ByVal value As String)
                ' Code is 15 bytes wide, the same width as ClientCode in stArbitrageReportVI.
                _Code = ASCIIEncoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Private _Clientname() As Byte
        Public Property Clientname() As String
            Get
                Return Byte2String(_Clientname)
            End Get
            Set(ByVal value As String)
                _Clientname = ASCIIEncoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        Public FinBalance As Long
        Public BuyQty As Long
        Public BuyValue As Long
        Public SellQty As Long
        Public SellValue As Long
        Public NetQty As Long
        Public NetQtyAfterDelta As Long
        Public NetValue As Long
        Public MTM As Long
        Public Expenses As Long
        Public Gross As Long
        Public SpanMGN As Long
        Public ExposureMGN As Long
        Public TotalMGN As Long

    End Structure
#End Region

    ''' <summary>
    ''' Properties and their arrays are interleaved, but layout follows the arrays alone. ClientCode
    ''' sits at 0, DealerCode at 10, RegionCode at 20, BranchCode at 30, Instrument at 40 and
    ''' Exchange at 50. TerminalAlias takes 60–109, Symbol 110 and Optiontype 120, and the 27
    ''' numeric fields begin at offset 130.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stTotalsecurites

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' DealerCode is declared before its backing array _DealerCode. Visual Basic allows this,
        ''' and the array's own position after _ClientCode is what places it at offset 10.
        ''' </summary>
        Public Property DealerCode() As String
            Get
                Return Byte2String(_DealerCode)
            End Get
            Set(ByVal value As String)
                _DealerCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _DealerCode() As Byte
        Public Property RegionCode() As String
            Get
                Return Byte2String(_RegionCode)
            End Get
            Set(ByVal value As String)
                _RegionCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set

        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _RegionCode() As Byte

        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                _BranchCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set

        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _BranchCode() As Byte

        Public Property Instrument() As String
            Get
                Return Byte2String(_Instrument)
            End Get
            Set(ByVal value As String)
                _Instrument = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Instrument() As Byte
        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange)
            End Get
            Set(ByVal value As String)
                _Exchange = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Exchange() As Byte
        Public Property TerminalAlias() As String
            Get
                Return Byte2String(_TerminalAlias)
            End Get
            Set(ByVal value As String)
                ' TerminalAlias is the one 50-byte text field in this structure, while every other
                ' text field here is 10 bytes, so this setter pads to 51 rather than 11.
                _TerminalAlias = ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _TerminalAlias() As Byte

        Public Property Symbol() As String
            Get
                Return Byte2String(_Symbol)
            End Get
            Set(ByVal value As String)
                _Symbol = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Symbol() As Byte

        Public Property OptionType() As String
            Get
                Return Byte2String(_Optiontype)
            End Get
            Set(ByVal value As String)
                _Optiontype = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _Optiontype() As Byte

        ''' <summary>
        ''' Numeric block of 27 Long fields, from offset 130 to 346.
        ''' </summary>
        Public TradedBuyValue As Long
        Public TradedBuy As Long
        Public TradedSellValue As Long
        Public TradedSell As Long
        Public OpenBuyValue As Long
        Public OpenSellValue As Long
        Public NetTurnOver As Long
        Public NetQty As Long
        Public STT As Long
        Public NPL As Long
        Public NEWSTT As Long
        Public CONS As Long
        Public TotalTurnOver As Long
        Public TradedQty As Long
        Public TerminalID As Long
        Public M2M As Long
        Public ABSM2M As Long
        Public M2MPremium As Long
        Public STT123 As Long
        Public TOT As Long
        Public BPS As Long
        Public Corpus As Long
        Public Dailyamountdeployed As Long
        Public cummulativeamountdeployed As Long
        Public StrikePrice As Long
        Public NoOfClients As Long
        ''' <summary>
        ''' ExpiryDt is held as a 64-bit integer rather than a Date, so it occupies a fixed 8-byte
        ''' slot like its neighbours.
        ''' </summary>
        Public ExpiryDt As Long
    End Structure

    ''' <summary>
    ''' Text fields take 10+20+20+20 = 70 bytes, which is even, so McxPrevMgn starts at offset 70
    ''' with no padding. The 16 Long fields then run to offset 198.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stEVNOBEXCombinedCommodity
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _ClientName() As Byte
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                ' ClientName is 20 bytes here, narrower than the 50 used in stTerminalDetails and
                ' NewClient.
                _ClientName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _BRANCHNAME() As Byte
        Public Property BRANCHNAME() As String
            Get
                Return Byte2String(_BRANCHNAME)
            End Get
            Set(ByVal value As String)
                _BRANCHNAME = ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _FamilyName() As Byte
        Public Property FamilyName() As String
            Get
                Return Byte2String(_FamilyName)
            End Get
            Set(ByVal value As String)
                _FamilyName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public McxPrevMgn As Long
        Public McxMgn As Long
        Public NcdexPrevMgn As Long
        Public NcdexMgn As Long
        Public TotalPrevMargn As Long
        Public TotalMgn As Long
        Public TotalIncDecMgn As Long
        Public TotalBkd As Long
        Public TotalM2M As Long
        Public TotalBkdM2M As Long
        Public TotalLedBal As Long
        Public TotalColl As Long
        Public McxLedBal As Long
        Public NcdexLedBal As Long
        Public TotalFinLedBal As Long
        Public NCDEXAdditionalMgn As Long
    End Structure



#End Region

    ''' <summary>
    ''' Text block is 10+3+10+15+50 = 88 bytes, even, so BuyValue starts at offset 88. The 12 Long
    ''' fields end at offset 184.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stTerminalDetails
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Private _Exchange() As Byte
        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange)
            End Get
            Set(ByVal value As String)
                ' Exchange is only 3 bytes: PadRight(4).Remove(3) turns "AB" into "AB " and "ABCD"
                ' into "ABC".
                _Exchange = ASCIIEncoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _BranchCode() As Byte

        Public Property BranchCode() As String

            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                _BranchCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Private _BranchName() As Byte
        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName)
            End Get
            Set(ByVal value As String)
                ' BranchName is 15 bytes here, against 30 in stArbitrageReportVI and 50 in
                ' stClientSummaryData.
                _BranchName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _ClientName() As Byte

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public BuyValue As Long
        Public SellValue As Long
        Public NetTurnOver As Long
        Public TotalTurnOver As Long
        Public TradedQty As Long
        Public TerminalID As Long
        Public M2M As Long
        Public NoOfClients As Long
        Public NoOfBranches As Long
        Public NNFCode As Long
        Public spanmgn As Long
        Public expmgn As Long
    End Structure

    ''' <summary>
    ''' Holds only three text arrays, 10+50+30 = 90 bytes in total, with no numeric fields.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure NewClient


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _ClientName() As Byte
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Private _DealerID() As Byte
        Public Property DealerID() As String
            Get
                Return Byte2String(_DealerID)
            End Get
            Set(ByVal value As String)
                ' DealerID is 30 bytes, so the setter pads to 31 and keeps the first 30
                ' characters.
                _DealerID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

    End Structure

#Region "Market Position"

    ''' <summary>
    ''' A 50-byte symbol is followed by four Long fields at offsets 50, 58, 66 and 74. The Double
    ''' MWPLPerC sits at 82, giving 90 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stMarketPosn
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _Symbol() As Byte
        Public Property Symbol() As String
            Get
                Return Byte2String(_Symbol)
            End Get
            Set(ByVal value As String)
                _Symbol = ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public MWPL As Long
        Public MWQty As Long
        Public TradedQty As Long
        Public TradedValue As Long
        Public MWPLPerC As Double
    End Structure

#End Region

#Region "Trading Member Wise Position Limit"

    ''' <summary>
    ''' TMCode is 12 bytes and Symbol 50, making 62 bytes, so LimitQty starts at offset 62. Long and
    ''' Double fields then alternate, each 8 bytes wide.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stTradingMemberLimitData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
        Private _TMCode() As Byte
        Public Property TMCode() As String
            Get
                Return Byte2String(_TMCode)
            End Get
            Set(ByVal value As String)
                ' Twelve-character width: PadRight(13).Remove(12) always yields 12 ASCII bytes.
                _TMCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(13).Remove(12))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private _Symbol() As Byte
        Public Property Symbol() As String
            Get
                Return Byte2String(_Symbol)
            End Get
            Set(ByVal value As String)
                _Symbol = ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public LimitQty As Long
        Public ActualQty As Long
        Public Percent As Double
        Public FOLimitQty As Long
        Public FOActualQty As Long
        Public FOPercent As Double
        Public NPH As Double
        Public NPHPercent As Double
    End Structure

#End Region


    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Partial Public Structure M2MSummary


        ''' <summary>
        ''' Text arrays in declaration order add up to 281 bytes: 10, 30, 10, 10, 40, 40, 50, 1, 10,
        ''' 20, 20, 20 and 20. Because 281 is odd, Pack:=2 adds one padding byte and LedBalCash
        ''' starts at offset 282.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private pclientCode() As Byte
        Public Property clientCode() As String
            Get
                Return Byte2String(pclientCode)
            End Get
            Set(ByVal value As String)
                pclientCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))

            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Private pSymbolSeries() As Byte
        Public Property SymbolSeries() As String
            Get
                Return Byte2String(pSymbolSeries)
            End Get
            Set(ByVal value As String)
                pSymbolSeries = ASCIIEncoding.ASCII.GetBytes(value.PadRight(31).Remove(30))

            End Set
        End Property


        ''' <summary>
        ''' pCustCode, pBranchID, pBranchName, pRMName, pClientName and pFlag have no property in
        ''' this structure. They still occupy their bytes, and removing or resizing one shifts every
        ''' later field.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private pCustCode() As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private pBranchID() As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
        Private pBranchName() As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
        Private pRMName() As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Private pClientName() As Byte


        ''' <summary>
        ''' A single byte, and the reason the text block ends on an odd offset and needs a padding
        ''' byte before the numbers.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Private pFlag() As Byte

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _FamilyCode() As Byte

        ''' <summary>
        ''' The 20-byte _BranchCode and _SubBrokerCode are declared here, near the top, although
        ''' their properties appear at the end of the structure.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _BranchCode() As Byte

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _SubBrokerCode() As Byte

        ''' <summary>
        ''' Region and Partner read arrays declared just below them, with _Partner before _Region,
        ''' so in the byte stream Partner comes first, at offset 241, and Region follows at 261.
        ''' </summary>
        Public Property Region() As String
            Get
                Return Byte2String(_Region)
            End Get
            Set(ByVal value As String)
                _Region = ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property Partner() As String
            Get
                Return Byte2String(_Partner)
            End Get
            Set(ByVal value As String)
                _Partner = ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _Partner() As Byte

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _Region() As Byte


        ''' <summary>
        ''' Start of the numeric block at offset 282. The 55 eight-byte fields from here to
        ''' _StockValue end at offset 722.
        ''' </summary>
        Public LedBalCash As Long
        Public LedBalFNO As Long
        Public LedBalColl As Long
        Public LedBal As Long


        Public InitSMgn As Long
        Public InitEMgn As Long
        Public InitAddExpMgn As Long
        Public TotalInitMgn As Long


        Public FNOPosn As Long
        Public CollateralPhy As Long
        Public FNOM2M As Long


        Public OptBuyPrem As Long
        Public OptSellPrem As Long
        Public OptBSPrem As Long
        Public OptM2M As Long
        Public OptPosn As Long

        Public CurrSMgn As Long
        Public IncDecSpanMgn As Long

        Public IncDecExpMgn As Long
        Public IncDecTotalMgn As Long
        Public CurrEMgn As Long
        Public TotalCurrMgn As Long
        Public IncDecMargin As Long

        Public PDExposure As Long
        Public PDReq As Long
        Public Posn As Long
        Public MktLot As Long
        Public LastRate As Long
        Public SPANHigh As Long
        Public SPANLow As Long
        Public ExposureHigh As Long
        Public ExposureLow As Long
        Public DataDt As Long
        Public MTM As Long
        Public Risk As Long
        Public Utilization As Long
        Public TotalFunds As Long
        Public BOD As Long
        Public NetHold As Long
        Public Shortfall As Long
        ''' <summary>
        ''' Utilperc is a Double in a run of Long fields and keeps the same 8-byte width, so offsets
        ''' are unaffected.
        ''' </summary>
        Public Utilperc As Double
        Public current As Long
        Public spansf As Long
        Public OverallShortFall As Long
        Public UnrealizedAmt As Long
        Public ShortFallper As Long

        Public M2MDayObligation As Long
        Public M2MNetObligation As Long

        Public AdditionalMgn As Long
        Public SpecialMgn As Long
        Public TenderMgn As Long

        Public CombinedLed As Long
        Public TDayBal As Long
        Public NETM2M As Long
        Public _StockValue As Long
        ''' <summary>
        ''' bansc and nearexpiry are 16-bit Short fields at offsets 722 and 724. With Pack:=2 no
        ''' padding is added around them, so shortmargin follows directly at 726. Widening either to
        ''' Integer or Long would shift every field after it.
        ''' </summary>
        Public bansc As Short
        Public nearexpiry As Short
        ''' <summary>
        ''' Ten Long fields from offset 726, followed by AddExpMgn and TotLedBal, bring the numeric
        ''' block to an end at offset 822.
        ''' </summary>
        Public shortmargin As Long
        Public FinalObligation As Long
        Public ChequeReceived As Long
        Public CollateralBOD As Long
        Public BODSpan As Long
        Public BODExp As Long
        Public FDBG As Long
        Public BenAHC As Long
        Public DPAHC As Long
        Public SebiMTFDebit As Long

        Public AddExpMgn As Long
        Public TotLedBal As Long

        Public Property DealerId() As String
            Get
                Return Byte2String(_DealerId)
            End Get
            Set(ByVal value As String)
                _DealerId = ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property


        ''' <summary>
        ''' Declared after all numeric fields, so the 20-byte dealer id is the last field in the
        ''' layout, at offsets 822–841. It does not sit with the other text arrays at the top.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _DealerId() As Byte


        Public Property SubBrokerCode() As String
            Get
                Return Byte2String(_SubBrokerCode)
            End Get
            Set(ByVal value As String)
                ' SubBrokerCode and BranchCode are both 20 bytes in this structure, wider than the
                ' 10-byte branch codes used elsewhere in the file.
                _SubBrokerCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                _BranchCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property FamilyCode() As String
            Get
                Return Byte2String(_FamilyCode)
            End Get
            Set(ByVal value As String)
                ' FamilyCode is 10 bytes wide, matching the Family field of stClientSummaryData,
                ' so values copied between the two keep the same truncation.
                _FamilyCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

    End Structure


End Module
