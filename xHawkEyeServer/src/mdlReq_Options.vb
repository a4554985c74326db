Option Strict Off
Option Explicit On

Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon
Imports ClassLibrary
Module mdlReq_Options

    ''' <summary>
    ''' The Select has no cases, so no code is processed. Every call returns True, and any exception
    ''' is only logged.
    ''' </summary>
    Public Function ProcessBytesResOptions(ByVal BytesRes As Byte(), ByVal SocketID As Integer, ByVal MsgCd As MessageCodes) As Boolean
        ProcessBytesResOptions = True
        Try
            Select Case MsgCd

            End Select
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Function


End Module
