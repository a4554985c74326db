' Answers three client report requests over a socket connection. Each handler decodes the raw
' request bytes into a request structure, passes it to the shared g_oBusLogic object for a
' DataTable, and sends that table back to the same socket. The reply is tagged with a report code
' fixed inside each handler. An empty table or any exception produces a text error reply under
' that same code instead.
Imports C1.C1Zip
Imports ClientServer
Imports xHawkEyeStructures.mdlStructures
Imports Microsoft.Office.Interop

Partial Module mdlReq_MCXNCDEX
    ''' <summary>
    ''' Handles the sp6 report, decoding the request as a ClientPositionDataRequest and querying
    ''' g_oBusLogic.Getsp6.
    ''' </summary>
    Public Sub ProcessReport6(ByVal Bytes2Process() As Byte, SocketID As Integer, Msgcd As MessageCodes)
        Try
            Dim objRequest As New ClientPositionDataRequest
            Dim clsFileIO As New ClassLibrary.clsFileIO
            ' The target type comes from the instance created just above, so the incoming bytes
            ' must follow the ClientPositionDataRequest layout.
            objRequest = Bytes2Struct(Bytes2Process, objRequest.GetType)
            Dim dtClientPosition As New DataTable
            dtClientPosition = g_oBusLogic.Getsp6(objRequest)
            ' A table with zero rows is answered with "No Data" rather than an empty table, so the
            ' client can tell an empty result apart from a success.
            If dtClientPosition.Rows.Count >= 1 Then
                ' The reply code is hard-coded per handler; the Msgcd argument does not affect it.
                SendDt2Client(SocketID, dtClientPosition, MessageCodes.ReportType_Sp6_MCX_NCDEX)
            Else
                SendErrorMsg(SocketID, "No Data", MessageCodes.ReportType_Sp6_MCX_NCDEX)
            End If
        Catch ex As Exception
            ' Any exception is logged, then a failed decode or query gets an error reply under the
            ' same report code.
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, "Error processing request", MessageCodes.ReportType_Sp6_MCX_NCDEX)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as ProcessReport6, for the Quavetix report, using the ClientPosnRequest layout.
    ''' </summary>
    Public Sub ProcessQuavetixreport(ByVal Bytes2Process() As Byte, SocketID As Integer, Msgcd As MessageCodes)
        Try
            Dim objRequest As New ClientPosnRequest
            Dim clsFileIO As New ClassLibrary.clsFileIO
            objRequest = Bytes2Struct(Bytes2Process, objRequest.GetType)
            Dim dtClientPosition As New DataTable
            dtClientPosition = g_oBusLogic.GetQuavetixreport(objRequest)
            If dtClientPosition.Rows.Count >= 1 Then
                SendDt2Client(SocketID, dtClientPosition, MessageCodes.ReportType_Quavetixreport)
            Else
                SendErrorMsg(SocketID, "No Data", MessageCodes.ReportType_Quavetixreport)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, "Error processing request", MessageCodes.ReportType_Quavetixreport)
        End Try
    End Sub


    ''' <summary>
    ''' Shares the ClientPosnRequest layout with the Quavetix handler; only the business call and
    ''' the reply code differ.
    ''' </summary>
    Public Sub ProcessScripwiseClientPosition(ByVal Bytes2Process() As Byte, SocketID As Integer, Msgcd As MessageCodes)
        Try
            Dim objRequest As New ClientPosnRequest
            Dim clsFileIO As New ClassLibrary.clsFileIO
            objRequest = Bytes2Struct(Bytes2Process, objRequest.GetType)
            Dim dtClientPosition As New DataTable
            dtClientPosition = g_oBusLogic.getScripwiseClientPosition(objRequest)
            If dtClientPosition.Rows.Count >= 1 Then
                SendDt2Client(SocketID, dtClientPosition, MessageCodes.ReportType_scripwiseclientposition)
            Else
                SendErrorMsg(SocketID, "No Data", MessageCodes.ReportType_scripwiseclientposition)
            End If
        Catch ex As Exception
            ' Same log-then-reply handling as ProcessReport6, so the client always gets a reply
            ' under its report code.
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, "Error processing request", MessageCodes.ReportType_scripwiseclientposition)
        End Try
    End Sub
End Module
