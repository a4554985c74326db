' Defines fixed-size, 2-byte-packed records for exchange broadcast messages. Their string
' properties convert between .NET strings and the fixed ASCII byte arrays that the marshaler
' copies as-is.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
Imports ClassLibrary
Imports Custom
Public Module mdlBroadCast
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure ExchMsgs
        Public Segment As ExchSegment
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=239)> Public _Msg() As Byte
        Public Property Msg() As String
            Get
                ' Null characters are removed before the outer Trim runs, so any spaces that sat
                ' in front of the null padding are dropped as well.
                Return Trim(Byte2String(_Msg).Replace(Chr(0), ""))
            End Get
            Set(ByVal value As String)
                ' Padding to 240 and then removing from index 239 always leaves exactly 239
                ' characters, matching SizeConst. For example, "OK" becomes "OK" plus 237 spaces,
                ' and longer text is cut.
                _Msg = System.Text.Encoding.ASCII.GetBytes(value.PadRight(240).Remove(239))
            End Set
        End Property

    End Structure

    Public Structure ExchMsgResponse1
        Private _DownloadComplete As Short
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2000)> Public _ExchMsg() As Byte
        Public Property DownloadComplete() As Boolean
            Get
                ' Only a stored 1 reads as True, so any other nonzero value received reads as
                ' False.
                Return _DownloadComplete = 1
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _DownloadComplete = 1
                Else
                    _DownloadComplete = 0
                End If
            End Set
        End Property

        Public Property ExchMsg() As String
            Get
                Return Trim(Byte2String(_ExchMsg).Replace(Chr(0), ""))
            End Get
            Set(ByVal value As String)
                _ExchMsg = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2001).Remove(2000))
            End Set
        End Property
    End Structure

End Module
