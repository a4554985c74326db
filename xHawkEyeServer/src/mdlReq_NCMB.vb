' Routes an incoming request by its message code: the plain and admin client-position-with-BOD
' codes both go to the same mdlReq_SPOT handler, with the code passed along.
Imports ClassLibrary
Imports ClientServer
Imports xHawkEyeStructures.mdlStructures

Module mdlReq_NCMB
    Public Function ProcessBytesResNCMB(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        Dim b As Boolean = True
        Try
            Select Case Msgcd
                Case MessageCodes.MSG_CODE_NCMB_CLPOSWITHBOD
                    mdlReq_SPOT.ProcessNCMBClientPositionwithBODRequest(BytesRes, SocketID, Msgcd)

                Case MessageCodes.MSG_CODE_NCMB_ADMIN_CLPOSWITHBOD
                    mdlReq_SPOT.ProcessNCMBClientPositionwithBODRequest(BytesRes, SocketID, Msgcd)
                ' Unhandled codes return False; an exception is only logged, and b stays True.
                Case Else
                    b = False
            End Select

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return b
    End Function
End Module
