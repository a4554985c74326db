' Declares fixed-layout records that are turned into and out of raw bytes for binary messages:
' client portfolio and M2M snapshots, request packets, position, pay-in and ledger summaries. Each
' record keeps text as fixed-length inline ASCII byte arrays and most amounts as Int64 values
' scaled by 100. String properties pad or cut text to the declared array length and decode it
' through the shared Byte2String helper. Single properties divide or multiply by 100 on the way in
' and out. Field order, types and packing form the byte layout, so any edit here changes what the
' other side reads.
Imports System.Runtime.InteropServices
Imports xHawkEyeStructures.mdlStructures
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Text

Partial Public Module mdlStructures

    ''' <summary>
    ''' Sequential layout with Pack 2 keeps fields in declaration order and aligns none above 2
    ''' bytes, so an Int64 right after an odd-length byte array starts at the next even offset, not
    ''' at a multiple of 8. CharSet only affects String and Char fields, and every text field here
    ''' is a Byte array, so it does not change the layout. Size 0 lets the fields alone decide the
    ''' size.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0, CharSet:=CharSet.Ansi)> _
    Public Structure stAlvomexGrossMargindata
        ''' <summary>
        ''' The bytes sit inline in the record, SizeConst10 of them, and are never a pointer. The
        ''' Segment property is the only way in or out as text.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _Segment() As Byte
        Private _Capital As Int64
        Private _Margin As Int64
        Private _GrossExposurePer As Int64

        Public Property Segment() As String
            Get
                Return Byte2String(_Segment)
            End Get
            Set(ByVal value As String)
                ' PadRight pads short input and Remove keeps a fixed number of leading characters,
                ' so the array gets the length that the MarshalAs attribute declares however long
                ' the input is. A Nothing value throws from PadRight, and ASCII encoding turns any
                ' non-ASCII character into a '?' byte.
                _Segment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst11).Remove(SizeConst10))
            End Set
        End Property

        Public Property Margin() As Single
            Get
                ' VB "/" always gives a Double, so a stored 1234 comes back as 12.34 and is then
                ' narrowed to Single. The setter multiplies by 100 and rounds to the nearest whole
                ' number when it converts to Int64, so 12.34 is stored as 1234. Single keeps only
                ' about seven significant digits, so amounts in the hundreds of thousands or more
                ' cannot round-trip every hundredth.
                Return _Margin / 100
            End Get
            Set(ByVal value As Single)
                _Margin = value * 100
            End Set
        End Property

        Public Property Capital() As Single
            Get
                Return _Capital / 100
            End Get
            Set(ByVal value As Single)
                _Capital = value * 100
            End Set
        End Property

        Public Property GrossExposurePer() As Single
            Get
                Return _GrossExposurePer / 100
            End Get
            Set(ByVal value As Single)
                _GrossExposurePer = value * 100
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' One reply packet carries a packet counter, a Short record count and a block of 200 portfolio
    ''' records, all inline, then a one-byte completion flag. Data must hold exactly cNoOfRecs
    ''' elements when it is marshaled, because the marshaler rejects an embedded array whose length
    ''' differs from the declared size.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0, CharSet:=CharSet.Ansi)> _
    Public Structure stGlobeClwisescripwiseportfolioResponse
        ''' <summary>
        ''' Dim inside a Structure declares a private field with no accessor here, yet it still
        ''' takes its 4 bytes at the head of the layout.
        ''' </summary>
        Dim PktCount As Integer
        ''' <summary>
        ''' A Const is not an instance field and takes no bytes. It only fixes the array length in
        ''' the attribute below, so a change here changes the packet size.
        ''' </summary>
        Public Const cNoOfRecs As Integer = 200 'Max 200
        Dim Recs As Short
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> Public Data() As stGlobeClWiseScripWisePortfolioData
        ''' <summary>
        ''' The flag is kept as a single byte and not as a Boolean, so it takes exactly one byte at
        ''' the end of the packet.
        ''' </summary>
        Private _SendComp As Byte
        Public Property SendComp() As Boolean
            Get
                ' Only the byte value 1 reads as True. Zero and any other value, such as 2, read
                ' as False. The setter only ever writes 1 or 0.
                Return (_SendComp = 1)
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _SendComp = 1
                Else
                    _SendComp = 0
                End If
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' One client-and-scrip portfolio row. Five text fields lead, then Int64 amounts, three Double
    ''' percentages and raw Int64 fields. It is carried 200 at a time inside the response packet
    ''' above.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0, CharSet:=CharSet.Ansi)> _
    Public Structure stGlobeClWiseScripWisePortfolioData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst50)> Private _ClientName() As Byte
        ''' <summary>
        ''' ScripName uses a literal 15-byte length, not a SizeConst value, so its setter below uses
        ''' literal 16 and 15 to match.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=15)> Private _ScripName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst20)> Private _Scripcode() As Byte
        ''' <summary>
        ''' NetQty and every public Int64 from BOD onward have no property, so callers read and
        ''' write the wire integer as it is, with no division by 100 here.
        ''' </summary>
        Public NetQty As Int64
        Private _LiqValue As Int64
        Private _CurrLedBal As Int64
        Private _BODLedBal As Int64
        Private _NetLiqValue As Int64
        Private _BuyValue As Int64
        Private _SellValue As Int64
        Private _TotalStockVal As Int64
        ''' <summary>
        ''' These three percentage fields are Double on the wire. Their properties still scale by
        ''' 100, but nothing is rounded: Single 12.5 is stored as 1250.0 and read back as 12.5.
        ''' </summary>
        Private _StockPerC As Double
        Private _DebtPerC As Double
        Private _MktMovementPerc As Double
        Private _LedBal As Int64
        Private _SafetyCover As Int64
        Private _RiskPerc As Int64
        Private _ChequeRec As Int64
        Public BOD As Int64
        Public OverallCoverPer As Int64
        Public OthScripsVal As Int64
        Public Risk_ConcPer As Int64
        Public NetLedger As Int64
        Public Scripvalue As Int64
        Public perNetledgerScripvalue As Int64
        Public LastRate As Int64
        Public Haircut As Int64
        Public LTV As Int64
        Public ADBCard As Int64

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst11).Remove(SizeConst10))
            End Set
        End Property

        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst11).Remove(SizeConst10))
            End Set
        End Property

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst51).Remove(SizeConst50))
            End Set
        End Property

        Public Property ScripName() As String
            Get
                ' Unlike the other text getters in this record, this one trims, so the spaces the
                ' setter pads with never reach the caller.
                Return Byte2String(_ScripName).Trim()
            End Get
            Set(ByVal value As String)
                ' Worked case: "RELIANCE" (8 characters) is padded to 16 and then cut at 15,
                ' giving 8 letters and 7 spaces, which is 15 bytes. A 20-character name keeps its
                ' first 15. The extra pad character is needed because String.Remove throws when
                ' its start index is not inside the string, so exactly 15 characters without
                ' padding would fail.
                _ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property Scripcode() As String
            Get
                Return Byte2String(_Scripcode)
            End Get
            Set(ByVal value As String)
                _Scripcode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst21).Remove(SizeConst20))
            End Set
        End Property

        Public Property CurrLedBal() As Single
            Get
                Return _CurrLedBal / 100
            End Get
            Set(ByVal value As Single)
                _CurrLedBal = value * 100
            End Set
        End Property

        Public Property BODLedBal() As Single
            Get
                Return _BODLedBal / 100
            End Get
            Set(ByVal value As Single)
                _BODLedBal = value * 100
            End Set
        End Property

        Public Property LiqValue() As Single
            Get
                Return _LiqValue / 100
            End Get
            Set(ByVal value As Single)
                _LiqValue = value * 100
            End Set
        End Property

        Public Property NetLiqValue() As Single
            Get
                Return _NetLiqValue / 100
            End Get
            Set(ByVal value As Single)
                _NetLiqValue = value * 100
            End Set
        End Property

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

        Public Property TotalStockVal() As Single
            Get
                Return _TotalStockVal / 100
            End Get
            Set(ByVal value As Single)
                _TotalStockVal = value * 100
            End Set
        End Property

        Public Property StockPerC() As Single
            Get
                ' The Double field divided by 100 is narrowed to Single, so a stored 1250.0
                ' returns 12.5.
                Return _StockPerC / 100
            End Get
            Set(ByVal value As Single)
                _StockPerC = value * 100
            End Set
        End Property

        Public Property DebtPerC() As Single
            Get
                Return _DebtPerC / 100
            End Get
            Set(ByVal value As Single)
                _DebtPerC = value * 100
            End Set
        End Property

        Public Property MktMovementPerc() As Single
            Get
                Return _MktMovementPerc / 100
            End Get
            Set(ByVal value As Single)
                _MktMovementPerc = value * 100
            End Set
        End Property

        Public Property LedBal() As Single
            Get
                Return _LedBal / 100
            End Get
            Set(ByVal value As Single)
                _LedBal = value * 100
            End Set
        End Property

        Public Property SafetyCover() As Single
            Get
                Return _SafetyCover / 100
            End Get
            Set(ByVal value As Single)
                _SafetyCover = value * 100
            End Set
        End Property

        Public Property RiskPerc() As Single
            Get
                Return _RiskPerc / 100
            End Get
            Set(ByVal value As Single)
                _RiskPerc = value * 100
            End Set
        End Property

        Public Property ChequeRec() As Single
            Get
                Return _ChequeRec / 100
            End Get
            Set(ByVal value As Single)
                _ChequeRec = value * 100
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Per-client M2M and margin snapshot. Six fixed text fields lead, then Int64 amounts behind
    ''' Single properties, one Double cover percentage and a tail of raw public Int64 fields. Every
    ''' field, public or private, keeps its place in the byte layout.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0, CharSet:=CharSet.Ansi)> _
    Public Structure stBelviroM2MData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _FamilyCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _SubBroker() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst50)> Private _ClientName() As Byte
        ''' <summary>
        ''' A 4-byte field, so the following Int64 starts 4 bytes later. Its setter pads with
        ''' SizeConst5 and keeps SizeConst4 characters.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Private _CombAlert() As Byte
        Private _LedBal As Int64
        Private _ChequeRecd As Int64
        Private _CashBuyValue As Int64
        Private _CashSellValue As Int64
        Private _CashM2M As Int64
        Private _FNOM2M As Int64
        Private _FNOMargin As Int64
        Private _TotalM2M As Int64
        Private _ShortSell As Int64
        Private _OptBSPrem As Int64
        Private _RealTimeLedBal As Int64
        Private _Collateral As Int64
        Private _LiquidateValue As Int64
        ''' <summary>
        ''' The only Double in this record. It sits between Int64 fields, and its property scales by
        ''' 100 without rounding to a whole number.
        ''' </summary>
        Private _CoverPerc As Double
        Private _CurrencyM2M As Int64
        Private _CurrencyMargin As Int64
        Private _MarginPerc As Int64
        ''' <summary>
        ''' From here to the end of the record, fields are raw public Int64 values with no scaling
        ''' property. Callers handle any fixed-point meaning themselves.
        ''' </summary>
        Public MCXSXMargin As Int64
        Public MCXSXM2M As Int64
        Public MCXCOMMMGN As Int64
        Public MCXCOMMM2M As Int64
        Public NCDEXCOMMMGN As Int64 'NCDEXComm margin
        Public NCDEXCOMMM2M As Int64 'NCDEXComm M2M
        Public TotalMargin As Int64 'Total Margin
        Public CombLedBal As Int64
        Public CombNOofTime As Int64
        Public NBFCLedger As Int64
        Public NBFCValue As Int64
        Public NBFCAfterAHC As Int64
        Public DPAHC As Int64
        Public BenAHC As Int64
        Public DPBenAHC As Int64

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst11).Remove(SizeConst10))
            End Set
        End Property

        Public Property FamilyCode() As String
            Get
                Return Byte2String(_FamilyCode)
            End Get
            Set(ByVal value As String)
                _FamilyCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst11).Remove(SizeConst10))
            End Set
        End Property

        Public Property SubBroker() As String
            Get
                Return Byte2String(_SubBroker)
            End Get
            Set(ByVal value As String)
                _SubBroker = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst11).Remove(SizeConst10))
            End Set
        End Property

        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst11).Remove(SizeConst10))
            End Set
        End Property

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst51).Remove(SizeConst50))
            End Set
        End Property

        Public Property CombAlert() As String
            Get
                Return Byte2String(_CombAlert)
            End Get
            Set(ByVal value As String)
                ' Same pad-then-cut step as the other text setters, sized for the 4-byte alert
                ' field.
                _CombAlert = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst5).Remove(SizeConst4))
            End Set
        End Property

        Public Property LedBal() As Single
            Get
                Return _LedBal / 100
            End Get
            Set(ByVal value As Single)
                _LedBal = value * 100
            End Set
        End Property

        Public Property ChequeRecd() As Single
            Get
                Return _ChequeRecd / 100
            End Get
            Set(ByVal value As Single)
                _ChequeRecd = value * 100
            End Set
        End Property

        Public Property CashBuyValue() As Single
            Get
                Return _CashBuyValue / 100
            End Get
            Set(ByVal value As Single)
                _CashBuyValue = value * 100
            End Set
        End Property

        Public Property CashSellValue() As Single
            Get
                Return _CashSellValue / 100
            End Get
            Set(ByVal value As Single)
                _CashSellValue = value * 100
            End Set
        End Property

        Public Property CashM2M() As Single
            Get
                Return _CashM2M / 100
            End Get
            Set(ByVal value As Single)
                _CashM2M = value * 100
            End Set
        End Property

        Public Property FNOM2M() As Single
            Get
                Return _FNOM2M / 100
            End Get
            Set(ByVal value As Single)
                _FNOM2M = value * 100
            End Set
        End Property

        Public Property FNOMargin() As Single
            Get
                Return _FNOMargin / 100
            End Get
            Set(ByVal value As Single)
                _FNOMargin = value * 100
            End Set
        End Property

        Public Property TotalM2M() As Single
            Get
                Return _TotalM2M / 100
            End Get
            Set(ByVal value As Single)
                _TotalM2M = value * 100
            End Set
        End Property

        Public Property ShortSell() As Single
            Get
                Return _ShortSell / 100
            End Get
            Set(ByVal value As Single)
                _ShortSell = value * 100
            End Set
        End Property

        Public Property OptBSPrem() As Single
            Get
                Return _OptBSPrem / 100
            End Get
            Set(ByVal value As Single)
                _OptBSPrem = value * 100
            End Set
        End Property

        Public Property RealTimeLedBal() As Single
            Get
                Return _RealTimeLedBal / 100
            End Get
            Set(ByVal value As Single)
                _RealTimeLedBal = value * 100
            End Set
        End Property

        Public Property Collateral() As Single
            Get
                Return _Collateral / 100
            End Get
            Set(ByVal value As Single)
                _Collateral = value * 100
            End Set
        End Property

        Public Property LiquidateValue() As Single
            Get
                Return _LiquidateValue / 100
            End Get
            Set(ByVal value As Single)
                _LiquidateValue = value * 100
            End Set
        End Property

        Public Property CoverPerc() As Single
            Get
                ' The Double divided by 100 and narrowed to Single. A stored 8750.0 reads back as
                ' 87.5.
                Return _CoverPerc / 100
            End Get
            Set(ByVal value As Single)
                _CoverPerc = value * 100
            End Set
        End Property

        Public Property CurrencyM2M() As Single
            Get
                Return _CurrencyM2M / 100
            End Get
            Set(ByVal value As Single)
                _CurrencyM2M = value * 100
            End Set
        End Property

        Public Property CurrencyMargin() As Single
            Get
                Return _CurrencyMargin / 100
            End Get
            Set(ByVal value As Single)
                _CurrencyMargin = value * 100
            End Set
        End Property

        Public Property MarginPerc() As Single
            Get
                Return _MarginPerc / 100
            End Get
            Set(ByVal value As Single)
                _MarginPerc = value * 100
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Request packet: login, client, free-text remarks, a date kept as text, a segment and a Short
    ''' flag, in that byte order. It has no packet counter or record count.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0, CharSet:=CharSet.Ansi)> _
    Public Structure stClientRemarksRequest
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _LoginID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst100)> Private _Remarks() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst100)> Private _DataDt() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _Segment() As Byte
        ''' <summary>
        ''' A 2-byte Short, so the record ends 2 bytes after the segment text.
        ''' </summary>
        Public IsBod As Short

        Public Property LoginID() As String
            Get
                ' A structure created without setting LoginID holds Nothing in this array. The
                ' guard returns an empty string instead of handing Nothing to Byte2String. Only
                ' the LoginID getters in this file have this guard; the other getters pass their
                ' field straight through.
                If Not IsNothing(_LoginID) Then
                    Return Byte2String(_LoginID)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst11).Remove(SizeConst10))
            End Set
        End Property

        Public Property ClientCode() As String
            Get
                ' The result is trimmed, so a code set as "AB" returns "AB" and not the padded
                ' form.
                Return Byte2String(_ClientCode).Trim
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst11).Remove(SizeConst10))
            End Set
        End Property

        Public Property Segment() As String
            Get
                Return Byte2String(_Segment).Trim
            End Get
            Set(ByVal value As String)
                _Segment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst11).Remove(SizeConst10))
            End Set
        End Property

        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks)
            End Get
            Set(ByVal value As String)
                _Remarks = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst101).Remove(SizeConst100))
            End Set
        End Property

        Public Property DataDt() As String
            Get
                Return Byte2String(_DataDt).Trim
            End Get
            Set(ByVal value As String)
                ' The date is held as up to SizeConst100 ASCII characters, not as a date type. The
                ' text is stored as given and only trimmed on read.
                _DataDt = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst101).Remove(SizeConst100))
            End Set
        End Property

    End Structure


    ''' <summary>
    ''' Stock update packet: login, client, scrip name and a 2-byte type code, then a Short flag, an
    ''' Int64 quantity and a Double rate exposed as raw public fields.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0, CharSet:=CharSet.Ansi)> _
    Public Structure stStockUpdate
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _LoginID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst50)> Private _ScripName() As Byte
        ''' <summary>
        ''' A literal 2-byte field, matched by the PadRight(3).Remove(2) setter below.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Private _Type() As Byte
        Public IsBod As Short
        ''' <summary>
        ''' Public raw fields. The bod value is a plain Int64 and rate is a plain Double, with no
        ''' scaling by 100 in this record.
        ''' </summary>
        Public bod As Int64
        Public rate As Double

        Public Property LoginID() As String
            Get
                If Not IsNothing(_LoginID) Then
                    Return Byte2String(_LoginID)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst11).Remove(SizeConst10))
            End Set
        End Property

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst11).Remove(SizeConst10))
            End Set
        End Property

        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(ByVal value As String)
                _ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst51).Remove(SizeConst50))
            End Set
        End Property

        Public Property Type() As String
            Get
                ' Trimming undoes the setter's padding: "X" is stored as "X" plus a space and read
                ' back as "X".
                Return Byte2String(_Type).Trim()
            End Get
            Set(ByVal value As String)
                ' Padding to 3 before cutting at 2 keeps Remove from throwing on a 2-character
                ' input. Longer input keeps its first 2 characters.
                _Type = System.Text.Encoding.ASCII.GetBytes(value.PadRight(3).Remove(2))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Login plus remarks, then a private 4-byte counter. The Const below adds no bytes, so the
    ''' counter follows the remarks directly.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0, CharSet:=CharSet.Ansi)> _
    Public Structure stClientAmountDetails
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _LoginID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst100)> Private _Remarks() As Byte
        ''' <summary>
        ''' The value 1 lives only in code and is not sent in the packet.
        ''' </summary>
        Public Const cNoOfRecs As Short = 1
        Dim Pktcount As Integer

        Public Property LoginID() As String
            Get
                If Not IsNothing(_LoginID) Then
                    Return Byte2String(_LoginID)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst11).Remove(SizeConst10))
            End Set
        End Property

        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks)
            End Get
            Set(ByVal value As String)
                _Remarks = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst101).Remove(SizeConst100))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Login plus a SizeConst50-byte name, then a private 4-byte counter. As in the record above,
    ''' the Const adds no bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0, CharSet:=CharSet.Ansi)> _
