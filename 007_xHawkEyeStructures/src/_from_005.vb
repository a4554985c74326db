' Written by the 005 (data layer) helper, because 005 and 004 need these and 007 lacked them:
' the utility report request and its report type (005 clsBusLogic.32.vb GetSearchData/Util_GetStatus/
' Util_GetchqImg, 004 mdlReq_Utilities.vb), and the clients-of-a-branch request (005 ClsLimit.7.vb
' FetchClients4Branch). The 007 owner may move them into clsUtilityStructures.vb / clsLimit.vb.
Imports System.Runtime.InteropServices
Imports ClassLibrary.mdlCommon

Partial Public Class clsUtilityStructures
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

Partial Public Class clsLimit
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
