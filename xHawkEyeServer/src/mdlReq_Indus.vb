Module mdlReq_Indus
    ''' <summary>
    ''' The Indus client family's dispatcher, called from mdlReq_ClientSpecific.ProcessBytesResAllClients
    ''' in the same shape as its neighbours. No Indus request code or handler exists, so every code
    ''' falls to Case Else and is passed on.
    ''' </summary>
    Public Function ProcessBytesResIndus(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes) As Boolean
        Dim _Blnstatus As Boolean = True
        Try
            Select Case Msgcd
                Case Else
                    _Blnstatus = False
            End Select
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
        Return _Blnstatus
    End Function
End Module
