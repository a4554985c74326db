Imports System.Runtime.InteropServices
Imports ClassLibrary.mdlCommon

''' <summary>
''' Wire structures of the limit, withdrawal and payout requests (the data layer's clsLimit inherits them).
''' </summary>
Public Class clsLimit
    ''' <summary>
    ''' Search of limit requests; "@" in a text field means no filter.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure SearchLimitRequest
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _LoginID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _CustId() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Segment() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ProdType() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _PayMode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _BankName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ChqRefNo() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _Status() As Byte
        Public AmtGreaterThan As Double
        Public AmtLessThan As Double
        Public bAll As Boolean
        Public bDate As Boolean
        Public bPro As Boolean
        Public bReq As Boolean
        Public iVerified As Integer
        Private _FromDate As Integer
        Private _ToDate As Integer
        Public _FrmProDt As Integer
        Public _ToProDt As Integer
        Public Property LoginID() As String
            Get
                Return Byte2String(_LoginID)
            End Get
            Set(ByVal value As String)
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property CustId() As String
            Get
                Return Byte2String(_CustId)
            End Get
            Set(ByVal value As String)
                _CustId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Segment() As String
            Get
                Return Byte2String(_Segment)
            End Get
            Set(ByVal value As String)
                _Segment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property ProdType() As String
            Get
                Return Byte2String(_ProdType)
            End Get
            Set(ByVal value As String)
                _ProdType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property PayMode() As String
            Get
                Return Byte2String(_PayMode)
            End Get
            Set(ByVal value As String)
                _PayMode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property BankName() As String
            Get
                Return Byte2String(_BankName)
            End Get
            Set(ByVal value As String)
                _BankName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property ChqRefNo() As String
            Get
                Return Byte2String(_ChqRefNo)
            End Get
            Set(ByVal value As String)
                _ChqRefNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Status() As String
            Get
                Return Byte2String(_Status)
            End Get
            Set(ByVal value As String)
                _Status = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property FromDate() As Date
            Get
                Return SecondsFrom1980ToDt(_FromDate)
            End Get
            Set(ByVal value As Date)
                _FromDate = CInt(SecondsFrom1980(value))
            End Set
        End Property
        Public Property ToDate() As Date
            Get
                Return SecondsFrom1980ToDt(_ToDate)
            End Get
            Set(ByVal value As Date)
                _ToDate = CInt(SecondsFrom1980(value))
            End Set
        End Property
        Public Property FromProDate() As Date
            Get
                Return SecondsFrom1980ToDt(_FrmProDt)
            End Get
            Set(ByVal value As Date)
                _FrmProDt = CInt(SecondsFrom1980(value))
            End Set
        End Property
        Public Property ToProDate() As Date
            Get
                Return SecondsFrom1980ToDt(_ToProDt)
            End Get
            Set(ByVal value As Date)
                _ToProDt = CInt(SecondsFrom1980(value))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' One request in a LimitApproval; ReqID 0 marks an unused slot.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure LimitApprovalData
        Public ReqID As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _StatusID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _Reason() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _HORemark() As Byte
        Public AmtMod As Double
        Public AppAmt As Double
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Private _Checked() As Byte
        Public iReRequested As Integer
        Public Property StatusID() As String
            Get
                Return Byte2String(_StatusID)
            End Get
            Set(ByVal value As String)
                _StatusID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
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
        Public Property HORemark() As String
            Get
                Return Byte2String(_HORemark)
            End Get
            Set(ByVal value As String)
                _HORemark = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Public Property Checked() As String
            Get
                Return Byte2String(_Checked)
            End Get
            Set(ByVal value As String)
                _Checked = System.Text.Encoding.ASCII.GetBytes(value.PadRight(6).Remove(5))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure LimitApproval
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ApprovedBy() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Public LimitApprovalArray() As LimitApprovalData
        Public Property ApprovedBy() As String
            Get
                Return Byte2String(_ApprovedBy)
            End Get
            Set(ByVal value As String)
                _ApprovedBy = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure SaveWithDrawal
        Public ReqID As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _CustId() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Segment() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _PaymentOption() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _BankName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _BankAccNo() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _Remark() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _RequestedBy() As Byte
        Public LedBal As Double
        Public NetMgn As Double
        Public WithDrawalAmount As Double
        Private _ReqDate As Integer
        Private _LasReqTime As Integer
        Public Property CustId() As String
            Get
                Return Byte2String(_CustId)
            End Get
            Set(ByVal value As String)
                _CustId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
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
        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property Segment() As String
            Get
                Return Byte2String(_Segment)
            End Get
            Set(ByVal value As String)
                _Segment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property PaymentOption() As String
            Get
                Return Byte2String(_PaymentOption)
            End Get
            Set(ByVal value As String)
                _PaymentOption = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property BankName() As String
            Get
                Return Byte2String(_BankName)
            End Get
            Set(ByVal value As String)
                _BankName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property BankAccNo() As String
            Get
                Return Byte2String(_BankAccNo)
            End Get
            Set(ByVal value As String)
                _BankAccNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public Property Remark() As String
            Get
                Return Byte2String(_Remark)
            End Get
            Set(ByVal value As String)
                _Remark = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Public Property RequestedBy() As String
            Get
                Return Byte2String(_RequestedBy)
            End Get
            Set(ByVal value As String)
                _RequestedBy = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property ReqDate() As Date
            Get
                Return SecondsFrom1980ToDt(_ReqDate)
            End Get
            Set(ByVal value As Date)
                _ReqDate = CInt(SecondsFrom1980(value))
            End Set
        End Property
        Public Property LasReqTime() As Date
            Get
                Return SecondsFrom1980ToDt(_LasReqTime)
            End Get
            Set(ByVal value As Date)
                _LasReqTime = CInt(SecondsFrom1980(value))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure ReqforClientBankDetails
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BSType() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property BSType() As String
            Get
                Return Byte2String(_BSType)
            End Get
            Set(ByVal value As String)
                _BSType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure BranchIDRequest
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _LoginID() As Byte
        Public Property LoginID() As String
            Get
                Return Byte2String(_LoginID)
            End Get
            Set(ByVal value As String)
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure Req_LimitReqPreFillData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _LoginID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        Public Property LoginID() As String
            Get
                Return Byte2String(_LoginID)
            End Get
            Set(ByVal value As String)
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure RemarksDetail
        Public ReqID As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _Remarks() As Byte
        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks)
            End Get
            Set(ByVal value As String)
                _Remarks = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure LDDate
        Public LdFrom As Long
        Public LdTo As Long
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _SEGMENT() As Byte
        Public bIsHO As Boolean
        Public Property SEGMENT() As String
            Get
                Return Byte2String(_SEGMENT)
            End Get
            Set(ByVal value As String)
                _SEGMENT = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure LimitRequest
        Public ReqID As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _Status() As Byte
        Public bVerified As Boolean
        Public APPAMT As Double
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _CustId() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Segment() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ProdType() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _PaymentOption() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _Mode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _CompanyBankName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _CompanyBankAccNo() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _BankName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _BankAccNo() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _MicrNo() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ChqRefNo() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _Remark() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _RequestedBy() As Byte
        Public ReqAmt As Double
        Public bIsNew As Boolean
        Private _ReqDate As Integer
        Private _ChqDate As Integer
        Public Property Status() As String
            Get
                Return Byte2String(_Status)
            End Get
            Set(ByVal value As String)
                _Status = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property CustId() As String
            Get
                Return Byte2String(_CustId)
            End Get
            Set(ByVal value As String)
                _CustId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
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
        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property Segment() As String
            Get
                Return Byte2String(_Segment)
            End Get
            Set(ByVal value As String)
                _Segment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property ProdType() As String
            Get
                Return Byte2String(_ProdType)
            End Get
            Set(ByVal value As String)
                _ProdType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property PaymentOption() As String
            Get
                Return Byte2String(_PaymentOption)
            End Get
            Set(ByVal value As String)
                _PaymentOption = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Mode() As String
            Get
                Return Byte2String(_Mode)
            End Get
            Set(ByVal value As String)
                _Mode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property CompanyBankName() As String
            Get
                Return Byte2String(_CompanyBankName)
            End Get
            Set(ByVal value As String)
                _CompanyBankName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property CompanyBankAccNo() As String
            Get
                Return Byte2String(_CompanyBankAccNo)
            End Get
            Set(ByVal value As String)
                _CompanyBankAccNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public Property BankName() As String
            Get
                Return Byte2String(_BankName)
            End Get
            Set(ByVal value As String)
                _BankName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property BankAccNo() As String
            Get
                Return Byte2String(_BankAccNo)
            End Get
            Set(ByVal value As String)
                _BankAccNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public Property MicrNo() As String
            Get
                Return Byte2String(_MicrNo)
            End Get
            Set(ByVal value As String)
                _MicrNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property
        Public Property ChqRefNo() As String
            Get
                Return Byte2String(_ChqRefNo)
            End Get
            Set(ByVal value As String)
                _ChqRefNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Remark() As String
            Get
                Return Byte2String(_Remark)
            End Get
            Set(ByVal value As String)
                _Remark = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Public Property RequestedBy() As String
            Get
                Return Byte2String(_RequestedBy)
            End Get
            Set(ByVal value As String)
                _RequestedBy = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property ReqDate() As Date
            Get
                Return SecondsFrom1980ToDt(_ReqDate)
            End Get
            Set(ByVal value As Date)
                _ReqDate = CInt(SecondsFrom1980(value))
            End Set
        End Property
        Public Property ChqDate() As Date
            Get
                Return SecondsFrom1980ToDt(_ChqDate)
            End Get
            Set(ByVal value As Date)
                _ChqDate = CInt(SecondsFrom1980(value))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Limit requests sent back with their new status; ReqID 0 marks an unused slot.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure RefreshDataResponse
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _APPCODE() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Public LmRequest() As LimitRequest
        Public Property APPCODE() As String
            Get
                Return Byte2String(_APPCODE)
            End Get
            Set(ByVal value As String)
                _APPCODE = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Status of one limit request read from an uploaded file; an empty UpdatedBy marks an unused slot.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure BUploadData
        Public LimitId As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _StatusFile() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _UpdatedBy() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _Remark() As Byte
        Public Property StatusFile() As String
            Get
                Return Byte2String(_StatusFile)
            End Get
            Set(ByVal value As String)
                _StatusFile = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property UpdatedBy() As String
            Get
                Return Byte2String(_UpdatedBy)
            End Get
            Set(ByVal value As String)
                _UpdatedBy = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Remark() As String
            Get
                Return Byte2String(_Remark)
            End Get
            Set(ByVal value As String)
                _Remark = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure BUBranchRequest
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Public BUploadDet() As BUploadData
    End Structure

    ''' <summary>
    ''' Limit of one entity; an empty EntityId marks an unused slot.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure LimitData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _EntityId() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _EntityName() As Byte
        Public Amount As Double
        Public Property EntityId() As String
            Get
                Return Byte2String(_EntityId)
            End Get
            Set(ByVal value As String)
                _EntityId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property EntityName() As String
            Get
                Return Byte2String(_EntityName)
            End Get
            Set(ByVal value As String)
                _EntityName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure Limits
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Public LimitData() As LimitData
    End Structure

    ''' <summary>
    ''' One payout; an empty ClientCode marks an unused slot.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure POUTDetail
        Public ReqID As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Segment() As Byte
        Public Amount As Double
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _PayMod() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _Status() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _PODNO() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _VENDOR() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Segment() As String
            Get
                Return Byte2String(_Segment)
            End Get
            Set(ByVal value As String)
                _Segment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property PayMod() As String
            Get
                Return Byte2String(_PayMod)
            End Get
            Set(ByVal value As String)
                _PayMod = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Status() As String
            Get
                Return Byte2String(_Status)
            End Get
            Set(ByVal value As String)
                _Status = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property PODNO() As String
            Get
                Return Byte2String(_PODNO)
            End Get
            Set(ByVal value As String)
                _PODNO = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property VENDOR() As String
            Get
                Return Byte2String(_VENDOR)
            End Get
            Set(ByVal value As String)
                _VENDOR = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure POUT
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Public POUTData() As POUTDetail
    End Structure

    ''' <summary>
    ''' One withdrawal request; an empty ClientCode marks an unused slot.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure WithdrawalRecord
        Public ReqId As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure ViewWithdrawalRecords
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Public Records() As WithdrawalRecord
    End Structure

    ''' <summary>
    ''' One entity in a LimitRelease; an empty EntityId marks an unused slot.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure LimitReleaseArray
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _EntityId() As Byte
        Public iReqId As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchCode() As Byte
        Public LimitAmount As Double
        Public BlockedAmount As Double
        Public Property EntityId() As String
            Get
                Return Byte2String(_EntityId)
            End Get
            Set(ByVal value As String)
                _EntityId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure LimitRelease
        Public iAction As Short
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Public LimitReleaseData() As LimitReleaseArray
    End Structure

    ''' <summary>
    ''' One piece of an image or file sent in 15000-byte parts: DataRange bytes of ImageData are data;
    ''' SendComplete 1 marks the last part.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure ChequeImage
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15000)> Public ImageData() As Byte
        Public DataRange As Integer
        Public SendComplete As Byte
        Public Formtype As Integer
        Public ReportType As Integer
    End Structure

    ''' <summary>
    ''' Clients of a branch, filtered by client code and buy/sell type.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure ReqClients4Branch
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Private _BSType() As Byte
        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property BSType() As String
            Get
                Return Byte2String(_BSType)
            End Get
            Set(ByVal value As String)
                _BSType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(6).Remove(5))
            End Set
        End Property
    End Structure
End Class
