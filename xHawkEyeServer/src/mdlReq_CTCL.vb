' Routes an incoming CTCL byte message to the matching handler in mdlCTCL by its message code, and
' reports whether the code is one handled here.
Option Strict On
Imports ClassLibrary
Imports xHawkEyeStructures.mdlStructures

Module mdlReq_CTCL

    ''' <summary>
    ''' The result is True for every listed code, even when its handler throws; only an unlisted
    ''' code gives False.
    ''' </summary>
    Function ProcessBytesResCTCL(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        Dim bReturn As Boolean = True
        Try
            Select Case Msgcd
                Case MessageCodes.CTCLUserIDLogin
                    'Client Login
                    mdlCTCL.ProcessCTCLUserIDRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.CTCLTerminalLogIn
                    mdlCTCL.ProcessCTCLTerminalIdRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.GetCTCLRequest
                    mdlCTCL.ProcessCTCLRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.GetCTCLData
                    mdlCTCL.ProcessDataRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.UpdateClient
                    mdlCTCL.ProcessUpdateCLientRequest(BytesRes, SocketID, Msgcd)

                ' Unlisted codes are not processed, and False tells the caller so.
                Case Else
                    bReturn = False

            End Select
        Catch ex As Exception
            ' Any handler exception is logged, then an error reply carrying the same message code
            ' goes back to the socket.
            mdlCommon.ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, "Failed to Process 'ProcessBytesResCTCL'", Msgcd)
        End Try

        Return bReturn
    End Function

End Module
