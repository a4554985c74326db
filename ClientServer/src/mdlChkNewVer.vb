Imports System.Runtime.InteropServices

''' <summary>
''' Asks a client for its version: MsgCd 12 (VerNo); the client answers with its version under the
''' same code.
''' </summary>
Public Module mdlChkNewVer
    Private Const cVerNoMsgCd As UShort = 12

    Public Sub SendVerReq(ByVal oClient As clsListenerItem, ByVal iReqNo As Integer)
        Dim stHdr As New MSG_HEADER
        Dim aPayLoad() As Byte = BitConverter.GetBytes(iReqNo)
        stHdr.MsgCd = cVerNoMsgCd
        stHdr.MsgLen = aPayLoad.Length + Marshal.SizeOf(stHdr)
        oClient.Send(AddUp(Struct2Bytes(stHdr), aPayLoad))
    End Sub
End Module
