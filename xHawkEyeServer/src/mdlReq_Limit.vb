''' <summary>
''' Dispatcher for limit message codes whose Select has only a Case Else, so every call returns
''' False; any exception is logged and reported to the client socket as an error message.
''' </summary>
Module mdlReq_Limit
    Public Function ProcessBytesResLimit(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes) As Boolean
        Dim _Blnstatus As Boolean = True
        Try
            Select Case MsgCd
                Case Else
                    _Blnstatus = False
            End Select
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, "Failed to Process 'ProcessBytesResLimit'", MsgCd)
        End Try
        Return _Blnstatus
    End Function
End Module
