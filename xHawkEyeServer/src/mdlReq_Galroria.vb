' Answers a summary report request from a client socket: the incoming bytes are routed by message
' code, turned into a request structure, and passed to the business logic, which returns a table
' of rows. The rows are then sent back to the same socket in packets of 50 entries. Pktcount
' counts down on each packet, and the last packet always carries 0. Any failure is logged and an
' error message goes back to the client.
#Region "Imports"
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlCommon
#End Region

Module mdlReq_Galroria
#Region "Process Bytes Functions"
    ''' <summary>
    ''' Returns False only when the message code has no handler here, so the caller can tell that
    ''' the code was not handled.
    ''' </summary>
    Public Function ProcessBytesResSHI(ByVal BytesRes As Byte(), ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes) As Boolean
        Dim blnSuccess As Boolean = True

        Try
            Select Case Msgcd
                Case MessageCodes.SHILPASUMMARYREP
                    ProcessSHISummaryRepRequest(BytesRes, SocketID, Msgcd)

                Case Else
                    blnSuccess = False
            End Select

        Catch ex As Exception
            ' The error reply goes to the requesting socket under the message code that was
            ' received.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Error to Process 'ProcessBytesResSHI'", Msgcd)
        End Try

        Return blnSuccess
    End Function

#End Region

#Region "Server To Server Structues "

    Sub ProcessSHISummaryRepRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim fnResp As New FuncResponse
        Try
            Dim oReq As New ClientPosnRequest
            ' oReq is created only so that its runtime type tells Bytes2Struct which structure to
            ' build.
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)

            fnResp = g_oBusLogic.GetGalroriaSummaryReportData(oReq)
            If fnResp.bStatus = True Then
                Dim Dt As New DataTable
                Dt = fnResp.oRetObject
                Dim SumRes As New xHawkEyeStructures.mdlStructures.stSummaryReportRepsonse
                ' Each packet holds a fixed 50 entries. If the last packet is partly filled, its
                ' unused slots keep default values.
                SumRes.SummaryData = New stSummaryData(49) {}
                ' For example, 120 rows give Ceiling(2.4) = 3. Packets then go out with Pktcount 2
                ' and 1, and the last one with 0. With 100 rows, Pktcount starts at 2, so the
                ' packets carry 1 and then 0.
                SumRes.Pktcount = Math.Ceiling((Dt.Rows.Count / 50))
                For i As Integer = 0 To Dt.Rows.Count - 1
                    Dim Idx As Integer = i Mod 50
                    With SumRes.SummaryData(Idx)
                        .BranchID = Dt.Rows(i)("BranchID").ToString.Trim
                        .ClientCode = Dt.Rows(i)("ClientCode").ToString.Trim
                        ' Money values are multiplied by 100 before they are stored.
                        ' TotalUtilization is stored without scaling.
                        .LedgerBal = CDbl(Dt.Rows(i)("LedgerBal")) * 100
                        .Collteral = CDbl(Dt.Rows(i)("Collateral")) * 100
                        .NETM2M = CDbl(Dt.Rows(i)("MTM")) * 100
                        .M2MPerc = CDbl(Dt.Rows(i)("MTMPerc")) * 100
                        .NetBal = CDbl(Dt.Rows(i)("NetBal")) * 100
                        .BuyValue = CDbl(Dt.Rows(i)("BuyValue")) * 100
                        .SellValue = CDbl(Dt.Rows(i)("Sellvalue")) * 100
                        .NetBuySell = CDbl(Dt.Rows(i)("NetCash")) * 100
                        .PrevTotalMgn = CDbl(Dt.Rows(i)("PrevTotalMgn")) * 100
                        .CurrTotalMgn = CDbl(Dt.Rows(i)("CurrTotalMgn")) * 100
                        .TotalUtilization = CSng(Dt.Rows(i)("TotalUtilization"))
                    End With
                    If (i + 1) Mod 50 = 0 Then
                        ' A full block that ends on the last row is not sent here. The final send
                        ' after the loop covers it, which avoids sending it twice.
                        If Not i = Dt.Rows.Count - 1 Then
                            SumRes.Pktcount = SumRes.Pktcount - 1
                            mdlServer.SendData2Clients(SumRes, MessageCodes.SHILPASUMMARYREP, SocketID)
                            SumRes.SummaryData = New stSummaryData(49) {}
                        End If
                    End If
                Next
                ' If the table has no rows, one packet is still sent, with Pktcount 0 and only
                ' default entries.
                SumRes.Pktcount = 0
                mdlServer.SendData2Clients(SumRes, MessageCodes.SHILPASUMMARYREP, SocketID)
            Else
                mdlServer.SendErrorMsg(SocketID, fnResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, fnResp.Msg, Msgcd)
        End Try
    End Sub


#End Region

End Module
