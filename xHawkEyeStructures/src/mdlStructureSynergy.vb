Imports System.Runtime.InteropServices
Imports ClassLibrary.mdlCommon

''' <summary>
''' Jobber request.
''' </summary>
Public Module mdlStructureSynergy
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure SynDataReqStructNew
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _UserID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Exch() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _StrValue1() As Byte
        Public iFrom As Integer
        Public iTo As Integer
        Public ScripPerc As Integer
        Public Property UserID() As String
            Get
                Return Byte2String(_UserID)
            End Get
            Set(ByVal value As String)
                _UserID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Exch() As String
            Get
                Return Byte2String(_Exch)
            End Get
            Set(ByVal value As String)
                _Exch = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property StrValue1() As String
            Get
                Return Byte2String(_StrValue1)
            End Get
            Set(ByVal value As String)
                _StrValue1 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' One jobber (or, scrip-wise, one scrip in JobberName); the figures are times 100.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stSynJobberDB
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Branchcode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _FamilyCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _JobberCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _JobberName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _AlertLevel() As Byte
        Public SpanMgn As Long
        Public ExpMgn As Long
        Public TenderMgn As Long
        Public AddMgn As Long
        Public SpecialMgn As Long
        Public TotalMgn As Long
        Public CashCollateral As Long
        Public MarginPerc As Long
        Public TotalMTM As Long
        Public LedBal As Long
        Public MTMPerc As Long
        Public ScripMgnPerc As Long
        Public ScripMTM As Long
        Public Property Branchcode() As String
            Get
                Return Byte2String(_Branchcode)
            End Get
            Set(ByVal value As String)
                _Branchcode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property FamilyCode() As String
            Get
                Return Byte2String(_FamilyCode)
            End Get
            Set(ByVal value As String)
                _FamilyCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property JobberCode() As String
            Get
                Return Byte2String(_JobberCode)
            End Get
            Set(ByVal value As String)
                _JobberCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property JobberName() As String
            Get
                Return Byte2String(_JobberName)
            End Get
            Set(ByVal value As String)
                _JobberName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property AlertLevel() As String
            Get
                Return Byte2String(_AlertLevel)
            End Get
            Set(ByVal value As String)
                _AlertLevel = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Up to 100 jobbers per packet; Pktcount counts down to 0 on the last.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stSynJobberDashBoard
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public stRespData() As stSynJobberDB
        Public Pktcount As Integer
    End Structure
End Module
