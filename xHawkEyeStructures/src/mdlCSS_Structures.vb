' Declares the 2-byte-packed binary layouts exchanged for client reports, trading limits, ledger
' balances and client details, plus the enum that picks a report. Each text field is a
' fixed-length byte array. Its string property pads or truncates on write and strips padding on
' read, so a marshaled record always has the same size. The response wrappers put a MSG_HEADER
' before a fixed number of records and end with a SendComplete byte. Field declaration order, not
' property order, fixes the byte layout, so moving or resizing a field changes the binary format
' on both sides.
Option Explicit On
Option Strict On
Imports System.Runtime.InteropServices
Imports ClientServer, ClassLibrary

Public Module mdlCSS_Structures
    ''' <summary>
    ''' Members take the default values 0 to 15 in declaration order, with All as 0. Inserting a
    ''' member therefore renumbers every member after it.
    ''' </summary>
    Public Enum CSS_Report
        All
        Trades
        HoldingPosn
        Collateral
        Ben
        Pool
        RTCash
        RTFNO
        Mgn
        ClientDetail
        MornMgn
        MCX
        NCDEX
        NakedSell
        NSESX
        MCXSX
    End Enum

    ''' <summary>
    ''' The layout is a 4-byte Single followed by 30 key bytes, giving 34 bytes per pair with no
    ''' padding.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure KeyValPair
        Public Value As Single
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _Key() As Byte
        Public Property Key() As String
            Get
                ' Byte2String trims before it removes nulls, so spaces that sat before null
                ' padding are kept in the returned key.
                Return Byte2String(_Key)
            End Get
            Set(ByVal value As String)
                ' PadRight(31).Remove(30) always gives 30 characters, so the array matches
                ' SizeConst. A Nothing value throws, and characters outside ASCII are encoded as
                ' '?'.
                _Key = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' The properties are declared between the fields but take no space. The layout is 15 status
    ''' bytes and 10 code bytes, then one pad byte, because Pack:=2 starts the first Single at
    ''' offset 26. The four Singles follow that.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stLimitDetails
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _LimitStatus() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ManagerCode() As Byte
        Public Property LimitStatus() As String
            Get
                Return Byte2String(_LimitStatus)
            End Get
            Set(ByVal value As String)
                ' Pad to 16 and remove from index 15, so the result is always 15 characters. For
                ' example, "ACTIVE" gains 9 trailing spaces.
                _LimitStatus = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property ManagerCode() As String
            Get
                Return Byte2String(_ManagerCode)
            End Get
            Set(ByVal value As String)
                _ManagerCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public EquityMgn As Single
        Public CommodityMgn As Single
        Public Deposit As Single
        Public DepositComm As Single
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure ClientLedBal
        ''' <summary>
        ''' The length of 500 is even, so the nine Singles that follow start at offset 500 with no
        ''' padding.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=500)> Public _Lineage() As Byte
        Public Property Lineage() As String
            Get
                Return Byte2String(_Lineage)
            End Get
            Set(ByVal value As String)
                ' Same rule as the other setters: exactly 500 characters are stored, and longer
                ' lineage text is truncated.
                _Lineage = System.Text.Encoding.ASCII.GetBytes(value.PadRight(501).Remove(500))
            End Set
        End Property
        Public LedBal As Single
        Public T_4 As Single
        Public T_7 As Single
        Public T_15 As Single
        Public T_30 As Single
        Public Cheques As Single
        Public Unclr_Cheques As Single
        Public Bncd_Chq_30_days As Single
        Public AdjCurrBal As Single
    End Structure


    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure ClientLedBals
        ''' <summary>
        ''' With cNoOfRec at 1, each message carries a single ClientLedBal. Raising this constant
        ''' changes the message size, and both ends must agree on it.
        ''' </summary>
        Const cNoOfRec As Short = 1
        <MarshalAs(UnmanagedType.Struct)> Public MsgHdr As MSG_HEADER
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRec)> Public ClDetails() As ClientLedBal
        Public SendComplete As Byte
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure KeyValues
        ''' <summary>
        ''' 200 pairs of 34 bytes give 6,800 bytes ahead of the SendComplete byte. All 200 slots are
        ''' part of the layout even when fewer pairs hold data.
        ''' </summary>
        Const cNoOfRecs As Short = 200
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public Data() As KeyValPair
        Public SendComplete As Byte
    End Structure

    ''' <summary>
    ''' All nineteen fields are byte arrays, so there is no alignment padding and the record is 444
    ''' bytes. The order of the arrays here, not the order of the properties below, is the byte
    ''' order.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stCSS_ClientDetData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public _BranchId() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Public _BranchName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public _ClientCode() As Byte

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Public _ClientName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Public _Category() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Public _IsDP() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Public _POA() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Public _LAS() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Public _EmailId() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Public _FamilyCd() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public _PanNo() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Public _DPId() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Public _Lineage() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Public _Introducer() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Public _BackOffCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Public _BankAccNumber() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Public _BankAccType() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Public _DPCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Public _MobNo() As Byte

        Public Property IsDP() As String
            Get
                Return Byte2String(_IsDP)
            End Get
            Set(ByVal value As String)
                ' Pad to 4 and remove from index 3, leaving three characters. For example, "Y"
                ' becomes "Y" followed by two spaces.
                _IsDP = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property
        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchId)
            End Get
            Set(ByVal value As String)
                _BranchId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName)
            End Get
            Set(ByVal value As String)
                _BranchName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(41).Remove(40))
            End Set
        End Property
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property Category() As String
            Get
                Return Byte2String(_Category)
            End Get
            Set(ByVal value As String)
                _Category = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

        Public Property POA() As String
            Get
                Return Byte2String(_POA)
            End Get
            Set(ByVal value As String)
                ' Only the first character is kept, so "Yes" is stored as "Y" and an empty string
                ' stores one space.
                _POA = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property
        Public Property LAS() As String
            Get
                Return Byte2String(_LAS)
            End Get
            Set(ByVal value As String)
                _LAS = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property
        Public Property EmailId() As String
            Get
                Return Byte2String(_EmailId)
            End Get
            Set(ByVal value As String)
                _EmailId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Public Property FamilyCode() As String
            Get
                Return Byte2String(_FamilyCd)
            End Get
            Set(ByVal value As String)
                _FamilyCd = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property
        Public Property BackOffCode() As String
            Get
                Return Byte2String(_BackOffCode)
            End Get
            Set(ByVal value As String)
                _BackOffCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property BankAccNumber() As String
            Get
                Return Byte2String(_BankAccNumber)
            End Get
            Set(ByVal value As String)
                _BankAccNumber = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property BankAccType() As String
            Get
                Return Byte2String(_BankAccType)
            End Get
            Set(ByVal value As String)
                _BankAccType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property DPCode() As String
            Get
                Return Byte2String(_DPCode)
            End Get
            Set(ByVal value As String)
                _DPCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property
        Public Property MobNo() As String
            Get
                Return Byte2String(_MobNo)
            End Get
            Set(ByVal value As String)
                _MobNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property PanNo() As String
            Get
                Return Byte2String(_PanNo)
            End Get
            Set(ByVal value As String)
                _PanNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property DPId() As String
            Get
                Return Byte2String(_DPId)
            End Get
            Set(ByVal value As String)
                _DPId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property Lineage() As String
            Get
                Return Byte2String(_Lineage)
            End Get
            Set(ByVal value As String)
                _Lineage = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property Introducer() As String
            Get
                Return Byte2String(_Introducer)
            End Get
            Set(ByVal value As String)
                _Introducer = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stCSS_ClientDetResponse
        ''' <summary>
        ''' Same shape as ClientLedBals: a header, one 444-byte stCSS_ClientDetData, then the
        ''' SendComplete byte.
        ''' </summary>
        Const cNoOfRec As Short = 1
        <MarshalAs(UnmanagedType.Struct)> Public MsgHdr As MSG_HEADER
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRec)> Public ClDetails() As stCSS_ClientDetData
        Public SendComplete As Byte
    End Structure
    ''' <summary>
    ''' Four Singles make 16 bytes with no padding.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure Margin
        Public InitSpan As Single
        Public InitExp As Single
        Public CurrSpan As Single
        Public CurrExp As Single
    End Structure
    ''' <summary>
    ''' Seven Singles make 28 bytes with no padding.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure TrdLimit
        Public LimBal As Single
        Public CashSell As Single
        Public CashM2M As Single
        Public FnoM2M As Single
        Public FnoExp As Single
        Public Mgn As Single
        Public RiskPer As Single
    End Structure

End Module
