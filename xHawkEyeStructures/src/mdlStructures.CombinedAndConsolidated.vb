' Defines fixed-size binary records for per-client margin, mark-to-market, ledger and risk
' figures, so that each record can be marshalled to or from a flat byte block of known length.
' Every structure uses sequential layout with 2-byte packing. Each keeps its text columns as
' private byte arrays whose marshalled width is fixed by MarshalAs SizeConst, and exposes each one
' through a string property. Each setter pads and cuts the string to exactly the slot width before
' ASCII-encoding it, so the managed array always matches the marshalled slot; each getter hands
' the bytes to Byte2String. Numeric columns are public Int64 fields, with a few Int16, Int32 and
' Byte fields, that callers read and write directly.
Imports ClassLibrary.mdlCommon

Partial Public Module mdlStructures

    ''' <summary>
    ''' Per-client record of deposits, buy/sell values, and previous and current margins and M2M by
    ''' exchange and segment, followed by totals. With Pack:=2 the 10-byte client code fills offsets
    ''' 0–9 and the 24 Int64 fields follow back to back from offset 10, giving a 202-byte image.
    ''' Changing the field order or an array width shifts every later offset, and code that reads or
    ''' writes that image must change with it.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)> Public Structure stExchangeWiseMarginData
        ''' <summary>
        ''' The marshaller copies exactly 10 bytes for this slot, so the array must be 10 long;
        ''' assign it only through ClientCode, which enforces that. In a newly created structure
        ''' this array stays Nothing until the setter runs.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        Public EqDeposit As Int64
        Public BSEBuySell As Int64
        Public NSEBuySell As Int64
        Public PrevFNOMgn As Int64
        Public CurrFNOMgn As Int64
        Public EqM2M As Int64
        Public CurrencyDeposit As Int64
        Public PrevNSEMgnCurrency As Int64
        Public CurrNSEMgnCurrency As Int64
        Public PrevMCXCurrencyMgn As Int64
        Public CurrMCXCurrencyMgn As Int64
        Public MCXCurrencyM2M As Int64
        Public CommDeposit As Int64
        Public PrevMCXMgn As Int64
        Public CurrMCXMgn As Int64
        Public PrevNCDEXMgn As Int64
        Public CurrNCDEXMgn As Int64
        Public PrevICEXMgn As Int64
        Public CurrICEXMgn As Int64
        Public CombCommodityM2M As Int64
        Public TotalDeposite As Int64
        Public TotalMgn As Int64
        Public TotalBuySell As Int64
        Public TotalM2M As Int64

        Public Property ClientCode() As String
            Get
                ' The getter does no trimming of its own; whether the setter's pad spaces come
                ' back to the caller depends entirely on Byte2String.
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                ' PadRight(11) guarantees at least 11 characters, so Remove(10) gets a valid start
                ' index and leaves exactly 10 characters. Example: "AB12" becomes "AB12" followed
                ' by six spaces, and "ABCDEFGHIJKL" is cut to "ABCDEFGHIJ". ASCII encoding gives
                ' one byte per character, so the array is always 10 bytes, and any non-ASCII
                ' character is stored as '?'. Assigning Nothing throws NullReferenceException at
                ' PadRight.
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Client row of deposit, total M2M, total margin and their percentage columns, keyed by branch
    ''' and client. The three text slots of 10, 10 and 50 bytes sit at offsets 0, 10 and 20, so
    ''' Deposit starts at offset 70. The percentages are stored as Int64 like the amounts, and this
    ''' structure applies no scaling to any of them.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)> Public Structure stGlobeCurrM2MData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        Public Deposit As Int64
        Public TotalM2M As Int64
        Public M2MPerc As Int64
        Public TotalMargin As Int64
        Public MarginPerc As Int64

        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                ' Uses the same 10-character cut as ClientCode. Two branch IDs that differ only
                ' after the tenth character therefore become identical in the record.
                _BranchID = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                ' The name slot is 50 bytes wide. A 62-character name loses its last 12
                ' characters, and a short name is space-filled to 50.
                _ClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Branch and client summary of ledger balance, holding, F&amp;O margin and obligation, cash
    ''' buy and sell values, and coverage columns. Text slots of 10, 30, 10 and 30 bytes fill
    ''' offsets 0–79, so LedBal starts at offset 80, and the 20 Int64 fields end at offset 240.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)> Public Structure stVenSummData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Private _BranchName() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Private _ClientName() As Byte
        Public LedBal As Int64
        Public Holding As Int64
        Public PrevMgn As Int64
        Public FNOM2M As Int64
        Public NetPremium As Int64
        Public DayObligation As Int64
        Public CurrMgn As Int64
        Public IncDecMargin As Int64
        Public FNOObligation As Int64
        Public FNOTurnover As Int64
        Public FNOExposure As Int64
        Public OptionMTM As Int64
        Public IntradayMTM As Int64
        Public CashBuyValue As Int64
        Public CashSellValue As Int64
        Public NeckedSellValue As Int64
        Public CashM2MObligation As Int64
        Public NetHoldingValue As Int64
        Public NetObligation As Int64
        Public CoveredUncovered As Int64

        ''' <summary>
        ''' BranchName is written before BranchID among the properties, but property order adds no
        ''' bytes and has no effect on the marshalled layout. Only the order of the field
        ''' declarations above decides the offsets.
        ''' </summary>
        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName)
            End Get
            Set(ByVal value As String)
                ' For this 30-byte slot, padding to 31 and removing from index 30 yields exactly
                ' 30 characters, which matches SizeConst:=30.
                _BranchName = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                ' In this record the client name is only 30 bytes, narrower than the 50-byte name
                ' in stGlobeCurrM2MData. A name copied from there keeps only its first 30
                ' characters.
                _ClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Client F&amp;O risk row with initial, today's and changed SPAN and exposure margins, option
    ''' premiums, obligations and shortage columns. The text slots total 91 bytes
    ''' (10+20+1+20+20+20). Pack:=2 puts the next Int64 on an even offset, so one padding byte
    ''' follows and LedBalFNO starts at offset 92, not 91. Resizing any slot by an odd count moves
    ''' that padding and every later field.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)> Public Structure stVenFNOM2MSummary
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _ClientName() As Byte
        ''' <summary>
        ''' This is a one-byte text slot holding a character. It is not the Boolean-style byte used
        ''' for Flag in stCombReportIIData.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Private _Flag() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _Remark() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _FamilyCode() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _SubBranchCode() As Byte
        Public LedBalFNO As Int64
        Public InitSPANMgn As Int64
        Public InitExposureMgn As Int64
        Public InitTotalMgn As Int64
        Public FNOM2M As Int64
        Public OptM2M As Int64
        Public OptBuyPrem As Int64
        Public OptSellPrem As Int64
        Public OptBSPrem As Int64
        Public OptPosn As Int64
        Public TodaysSPANMgn As Int64
        Public TodaysExposureMgn As Int64
        Public TodaysTotalMgn As Int64
        Public IncDecSPANMgn As Int64
        Public IncDecExposureMgn As Int64
        Public IncDecTotalMgn As Int64
        Public DayObligation As Int64
        Public NetObligation As Int64
        Public ChequesRecd As Int64
        Public OptLiquidateVal As Int64
        Public FOShortage As Int64
        Public Risk As Int64
        Public NetFund As Int64
        Public CashCr As Int64

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property Flag() As String
            Get
                Return Byte2String(_Flag)
            End Get
            Set(ByVal value As String)
                ' PadRight(2).Remove(1) keeps only the first character. "Y" stays "Y", "Yes"
                ' becomes "Y", and "No" becomes "N", so any two values that share their first
                ' letter are stored the same way.
                _Flag = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property
        Public Property Remark() As String
            Get
                Return Byte2String(_Remark)
            End Get
            Set(ByVal value As String)
                ' Remark, ClientName, FamilyCode and SubBranchCode in this record all use the
                ' 20-byte form: pad to 21 characters, then remove from index 20. For example, a
                ' 25-character remark keeps its first 20 characters.
                _Remark = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                ' The client name is only 20 bytes here. Names longer than 20 characters are
                ' truncated in this record, even where other records keep 30 or 50.
                _ClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property FamilyCode() As String
            Get
                Return Byte2String(_FamilyCode)
            End Get
            Set(ByVal value As String)
                _FamilyCode = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property SubBranchCode() As String
            Get
                Return Byte2String(_SubBranchCode)
            End Get
            Set(ByVal value As String)
                _SubBranchCode = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' F&amp;O summary row whose columns differ from stVenFNOM2MSummary: it has no flag slot and no
    ''' initial or change-in margin fields, and it adds commodity and currency M2M and margin
    ''' figures. Its text slots total 90 bytes (10+20+20+20+20), an even number, so LedBalFNO sits
    ''' at offset 90 with no padding byte. The two records are therefore not byte-compatible, even
    ''' where their field names match.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)> Public Structure stKYNFNOM2MSummary
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _ClientName() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _Remark() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _FamilyCode() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _SubBranchCode() As Byte
        Public LedBalFNO As Int64
        Public FNOM2M As Int64
        Public CommodityM2M As Int64
        Public CommodityMgn As Int64
        Public M2Mper As Int64
        Public OptM2M As Int64
        Public OptBuyPrem As Int64
        Public OptSellPrem As Int64
        Public OptBSPrem As Int64
        Public OptPosn As Int64
        Public TodaysSPANMgn As Int64
        Public TodaysExposureMgn As Int64
        Public TodaysTotalMgn As Int64
        Public ChequesRecd As Int64
        Public OptLiquidateVal As Int64
        Public FOShortage As Int64
        Public Risk As Int64
        Public NetFund As Int64
        Public CurrencyM2M As Int64
        Public CurrencyMgn As Int64
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                ' The client code is cut to 10 characters, which makes it the narrowest text
                ' column in this record; the other four slots are each 20 bytes.
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property Remark() As String
            Get
                Return Byte2String(_Remark)
            End Get
            Set(ByVal value As String)
                _Remark = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property FamilyCode() As String
            Get
                Return Byte2String(_FamilyCode)
            End Get
            Set(ByVal value As String)
                _FamilyCode = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property SubBranchCode() As String
            Get
                Return Byte2String(_SubBranchCode)
            End Get
            Set(ByVal value As String)
                _SubBranchCode = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Combined cash and F&amp;O client row with ledger balances, option liquidation value, cheques
    ''' received, holding, cash buy and sell, net figures, cover percentages and a covered/uncovered
    ''' column. The client code is the only text column: it fills offsets 0–9, and the 17 Int64
    ''' fields run from offset 10 to 146.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)> Public Structure stCombReportData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        Public LedgerBal As Int64
        Public CashLedgerBal As Int64
        Public FNOLedgerBal As Int64
        Public OptionLiqValue As Int64
        Public ChequeRecd As Int64
        Public Holding As Int64
        Public CashBuy As Int64
        Public CashSell As Int64
        Public NetCash As Int64
        Public NetFNO As Int64
        Public NakedSell As Int64
        Public NetHolding As Int64
        Public NetBalance As Int64
        Public BkdM2M As Int64
        Public CashCoverPerC As Int64
        Public FNOCoverPerC As Int64
        Public CoveredUncovered As Int64
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' Holds a client code and two large text blocks of 100 and 2000 bytes, with no numeric fields,
    ''' so the marshalled image is 2110 bytes. Each setter always produces a full-width array, so
    ''' even a short message takes up the whole 2000-byte slot.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)> Public Structure stSMSSummaryData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=100)> Private _ClientData() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2000)> Private _MsgData() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property ClientData() As String
            Get
                Return Byte2String(_ClientData)
            End Get
            Set(ByVal value As String)
                ' ClientData is cut to 100 characters, and any text past that is dropped without
                ' an error.
                _ClientData = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Public Property MsgData() As String
            Get
                Return Byte2String(_MsgData)
            End Get
            Set(ByVal value As String)
                ' Each assignment builds a 2001-character string so that exactly 2000 bytes
                ' remain. A 160-character message is followed by 1840 spaces, and a 2500-character
                ' message loses its last 500 characters. Characters outside ASCII, such as
                ' accented letters, become '?'.
                _MsgData = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(2001).Remove(2000))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Real-time risk row with BOD ledger and holding, demat holding, F&amp;O margin, fund shortage
    ''' and risk-coverage values. Here the eleven Int64 fields come first and fill offsets 0–87. The
    ''' text slots of 10, 50 and 10 bytes follow at offsets 88, 98 and 148. Unlike the other
    ''' records, the client code does not start at offset 0.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)> Public Structure stRealTimeRiskData
        Public BODLedger As Int64
        Public BODHolding As Int64
        Public NetLedgerBal As Int64
        Public NetHoldingValExDemat As Int64
        Public DematHolding As Int64
        Public FNOMargin As Int64
        Public NetFundShortage As Int64
        Public RiskCoverageValue As Int64
        Public RiskCoverPer As Int64
        Public AprvdNetholdingVal As Int64
        Public RiskCoverPerOnAprvdStk As Int64
        ''' <summary>
        ''' These text fields come after the numeric block. Moving them above it would shift all
        ''' eleven Int64 fields by 70 bytes.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchName() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName)
            End Get
            Set(ByVal value As String)
                ' BranchName here is only 10 bytes, not the 30 used in stVenSummData and the
                ' consolidated records, so longer branch names are cut after the tenth character.
                _BranchName = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Widest combined client row. It holds seven leading text slots; ledger, margin, obligation
    ''' and holding figures for cash, F&amp;O, currency and commodity; a date; a one-byte flag; and
    ''' a 200-byte remarks slot at the end. Mixed field sizes put padding bytes in the middle of
    ''' this record. Any inserted, removed or resized field must therefore be checked against the
    ''' packing, not only appended.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)> Public Structure stCombReportIIData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _GroupId() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _AllowMarginTrading() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _AllowIntraDelOrder() As Byte
        ''' <summary>
        ''' The three 5-byte slots (SMS, Email and Status) make the leading text block 55 bytes. Its
        ''' end is odd, so one padding byte comes before LedgerBal, which starts at offset 56.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Private _SMS() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Private _Email() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Private _Status() As Byte
        Public LedgerBal As Int64
        Public CashLedgerBal As Int64
        Public FNOLedgerBal As Int64
        Public InitTotalMgn As Int64
        Public IncDecTotalMgn As Int64
        Public OptionLiqValue As Int64
        Public ChequeRecd As Int64
        Public Holding As Int64
        Public CashBuy As Int64
        Public CashSell As Int64
        Public NetCash As Int64
        Public DayObligation As Int64
        Public NakedSell As Int64
        Public NetHolding As Int64
        Public NetAvalBalance As Int64
        Public CovDebtAmt As Int64
        Public CovDebtPerc As Int64
        Public CurrTotalMgn As Int64
        Public EODCum As Int64
        Public EODFNO As Int64
        ''' <summary>
        ''' This public Int32 holds the encoded form of VDate, and writing it directly skips the
        ''' conversion that VDate performs. The twenty Int64 fields before it place it at offset
        ''' 216. A four-byte field between Int64 fields needs no padding under Pack:=2.
        ''' </summary>
        Public _VDate As Int32
        Public ExcessBalance As Int64
        ''' <summary>
        ''' This single byte sits at offset 228. The following Int64 must start on an even offset,
        ''' so one padding byte is inserted and DPHolding begins at offset 230.
        ''' </summary>
        Public _Flag As Byte
        Public DPHolding As Int64
        Public NetDayOSObligation As Int64
        Public ShortageAmount As Int64
        Public InitTotalMgncds As Int64
        Public ExcessBalanceCDS As Int64
        Public CDSLedBal As Int64
        Public DayObligationcds As Int64
        Public OptLiqValueCDS As Int64
        Public CDSTotalCurrMgn As Int64
        Public FundedStock As Int64
        Public CollStock As Int64
        Public CommLedbal As Int64
        Public Commdayobl As Int64
        Public Comminitialmrg As Int64
        Public CommtotalCurrmrg As Int64
        Public Commoptionliqvalue As Int64
        ''' <summary>
        ''' This last slot starts at offset 358, after the sixteen Int64 fields from DPHolding
        ''' onward, so the whole record is 558 bytes. Any change above it moves this slot.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=200)> Private _Remarks() As Byte

        Public Property SMS() As String
            Get
                Return Byte2String(_SMS)
            End Get
            Set(ByVal value As String)
                ' SMS, Email and Status keep only their first five characters. For example,
                ' "Active" is stored as "Activ", and "Inactive" as "Inact".
                _SMS = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(6).Remove(5))
            End Set
        End Property
        Public Property Email() As String
            Get
                Return Byte2String(_Email)
            End Get
            Set(ByVal value As String)
                _Email = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(6).Remove(5))
            End Set
        End Property
        Public Property Status() As String
            Get
                Return Byte2String(_Status)
            End Get
            Set(ByVal value As String)
                _Status = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(6).Remove(5))
            End Set
        End Property
        Public Property AllowMarginTrading() As String
            Get
                Return Byte2String(_AllowMarginTrading)
            End Get
            Set(ByVal value As String)
                ' The value is stored as text of up to 10 characters, not as a Boolean. "Y", "Yes"
                ' and "True" are each kept exactly as given, so code that reads the value back
                ' must compare strings, not truth values.
                _AllowMarginTrading = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property AllowIntraDelOrder() As String
            Get
                Return Byte2String(_AllowIntraDelOrder)
            End Get
            Set(ByVal value As String)
                _AllowIntraDelOrder = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks)
            End Get
            Set(ByVal value As String)
                ' At most 200 characters are kept, and shorter remarks are space-filled to the
                ' full slot.
                _Remarks = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(201).Remove(200))
            End Set
        End Property
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' This is the only getter in the module that trims the decoded text. Leading and trailing
        ''' whitespace, including the spaces the setter pads with, never reaches callers of GroupID,
        ''' whatever Byte2String itself returns.
        ''' </summary>
        Public Property GroupID() As String
            Get
                Return Byte2String(_GroupId).Trim()
            End Get
            Set(ByVal value As String)
                _GroupId = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' VDate exposes _VDate as a Date by converting on every read and write through
        ''' SecondsFrom1980ToDt and SecondsFrom1980. The record itself carries only the Int32 that
        ''' these helpers produce.
        ''' </summary>
        Public Property VDate() As Date
            Get
                Return SecondsFrom1980ToDt(_VDate)
            End Get
            Set(ByVal value As Date)
                _VDate = SecondsFrom1980(value)
            End Set
        End Property

        ''' <summary>
        ''' Only a stored byte of exactly 1 reads as True; 0 and any other value, such as 2 or 255,
        ''' read as False. The setter writes only 0 or 1, so any other byte can appear only when
        ''' _Flag is set directly or comes from marshalled data.
        ''' </summary>
        Public Property Flag() As Boolean
            Get
                If _Flag = 1 Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                If (value = True) Then
                    _Flag = 1
                Else
                    _Flag = 0
                End If
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Consolidated F&amp;O client row. It holds ledger, collateral, DP holding and M2M across
    ''' segments; option premiums and brokerage; previous, today's and total margins by segment; and
    ''' shortage figures. The five text slots total 90 bytes. ID and POA are Int16 values at offsets
    ''' 90 and 92, and UpdatedLedBal starts at offset 94. Two-byte packing lets the Int64 start
    ''' there without padding to a multiple of 8.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)> Public Structure stConFNOData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Private _ClientName() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Private _BranchName() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _Remarks() As Byte
        ''' <summary>
        ''' These two Int16 fields take four bytes between the text and the Int64 block. Widening
        ''' either field would shift every amount after it.
        ''' </summary>
        Public ID As Int16
        Public POA As Int16
        Public UpdatedLedBal As Int64
        Public FNOLedBal As Int64
        Public Collateral As Int64
        Public DPHolding As Int64
        Public FNOM2M As Int64
        Public CashM2M As Int64
        Public OptBuyPrem As Int64
        Public OptSellPrem As Int64
        Public OptBrok As Int64
        Public TotalOptBSPrem As Int64
        Public PrevSPANMgn As Int64
        Public PrevExpMgn As Int64
        Public CurrSPANMgn As Int64
        Public CurrEXPMgn As Int64
        Public OptionValue As Int64
        Public M2MPercent As Int64
        Public FNOShortage As Int64
        Public FNOShortagePerc As Int64
        Public fnobuy As Int64
        Public fnosell As Int64
        Public CurrencyM2M As Int64
        Public MCXM2M As Int64
        Public PrevFNOMgn As Int64
        Public PrevMCXMgn As Int64
        Public PrevCurrencyMgn As Int64
        Public TodaysFNOMgn As Int64
        Public TodaysMCXMgn As Int64
        Public TodaysCurrencyMgn As Int64
        Public TotalFNOMgn As Int64
        Public TotalMCXMgn As Int64
        Public TotalCurrencyMgn As Int64
        Public TotalSPANMgn As Int64
        Public TotalExpMgn As Int64
        Public TotalMargin As Int64
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                ' Client and branch names in this record are 30 bytes each, and the codes are 10
                ' bytes each.
                _ClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName)
            End Get
            Set(ByVal value As String)
                _BranchName = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks)
            End Get
            Set(ByVal value As String)
                ' Remarks here is only 10 characters wide, unlike the 200-byte remarks slot in
                ' stCombReportIIData. Longer text is cut to its first 10 characters.
                _Remarks = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Consolidated client row covering ledger balances, collateral, short sell, margin, cover and
    ''' shortfall, DP holding, per-segment margins, option premiums and values, per-segment M2M, and
    ''' profit or loss. Text slots of 10, 30, 10, 10, 30 and 10 bytes fill offsets 0–99. POA is an
    ''' Int16 at offset 100, and BODLedBal starts at offset 102.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)> Public Structure stCONConsolidateData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Private _ClientName() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientType() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Private _BranchName() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _Remarks() As Byte
        Public POA As Int16
        Public BODLedBal As Int64
        Public UpdatedLedBal As Int64
        Public Collateral As Int64
        Public CollateralAHC As Int64
        Public ShortSell As Int64
        Public TotalMgn As Int64
        Public CoverPerC As Int64
        Public MgnShortFall As Int64
        Public MarginUtilPerc As Int64
        Public DPHoldingAHC As Int64
        Public ZCat As Int64
        Public PrevDayMargin As Int64
        Public ChequesRecd As Int64
        Public FNOMargin As Int64
        Public MCXMargin As Int64
        Public CurrencyMargin As Int64
        Public OptBuyPrem As Int64
        Public OptSellPrem As Int64
        Public OptionValue As Int64
        Public CashM2M As Int64
        Public FNOM2M As Int64
        Public MCXM2M As Int64
        Public CurrencyM2M As Int64
        Public OptionDrCr As Int64
        Public ProfitLoss As Int64

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        Public Property ClientType() As String
            Get
                Return Byte2String(_ClientType)
            End Get
            Set(ByVal value As String)
                ' The client type is free text of up to 10 characters. The setter does not check
                ' it against any set of allowed values.
                _ClientType = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName)
            End Get
            Set(ByVal value As String)
                _BranchName = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks)
            End Get
            Set(ByVal value As String)
                _Remarks = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Client M2M and exposure row with ledger balance, cheques, cash buy and sell values and
    ''' quantities, margins, collateral, DP values and cover percentages. The text slots total 84
    ''' bytes (10+10+50+4+10), POA fills offsets 84–85, and LedBal starts at offset 86.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)> Public Structure stCONM2MData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Private _Category() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _Remarks() As Byte
        ''' <summary>
        ''' This is the only non-Int64 numeric field in this record. Removing it would move every
        ''' later field back by two bytes.
        ''' </summary>
        Public POA As Int16
        Public LedBal As Int64
        Public ChequeRecd As Int64
        Public CashBuyValue As Int64
        Public CashSellValue As Int64
        Public FNOMargin As Int64
        Public TotalM2M As Int64
        Public ShortSell As Int64
        Public OptBSPrem As Int64
        Public RealTimeLedBal As Int64
        Public Collateral As Int64
        Public LiquidateValue As Int64
        Public CoverPerc As Int64
        Public TotalExposure As Int64
        Public CashBuyQty As Int64
        Public CashSellQty As Int64
        Public CollateralAHC As Int64
        Public DPValue As Int64
        Public DPValueAHC As Int64
        Public CoverPercAHC As Int64
        Public OptionValue As Int64
        Public MCXMargin As Int64
        Public CurrencyMargin As Int64

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property Category() As String
            Get
                Return Byte2String(_Category)
            End Get
            Set(ByVal value As String)
                ' The category slot is four bytes, and the setter keeps the first four characters.
                ' For example, "EQUITY" is stored as "EQUI", and "FO" becomes "FO" followed by two
                ' spaces.
                _Category = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks)
            End Get
            Set(ByVal value As String)
                _Remarks = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
    End Structure

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)> Partial Public Structure stCONCashSummaryData
        ''' <summary>
        ''' The text slots here total 80 bytes (10+10+50+10), so LedgerBal starts at offset 80. The
        ''' nine Int64 fields then run to offset 152.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _Remarks() As Byte
        Public LedgerBal As Int64
        Public Collateral As Int64
        Public BODValue As Int64
        Public BuyValue As Int64
        Public SellValue As Int64
        Public NetValue As Int64
        Public TurnOver As Int64
        Public BkdM2M As Int64
        Public NetLedBal As Int64
        ''' <summary>
        ''' POA is declared after the Int64 block here, while the other records that carry POA place
        ''' it before their amounts. Copying fields between these records by position does not line
        ''' POA up.
        ''' </summary>
        Public POA As Int16

        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                ' The client code is cut to 10 characters, like the codes in the other records, so
                ' a code set here matches one set in any other record in this module.
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                ' The client name in this record is 50 bytes, so a name longer than 50 characters
                ' keeps only its first 50.
                _ClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

    End Structure

End Module