Public Structure stGetScripNames
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _LoginID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst50)> Private _Name() As Byte
        Public Const cNoOfRecs As Short = 100
        Dim Pktcount As Integer

        Public Property LoginID() As String
            Get
                If Not IsNothing(_LoginID) Then
                    Return Byte2String(_LoginID)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst11).Remove(SizeConst10))
            End Set
        End Property

        Public Property Name() As String
            Get
                Return Byte2String(_Name)
            End Get
            Set(ByVal value As String)
                _Name = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst51).Remove(SizeConst50))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Per-scrip position record: two text codes, three groups of a 4-byte Integer quantity with
    ''' two Int64 amounts, then two Int64 totals. None of the numeric fields has a property here.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0, CharSet:=CharSet.Ansi)> _
    Public Structure stCompanyWisePositionData

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _ScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst30)> Private _ScripCodeNSE() As Byte
        ''' <summary>
        ''' Because of Pack 2, the Int64 after each 4-byte Integer is not padded to an 8-byte
        ''' boundary. Changing this Integer to Int64 would shift every later field by 4 bytes.
        ''' </summary>
        Dim DP1Qty As Integer
        Dim Rate1 As Int64
        Dim Value1 As Int64
        Dim DP2Qty As Integer
        Dim Rate2 As Int64
        Dim Value2 As Int64
        Dim DP3Qty As Integer
        Dim Rate3 As Int64
        Dim Value3 As Int64
        Dim TotalDP As Int64
        Dim TotalValue As Int64
        Public Property ScripCode() As String
            Get
                Return Byte2String(_ScripCode)
            End Get
            Set(ByVal value As String)
                _ScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst11).Remove(SizeConst10))
            End Set
        End Property
        Public Property ScripCodeNSE() As String
            Get
                ' This getter trims while ScripCode above does not, so trailing padding survives
                ' only on the plain code.
                Return Byte2String(_ScripCodeNSE).Trim
            End Get
            Set(ByVal value As String)
                _ScripCodeNSE = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst31).Remove(SizeConst30))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Exchange-wise pay-in and pay-out summary: one SizeConst10-byte exchange name and eight
    ''' private Int64 amounts. No shown property divides them by 100.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0, CharSet:=CharSet.Ansi)> _
    Public Structure stExchangeWisePayInPayoutData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _Exchange() As Byte
        Dim Buy As Int64
        Dim Sell As Int64
        Dim Total As Int64
        Dim T2TBuy As Int64
        Dim T2TSell As Int64
        Dim TotalT2T As Int64
        Dim NetValue As Int64
        Dim EarlyPayIn As Int64

        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange)
            End Get
            Set(ByVal value As String)
                _Exchange = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst11).Remove(SizeConst10))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Commodity position row: exchange, scrip and expiry text of different fixed lengths, then
    ''' nine private Int64 quantities and rates. Only the three text fields have properties, and all
    ''' three trim on read.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0, CharSet:=CharSet.Ansi)> _
    Public Structure stCommPosnDetailsData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _Exchange() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst30)> Private _ScripName() As Byte
        ''' <summary>
        ''' A literal 15-byte expiry, matched by the setter's PadRight(16).Remove(15). The expiry is
        ''' kept as text, not as a date.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=15)> Private _Expiry() As Byte
        Dim BOD As Int64
        Dim Rate As Int64
        Dim BuyQty As Int64
        Dim BuyAvgRate As Int64
        Dim SellQty As Int64
        Dim SellAvgRate As Int64
        Dim NetQty As Int64
        Dim LastRate As Int64
        Dim MktLot As Int64

        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange).Trim
            End Get
            Set(ByVal value As String)
                _Exchange = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst11).Remove(SizeConst10))
            End Set
        End Property

        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName).Trim
            End Get
            Set(ByVal value As String)
                ' Literal 31 and 30 are used here, while the array length comes from SizeConst30.
                _ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        Public Property Expiry() As String
            Get
                Return Byte2String(_Expiry).Trim
            End Get
            Set(ByVal value As String)
                _Expiry = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Derivative-segment margin and pay-in summary. The six Int64 fields are Public despite their
    ''' underscore names, so callers can reach the scaled wire value directly or through the Single
    ''' property that divides it by 100.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0, CharSet:=CharSet.Ansi)> _
    Public Structure stExchangeWisePayInPayoutDerivativeSegmentData
        ''' <summary>
        ''' A literal 7-byte segment. Its setter pads to 8 and cuts at 7, and the getter trims the
        ''' padding.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7)> Private _Segment() As Byte
        Public _SpanMgn As Int64
        Public _ExposureMgn As Int64
        Public _TotalMgn As Int64

        Public _M2M As Int64
        Public _OptionPremium As Int64
        Public _PayInOut As Int64


        Public Property Segment() As String
            Get
                Return Byte2String(_Segment).Trim
            End Get
            Set(ByVal value As String)
                _Segment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(8).Remove(7))
            End Set
        End Property

        Public Property SpanMgn() As Single
            Get
                ' A stored 1500050 reads as 15000.5, which is near the edge of what Single carries
                ' without losing the last hundredth.
                Return _SpanMgn / 100
            End Get
            Set(ByVal value As Single)
                _SpanMgn = value * 100
            End Set
        End Property

        Public Property ExposureMgn() As Single
            Get
                Return _ExposureMgn / 100
            End Get
            Set(ByVal value As Single)
                _ExposureMgn = value * 100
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

        Public Property M2M() As Single
            Get
                Return _M2M / 100
            End Get
            Set(ByVal value As Single)
                _M2M = value * 100
            End Set
        End Property

        Public Property OptionPremium() As Single
            Get
                Return _OptionPremium / 100
            End Get
            Set(ByVal value As Single)
                _OptionPremium = value * 100
            End Set
        End Property

        Public Property PayInOut() As Single
            Get
                Return _PayInOut / 100
            End Get
            Set(ByVal value As Single)
                _PayInOut = value * 100
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Account-wise control statement: a SizeConst10 code and a SizeConst20 name, then fifteen
    ''' private Int64 debit and credit amounts in a fixed order. Both text getters trim.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0, CharSet:=CharSet.Ansi)> _
    Public Structure stControlStatementData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _AccountCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst20)> Private _AccountName() As Byte

        ''' <summary>
        ''' These fields have no property here. Their order and their 8-byte size still set the
        ''' layout, so reordering them would change how every later amount is read.
        ''' </summary>
        Dim BSEDrCr As Int64
        Dim NSEDrCr As Int64
        Dim NSEFDrCr As Int64
        Dim NSECDrCr As Int64
        Dim NCDXDrCr As Int64
        Dim MCXDrCr As Int64
        Dim DGCXDrCr As Int64
        Dim OtherDrCr As Int64
        Dim MarginAC As Int64
        Dim Colletral As Int64
        Dim BenStocks As Int64
        Dim PoaStocks As Int64
        Dim SpanReq As Int64
        Dim FinalDrCr As Int64
        Dim OverallDrCr As Int64

        Public Property AccountCode() As String
            Get
                Return Byte2String(_AccountCode).Trim
            End Get
            Set(ByVal value As String)
                _AccountCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst11).Remove(SizeConst10))
            End Set
        End Property

        Public Property AccountName() As String
            Get
                Return Byte2String(_AccountName).Trim
            End Get
            Set(ByVal value As String)
                _AccountName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst21).Remove(SizeConst20))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Ageing request: a login, a 3-byte column selector, then filter values. The login has no
    ''' property in this record, so it stays Nothing unless it is set some other way.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0, CharSet:=CharSet.Ansi)> _
    Public Structure stAgeingRequest
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _LoginID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Private _sColData() As Byte
        Dim iBalanceType As Integer
        Dim iClientType As Integer
        ''' <summary>
        ''' Despite its name, this is a 4-byte Single on the wire, not an Integer.
        ''' </summary>
        Dim iBalancesRs As Single
        Dim iNotTradedDays As Integer
        Dim iBalanceMoreThanDays As Integer

        ''' <summary>
        ''' The getter trims; the setter pads with SizeConst6 and keeps SizeConst5 characters.
        ''' </summary>
        Public Property sColData() As String
            Get
                Return Byte2String(_sColData).Trim
            End Get
            Set(ByVal value As String)
                _sColData = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst6).Remove(SizeConst5))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Ageing result row: a client code, a Double ledger balance and an Int64 date value. The date
    ''' is kept as a number, and nothing here converts it to a date.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0, CharSet:=CharSet.Ansi)> _
    Public Structure stAgeingData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst10)> Private _ClientCode() As Byte
        Dim LedBal As Double
        ''' <summary>
        ''' The balance is a raw Double. Unlike the Int64 amounts elsewhere in this module, no
        ''' property scales it by 100.
        ''' </summary>
        Dim Datadt As Int64

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst11).Remove(SizeConst10))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Circuit-filter summary per scrip group: a SizeConst6-byte group label, then three private
    ''' Int64 counts, upper, lower and total, with no accessors here.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, Size:=0, CharSet:=CharSet.Ansi)> _
    Public Structure stCircuitFilterSummaryData
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=SizeConst6)> Private _ScripGroup() As Byte
        Dim UpperCircuit As Int64
        Dim LowerCircuit As Int64
        Dim Total As Int64
        Public Property ScripGroup() As String
            Get
                Return Byte2String(_ScripGroup)
            End Get
            Set(ByVal value As String)
                ' Pads with SizeConst7 and keeps SizeConst6 characters, the same pairing as every
                ' other text setter, so the bytes match the array length declared above. The
                ' getter does not trim, so padding comes back to the caller.
                _ScripGroup = System.Text.Encoding.ASCII.GetBytes(value.PadRight(SizeConst7).Remove(SizeConst6))
            End Set
        End Property
    End Structure
End Module
