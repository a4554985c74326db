' Decodes an option mark-to-market report request, fetches the report rows from the business layer
' and streams them back to the requesting socket in fixed batches of 50 records.
' ProcessBytesResCDEq picks the handler from the message code, and ProcessOptionMTMReportRequest
' turns each DataTable row into a response record. Each packet carries a Pktcount of how many
' packets are still to follow, and the last one always goes out with 0. If the lookup fails or any
' step throws, the socket gets an error message instead.
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlConstants
Imports ClassLibrary.mdlStructure
Module mdlReq_CDEq

    ''' <summary>
    ''' Returns True when the code is one this module handles and False otherwise, so a caller can
    ''' try other modules next. Because the result is set to True before the Try, an exception
    ''' logged in the Catch still returns True.
    ''' </summary>
    Public Function ProcessBytesResCDEq(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        'Default is True at beginning
        ProcessBytesResCDEq = True
        Try
            'Based on the Request call the related sub/function
            Select Case Msgcd

                Case MessageCodes.OptionMTMReport
                    ProcessOptionMTMReportRequest(BytesRes, SocketID, 3, Msgcd)
                Case Else
                    'No appropriate message code failed
                    ProcessBytesResCDEq = False
            End Select
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Sends one response per 50 rows. Each packet is a full 50-slot array, and slots past the last
    ''' row keep their default values.
    ''' </summary>
    Public Sub ProcessOptionMTMReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sType As Integer, ByVal Msgcd As MessageCodes)
        Dim objFuncResponse As New FuncResponse, EVNOBEXDataReq As New stEVNOBEXDataRequest, dt2process As DataTable, stGalvetroRes As stGalvetroResponse
        Try
            ' The raw bytes are mapped onto the request structure by its runtime type before the
            ' query runs.
            EVNOBEXDataReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, EVNOBEXDataReq.GetType)
            objFuncResponse = g_oBusLogic.GetOptionMTMReport(EVNOBEXDataReq)

            ' When bStatus is False, the client gets only the error text from the business layer,
            ' and no data packet is sent.
            If objFuncResponse.bStatus = True Then
                dt2process = New DataTable
                dt2process = objFuncResponse.oRetObject
                stGalvetroRes = New stGalvetroResponse
                stGalvetroRes.GalvetroResp = New stGalvetroResp(49) {}
                ' Pktcount starts as the total number of packets. For example, 120 rows gives
                ' Ceiling(2.4) = 3, and an empty table gives 0.
                stGalvetroRes.Pktcount = Math.Ceiling(dt2process.Rows.Count / 50)

                Dim CJ As Integer
                For iLIndex As Integer = 0 To dt2process.Rows.Count - 1
                    ' CJ is the slot within the current packet, so row 53 lands in slot 3 of the
                    ' second packet.
                    CJ = iLIndex Mod 50
                    With stGalvetroRes.GalvetroResp(CJ)
                        .ClientCode = dt2process.Rows(iLIndex)("ClientCode").ToString.Trim
                        .ClientName = dt2process.Rows(iLIndex)("ClientName").ToString.Trim
                        .AddlChar1 = dt2process.Rows(iLIndex)("BranchID").ToString.Trim
                        ' Each amount is multiplied by 100 before it is stored (12.5 goes out as
                        ' 1250). A DBNull or non-numeric cell makes CDbl throw, which ends the
                        ' whole report in the Catch.
                        .FutMTM = CDbl(dt2process.Rows(iLIndex)("FutMTM")) * 100
                        .MgnBlocked = CDbl(dt2process.Rows(iLIndex)("MgnBlocked")) * 100
                        .OptBSPrem = CDbl(dt2process.Rows(iLIndex)("OptBSPrem")) * 100
                        .OptLiqVal = CDbl(dt2process.Rows(iLIndex)("OptLiqVal")) * 100
                        .LedBal = CDbl(dt2process.Rows(iLIndex)("LedBal")) * 100
                        .HoldingVal = CDbl(dt2process.Rows(iLIndex)("HoldingVal")) * 100
                        .HoldingValAHC = CDbl(dt2process.Rows(iLIndex)("HoldingValAHC")) * 100
                        .OptBrokerage = CDbl(dt2process.Rows(iLIndex)("OptBrokerage")) * 100
                        .FundSTRF = CDbl(dt2process.Rows(iLIndex)("FundSTRF")) * 100
                        .NetCoverBHC = CDbl(dt2process.Rows(iLIndex)("NetCoverBHC")) * 100
                        .NetLossBHC = CDbl(dt2process.Rows(iLIndex)("NetLossBHC")) * 100
                        .OptMTMBHC = CDbl(dt2process.Rows(iLIndex)("OptMTMBHC")) * 100
                        .NetCoverAHC = CDbl(dt2process.Rows(iLIndex)("NetCoverAHC")) * 100
                        .NetLossAHC = CDbl(dt2process.Rows(iLIndex)("NetLossAHC")) * 100
                        .OptMTMAHC = CDbl(dt2process.Rows(iLIndex)("OptMTMAHC")) * 100
                        ' Remarks is optional in the result set, and a blank string is sent when
                        ' the column is absent.
                        If dt2process.Columns.IndexOf("Remarks") <> -1 Then
                            .Remarks = dt2process.Rows(iLIndex)("Remarks").ToString.Trim
                        Else
                            .Remarks = ""
                        End If

                    End With
                    ' A packet is flushed after every 50th row unless that row is the table's
                    ' last. For 120 rows, the flushes at rows 50 and 100 carry Pktcount 2 and then
                    ' 1. For exactly 100 rows, only the flush at row 50 happens (Pktcount 1), and
                    ' the second batch waits for the final send.
                    If (iLIndex + 1) Mod 50 = 0 Then
                        If iLIndex <> dt2process.Rows.Count - 1 Then
                            stGalvetroRes.Pktcount -= 1
                            SendData2Clients(stGalvetroRes, MessageCodes.OptionMTMReport, SocketID)
                            ' A fresh array stops a short final batch from carrying stale rows
                            ' from the previous packet in its unused slots.
                            stGalvetroRes.GalvetroResp = New stGalvetroResp(49) {}
                        End If
                    End If
                Next
                ' The closing packet always has Pktcount 0, which marks it as the end of the
                ' stream. It holds the remaining rows, or an all-default array when the table was
                ' empty.
                stGalvetroRes.Pktcount = 0
                SendData2Clients(stGalvetroRes, MessageCodes.OptionMTMReport, SocketID)
            Else
                SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
                Exit Sub
            End If
        Catch ex As Exception
            ' The error reply uses whatever Msg the business-layer response holds. If the failure
            ' happened before that call returned, this is the Msg of the freshly created
            ' FuncResponse.
            Call ErrorLog(ex)
            SendErrorMsg(SocketID, objFuncResponse.Msg, Msgcd)
        End Try
    End Sub
End Module
