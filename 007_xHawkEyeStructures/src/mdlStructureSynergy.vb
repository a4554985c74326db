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
End Module
