Imports System.Runtime.InteropServices
Imports ClassLibrary.mdlCommon

''' <summary>
''' Wire structures of the utilities: payments, circulars, JVs, journals, assets and vouchers.
''' </summary>
Public Class clsUtilityStructures
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure PaymentUtility
        Public iPUId As Long
        Public iPUSrNo As Long
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _PUType() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _PartyName() As Byte
        Public DtOfPayment As Long
        Public PUAmount As Double
        Public CMSAmount As Double
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ReqBy() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchId() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ClearedBy() As Byte
        Public Status As Integer
        Public IsImageAdded As Byte
        Public Property PUType() As String
            Get
                Return Byte2String(_PUType)
            End Get
            Set(ByVal value As String)
                _PUType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public Property PartyName() As String
            Get
                Return Byte2String(_PartyName)
            End Get
            Set(ByVal value As String)
                _PartyName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property ReqBy() As String
            Get
                Return Byte2String(_ReqBy)
            End Get
            Set(ByVal value As String)
                _ReqBy = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property BranchId() As String
            Get
                Return Byte2String(_BranchId)
            End Get
            Set(ByVal value As String)
                _BranchId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property ClearedBy() As String
            Get
                Return Byte2String(_ClearedBy)
            End Get
            Set(ByVal value As String)
                _ClearedBy = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure PaymentUtilities
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Public PaymentUtilityDet() As PaymentUtility
        Public isLastPacket As Byte
        Public isHO As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure PaymentUtilReqStruct
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _LoginId() As Byte
        Public IsHo As Byte
        Public Property LoginId() As String
            Get
                Return Byte2String(_LoginId)
            End Get
            Set(ByVal value As String)
                _LoginId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure CircularUtility
        Public iCUId As Integer
        Public iCUSrNo As Long
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _CUType() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _CUTitle() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=500)> Private _CUDetails() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _FileName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ClearedBy() As Byte
        Public IsFileAdded As Byte
        Public Property CUType() As String
            Get
                Return Byte2String(_CUType)
            End Get
            Set(ByVal value As String)
                _CUType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public Property CUTitle() As String
            Get
                Return Byte2String(_CUTitle)
            End Get
            Set(ByVal value As String)
                _CUTitle = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Public Property CUDetails() As String
            Get
                Return Byte2String(_CUDetails)
            End Get
            Set(ByVal value As String)
                _CUDetails = System.Text.Encoding.ASCII.GetBytes(value.PadRight(501).Remove(500))
            End Set
        End Property
        Public Property FileName() As String
            Get
                Return Byte2String(_FileName)
            End Get
            Set(ByVal value As String)
                _FileName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Public Property ClearedBy() As String
            Get
                Return Byte2String(_ClearedBy)
            End Get
            Set(ByVal value As String)
                _ClearedBy = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure CircularUtilities
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Public CircularUtilityDet() As CircularUtility
        Public isLastPacket As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure JVUtility
        Public iJVSrNo As Long
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _clientCode() As Byte
        Public DtOfPayment As Long
        Public JVAmount As Double
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _Remarks() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _Reason() As Byte
        Public iReasonId As Short
        Public DtCreditFrom As Long
        Public DtCreditTo As Long
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ReqBy() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ClearedBy() As Byte
        Public iStatusID As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchId() As Byte
        Public Property clientCode() As String
            Get
                Return Byte2String(_clientCode)
            End Get
            Set(ByVal value As String)
                _clientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks)
            End Get
            Set(ByVal value As String)
                _Remarks = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Public Property Reason() As String
            Get
                Return Byte2String(_Reason)
            End Get
            Set(ByVal value As String)
                _Reason = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Public Property ReqBy() As String
            Get
                Return Byte2String(_ReqBy)
            End Get
            Set(ByVal value As String)
                _ReqBy = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property ClearedBy() As String
            Get
                Return Byte2String(_ClearedBy)
            End Get
            Set(ByVal value As String)
                _ClearedBy = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property BranchId() As String
            Get
                Return Byte2String(_BranchId)
            End Get
            Set(ByVal value As String)
                _BranchId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure JVUtilities
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Public JVUtilityDet() As JVUtility
        Public isLastPacket As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure JournalUtility
        Public iJSrNo As Long
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _CrClient() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _DbClient() As Byte
        Public DtJournal As Long
        Public JAmount As Double
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _Remarks() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ReqBy() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ClearedBy() As Byte
        Public iStatusID As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchId() As Byte
        Public Property CrClient() As String
            Get
                Return Byte2String(_CrClient)
            End Get
            Set(ByVal value As String)
                _CrClient = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property DbClient() As String
            Get
                Return Byte2String(_DbClient)
            End Get
            Set(ByVal value As String)
                _DbClient = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks)
            End Get
            Set(ByVal value As String)
                _Remarks = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Public Property ReqBy() As String
            Get
                Return Byte2String(_ReqBy)
            End Get
            Set(ByVal value As String)
                _ReqBy = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property ClearedBy() As String
            Get
                Return Byte2String(_ClearedBy)
            End Get
            Set(ByVal value As String)
                _ClearedBy = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property BranchId() As String
            Get
                Return Byte2String(_BranchId)
            End Get
            Set(ByVal value As String)
                _BranchId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure JournalUtilities
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Public JournalUtilityDet() As JournalUtility
        Public isLastPacket As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure AssetUtility
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _AssetId() As Byte
        Public GrpId As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _Group() As Byte
        Public SubGrpId As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SubGroup() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _Descriptn() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _Supplier() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _Make() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _Model() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _MfrSerialNo() As Byte
        Public Qty As Integer
        Public CondId As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _condtn() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _Location() As Byte
        Public PurchasedOn As Long
        Public BillNo As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _Notes() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _WarrDesc() As Byte
        Public WarrExp As Long
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Branch() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _Enteredby() As Byte
        Public iStatusID As Integer
        Public IsHO As Byte
        Public Property AssetId() As String
            Get
                Return Byte2String(_AssetId)
            End Get
            Set(ByVal value As String)
                _AssetId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Group() As String
            Get
                Return Byte2String(_Group)
            End Get
            Set(ByVal value As String)
                _Group = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property SubGroup() As String
            Get
                Return Byte2String(_SubGroup)
            End Get
            Set(ByVal value As String)
                _SubGroup = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property Descriptn() As String
            Get
                Return Byte2String(_Descriptn)
            End Get
            Set(ByVal value As String)
                _Descriptn = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Public Property Supplier() As String
            Get
                Return Byte2String(_Supplier)
            End Get
            Set(ByVal value As String)
                _Supplier = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property Make() As String
            Get
                Return Byte2String(_Make)
            End Get
            Set(ByVal value As String)
                _Make = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property Model() As String
            Get
                Return Byte2String(_Model)
            End Get
            Set(ByVal value As String)
                _Model = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property MfrSerialNo() As String
            Get
                Return Byte2String(_MfrSerialNo)
            End Get
            Set(ByVal value As String)
                _MfrSerialNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property condtn() As String
            Get
                Return Byte2String(_condtn)
            End Get
            Set(ByVal value As String)
                _condtn = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public Property Location() As String
            Get
                Return Byte2String(_Location)
            End Get
            Set(ByVal value As String)
                _Location = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property Notes() As String
            Get
                Return Byte2String(_Notes)
            End Get
            Set(ByVal value As String)
                _Notes = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Public Property WarrDesc() As String
            Get
                Return Byte2String(_WarrDesc)
            End Get
            Set(ByVal value As String)
                _WarrDesc = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Public Property Branch() As String
            Get
                Return Byte2String(_Branch)
            End Get
            Set(ByVal value As String)
                _Branch = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property Enteredby() As String
            Get
                Return Byte2String(_Enteredby)
            End Get
            Set(ByVal value As String)
                _Enteredby = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure AssetUtilities
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Public AssetUtilityDet() As AssetUtility
        Public isLastPacket As Byte
        Public IsHO As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure VoucherUtility
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _VoucherNo() As Byte
        Public Amount As Double
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _Expenditure() As Byte
        Public ExpenditureId As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _AccType() As Byte
        Public AccTypeId As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _Remarks() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _EmpCd() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _Enteredby() As Byte
        Public ReqOn As Long
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Branch() As Byte
        Public IsHO As Byte
        Public iStatusID As Short
        Public Property VoucherNo() As String
            Get
                Return Byte2String(_VoucherNo)
            End Get
            Set(ByVal value As String)
                _VoucherNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Expenditure() As String
            Get
                Return Byte2String(_Expenditure)
            End Get
            Set(ByVal value As String)
                _Expenditure = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property AccType() As String
            Get
                Return Byte2String(_AccType)
            End Get
            Set(ByVal value As String)
                _AccType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks)
            End Get
            Set(ByVal value As String)
                _Remarks = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Public Property EmpCd() As String
            Get
                Return Byte2String(_EmpCd)
            End Get
            Set(ByVal value As String)
                _EmpCd = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Enteredby() As String
            Get
                Return Byte2String(_Enteredby)
            End Get
            Set(ByVal value As String)
                _Enteredby = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Branch() As String
            Get
                Return Byte2String(_Branch)
            End Get
            Set(ByVal value As String)
                _Branch = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure VoucherUtilities
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Public VoucherUtilityDet() As VoucherUtility
        Public isLastPacket As Byte
        Public IsHo As Byte
    End Structure

    ''' <summary>
    ''' One field of a utility form and whether it must be filled.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure ReqdFld
        Public iFld As Integer
        <MarshalAs(UnmanagedType.U1)> Public IsActive As Boolean
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure ReqdFlds
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=200)> Public ReqdFldDet() As ReqdFld
        Public isLastPacket As Byte
        Public iFormtype As Integer
    End Structure

    ''' <summary>
    ''' The one report type the client sends: the server names its values rptX (mdlReq_Utilities), the data
    ''' layer the short names (GetSearchData), in the same order, so each pair carries one value.
    ''' </summary>
    Public Enum eUtilReportType As Integer
        P = 1
        C = 2
        JV = 3
        J = 4
        A = 5
        CMS = 6
        Voucher = 7
        rptPayment = P
        rptCir = C
        rptJV = JV
        rptJournal = J
        rptAsset = A
        rptCMS = CMS
        rptVoucher = Voucher
    End Enum

    ''' <summary>
    ''' Search of a utility report: dtFrom/dtTo are the same numeric dates the tables hold (IsSearchByDate = 1
    ''' applies them); dtFrom also carries the serial number of a cheque image.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure ReportReq
        Public iReportType As eUtilReportType
        Public iFormtype As Integer
        Public iStatus As Integer
        Public IsSearchByDate As Byte
        Public dtFrom As Long
        Public dtTo As Long
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _LoginId() As Byte
        Public Property LoginId() As String
            Get
                Return Byte2String(_LoginId)
            End Get
            Set(ByVal value As String)
                _LoginId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
    End Structure
End Class
