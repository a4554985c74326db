Imports System.Runtime.InteropServices

''' <summary>
''' The header in front of every message between the server and its clients: 12 bytes, MsgLen
''' (header plus payload, as mdlServer.SendMsg2Client sets it), then MsgCd, then zero bytes.
''' </summary>
<StructLayout(LayoutKind.Sequential, Size:=12)>
Public Structure MSG_HEADER
    Public MsgLen As Integer
    Public MsgCd As UShort
End Structure
