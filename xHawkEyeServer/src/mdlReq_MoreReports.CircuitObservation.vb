' Answers client requests for circuit observation reports. Each public routine decodes the request
' bytes into a request structure, asks the shared g_oBusLogic object for the data, and sends the
' result back to the socket that asked. The table-based routines copy rows into fixed-size arrays
' and send them as several packets. Their Pktcount counts down, so when there are rows the last
' packet carries zero. The last routine instead compresses the whole table and sends it as
' numbered byte chunks. On failure each routine logs the exception and sends an error reply under
' the request's own message code.
Imports xHawkEyeStructures
Imports ClassLibrary
Imports System.Data.SqlClient
Imports ClientServer
Imports xHawkEyeDataLayer
Partial Public Module mdlReq_MoreReports
    ''' <summary>
    ''' Sends the summary grid in packets of up to 200 rows, using reply code
    ''' CircuitObliquityDetailsReply. Errors go back under MsgCd.
    ''' </summary>
    Public Sub ProcessCircuitObservationRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim pktclReq As mdlStructures.ClientPosnRequest
        Dim funcRes As New ClassLibrary.mdlStructure.FuncResponse
        Try
            pktclReq = New mdlStructures.ClientPosnRequest
            ' The fresh instance only supplies the target type; the decoded structure returned by
            ' Bytes2Struct replaces it.
            pktclReq = Bytes2Struct(Bytes2Process, pktclReq.GetType)
            funcRes = g_oBusLogic.GetCircuitObservationData(pktclReq)
            If funcRes.bStatus Then
                Dim dtTemp As DataTable = funcRes.oRetObject
                Dim stResp As New mdlStructures.stCircuitObservationResponse
                ' Number of packets to send. For 450 rows, 450/200 = 2.25, which rounds up to 3.
                ' Packets go out after index 199 with Pktcount 2, after index 399 with 1, and
                ' finally with 0. With zero rows this is 0, and the single final send carries -1.
                Dim pktCount As Integer = Math.Ceiling(dtTemp.Rows.Count / 200)
                stResp.stCirObvData = New mdlStructures.stCircuitObservationData(199) {}
                Dim i As Integer = 0
                For index As Integer = i To dtTemp.Rows.Count - 1
                    ' Slot within the current packet. Row 205, for example, lands in slot 5 of the
                    ' second packet.
                    Dim k As Integer = index Mod 200
                    With stResp.stCirObvData(k)
                        .NSEScripCode = dtTemp.Rows(index)("NSEScripName")
                        .BSEScripCode = dtTemp.Rows(index)("BSEScripName")
                        ' SymbolSeries is optional in the result. When the column is absent,
                        ' IndexOf returns -1 and the field is set to an empty string instead.
                        If dtTemp.Columns.IndexOf("SymbolSeries") <> -1 Then
                            .SymbolSeries = dtTemp.Rows(index)("SymbolSeries")
                        Else
                            .SymbolSeries = ""
                        End If
                        .Series = dtTemp.Rows(index)("Series")
                        .ExchType = dtTemp.Rows(index)("ExchType")
                        .Observation = dtTemp.Rows(index)("Observation")
                        ' Percentages and prices are multiplied by 100 so they travel as
                        ' hundredths. For example, an LTP of 123.45 is sent as 12345.
                        .CurrecntPerC = CDbl(dtTemp.Rows(index)("CurrPercentage")) * 100.0R
                        .CirCuitPerC = CLng(CDbl(dtTemp.Rows(index)("CircuitPercentage")) * 100.0R)
                        .LTP = CLng(CDbl(dtTemp.Rows(index)("LTP")) * 100.0R)
                        .ExchQtyBSE = CLng(dtTemp.Rows(index)("ExchQtyBSE"))
                        .ExchQtyNSE = CLng(dtTemp.Rows(index)("ExchQtyNSE"))
                        .ExchQty = CLng(dtTemp.Rows(index)("TotalTradeQty"))
                        ' These columns are optional. When one is missing, the field keeps its
                        ' default in the newly allocated array.
                        If dtTemp.Columns.IndexOf("BKDPL") <> -1 Then
                            .BkdPL = CLng(dtTemp.Rows(index)("BKDPL"))
                        End If

                        If dtTemp.Columns.IndexOf("M2M") <> -1 Then
                            .M2M = CLng(dtTemp.Rows(index)("M2M"))
                        End If

                        If dtTemp.Columns.IndexOf("BKD+M2M") <> -1 Then
                            .BKDM2M = CLng(dtTemp.Rows(index)("BKD+M2M"))
                        End If

                        If dtTemp.Columns.IndexOf("NoOfClients") <> -1 Then
                            .NoofClient = CLng(dtTemp.Rows(index)("NoOfClients"))
                        End If

                        If dtTemp.Columns.IndexOf("Haircut") <> -1 Then
                            .Haircut = CLng(dtTemp.Rows(index)("Haircut"))
                        End If
                    End With
                    ' Flushes a full packet of 200 rows, except when it holds the final row. Then
                    ' it is left for the send after the loop. With exactly 400 rows, index 199 is
                    ' sent with Pktcount 1, and index 399 goes out in the final send with 0.
                    If (index + 1) Mod 200 = 0 Then
                        If index <> dtTemp.Rows.Count - 1 Then
                            pktCount -= 1
                            stResp.Pktcount = pktCount
                            SendData2Clients(stResp, mdlStructures.MessageCodes.CircuitObliquityDetailsReply, SocketID)
                            ' A new array stops rows from the packet just sent from reappearing in
                            ' the unfilled slots of the next one.
                            stResp.stCirObvData = New mdlStructures.stCircuitObservationData(199) {}
                        End If
                    End If
                Next

                ' Sends the remaining rows, which may fill only part of the array. The rest of the
                ' slots hold defaults.
                pktCount -= 1
                stResp.Pktcount = pktCount
                SendData2Clients(stResp, mdlStructures.MessageCodes.CircuitObliquityDetailsReply, SocketID)
            Else
                SendErrorMsg(SocketID, funcRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' If the failure happens before the business call returns, funcRes is still the
            ' instance created above, so its Msg is whatever that default holds.
            ErrorLog(ex)
            SendErrorMsg(SocketID, funcRes.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends client details in packets of 30 rows, using reply code
    ''' CircuitObliquityDetailsDataReply.
    ''' </summary>
    Public Sub ProcessCircuitObservationDetailsRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        Dim pktReq As mdlStructures.ClientPosnRequest
        Dim FuncRes As New mdlStructure.FuncResponse
        Dim QueryType As Boolean
        Try
            pktReq = New mdlStructures.ClientPosnRequest
            pktReq = Bytes2Struct(Bytes2Process, pktReq.GetType)
            FuncRes = g_oBusLogic.GetCircuitObservationDetails(pktReq)
            If FuncRes.bStatus Then
                Dim trans As mdlStructures.stClientDetails = FuncRes.oRetObject

                Dim iCtr As Integer

                QueryType = False
                Dim stResp As New mdlStructures.stClientPositionResponse
                ' Counts 30 rows per packet. For 65 rows this is 3, and the packets carry Pktcount
                ' 2, 1 and 0.
                Dim Pktcount As Integer = Math.Ceiling(trans.dtClientData.Rows.Count / 30)
                stResp.Pktcount = Pktcount
                stResp.stClientPosnRespData = New mdlStructures.stClientPosnData(29) {}
                With trans.dtClientData
                    iCtr = 0
                    For index As Integer = 0 To .Rows.Count - 1
                        ' When iCtr reaches 29, the row is converted with slot counter 29, making
                        ' the 30th entry. The packet is then sent, and the counter and array are
                        ' reset.
                        If iCtr = 29 Then
                            QueryType = False
                            Pktcount -= 1
                            stResp.Pktcount = Pktcount
                            ConvertDtSttoStru(stResp, .Rows(index), iCtr, False)
                            SendData2Clients(stResp, mdlStructures.MessageCodes.CircuitObliquityDetailsDataReply, SocketID)
                            stResp.stClientPosnRespData = New mdlStructures.stClientPosnData(29) {}
                            iCtr = 0
                        Else
                            ' QueryType records that the last row handled went into an unsent
                            ' packet.
                            QueryType = True
                            ConvertDtSttoStru(stResp, .Rows(index), iCtr, False)
                            iCtr += 1
                        End If
                    Next
                    ' A trailing partial packet is sent only if rows are pending. When the row
                    ' count is a multiple of 30, or zero, nothing more is sent.
                    If QueryType Then
                        Pktcount -= 1
                        stResp.Pktcount = Pktcount
                        SendData2Clients(stResp, mdlStructures.MessageCodes.CircuitObliquityDetailsDataReply, SocketID)

                    End If
                End With

            Else
                SendErrorMsg(SocketID, FuncRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, FuncRes.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Same paging as the first summary, 200 rows per packet, but it takes stCircuitObservRequest,
    ''' reads other column names, and replies with CircuitObservationIISummaryGRID.
    ''' </summary>
    Public Sub ProcessCircuitObservationIIRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim pktclReq As mdlStructures.stCircuitObservRequest
        Dim funcRes As New ClassLibrary.mdlStructure.FuncResponse
        Try
            pktclReq = New mdlStructures.stCircuitObservRequest
            pktclReq = Bytes2Struct(Bytes2Process, pktclReq.GetType)
            funcRes = g_oBusLogic.GetCircuitObservationIIData(pktclReq)
            If funcRes.bStatus Then
                Dim dtTemp As DataTable = funcRes.oRetObject
                Dim stResp As New mdlStructures.stCircuitObservationResponse
                Dim pktCount As Integer = Math.Ceiling(dtTemp.Rows.Count / 200)
                stResp.stCirObvData = New mdlStructures.stCircuitObservationData(199) {}
                Dim i As Integer = 0
                For index As Integer = i To dtTemp.Rows.Count - 1
                    Dim k As Integer = index Mod 200
                    With stResp.stCirObvData(k)
                        ' CStr on a DBNull value throws. A null in any of these columns therefore
                        ' ends in the catch block, and the client gets an error reply.
                        .ScripCode = CStr(dtTemp.Rows(index)("ScripCode")).Trim
                        .NSEScripCode = CStr(dtTemp.Rows(index)("ScripCodeNSE")).Trim
                        If dtTemp.Columns.IndexOf("SymbolSeries") <> -1 Then
                            .SymbolSeries = CStr(dtTemp.Rows(index)("SymbolSeries")).Trim
                        Else
                            .SymbolSeries = ""
                        End If
                        .Series = CStr(dtTemp.Rows(index)("GrpSeries")).Trim
                        .ExchType = CStr(dtTemp.Rows(index)("ExchType")).Trim
                        .CurrecntPerC = CDbl(dtTemp.Rows(index)("CurrentPerC")) * 100.0R
                        ' Only ExchQty is checked for DBNull. A null here is sent as 0.
                        If dtTemp.Rows(index)("ExchQty") Is DBNull.Value Then
                            .ExchQty = 0
                        Else
                            .ExchQty = CLng(dtTemp.Rows(index)("ExchQty"))
                        End If
                        .TradedQty = CLng(dtTemp.Rows(index)("TradedQty"))
                        .TurnOver = CDbl(dtTemp.Rows(index)("TurnOver")) * 100.0R
                        ' BkdM2M is stored in the M2M field, multiplied by 100.
                        .M2M = CDbl(dtTemp.Rows(index)("BkdM2M")) * 100.0R
                        ' LTP is optional. When the column is absent, the field keeps its default.
                        If dtTemp.Columns.IndexOf("LTP") <> -1 Then
                            .LTP = CDbl(dtTemp.Rows(index)("LTP")) * 100.0R
                        End If

                    End With

                    If (index + 1) Mod 200 = 0 Then
                        If index <> dtTemp.Rows.Count - 1 Then
                            pktCount -= 1
                            stResp.Pktcount = pktCount
                            SendData2Clients(stResp, MessageCodes.CircuitObservationIISummaryGRID, SocketID)
                            stResp.stCirObvData = New mdlStructures.stCircuitObservationData(199) {}
                        End If
                    End If

                Next
                pktCount -= 1
                stResp.Pktcount = pktCount
                SendData2Clients(stResp, MessageCodes.CircuitObservationIISummaryGRID, SocketID)
            Else
                SendErrorMsg(SocketID, funcRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, funcRes.Msg, MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Sends per-client position rows for the II report in packets of 150, using reply code
    ''' CircuitObservationIIDetails.
    ''' </summary>
    Public Sub ProcessCircuitObservationIIDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim pktclReq As mdlStructures.stCircuitObservRequest
        Dim funcRes As New ClassLibrary.mdlStructure.FuncResponse
        Dim dt As DataTable
        Dim stResp As mdlStructures.stClientPositionDataResponse
        Try
            pktclReq = New mdlStructures.stCircuitObservRequest
            pktclReq = Bytes2Struct(Bytes2Process, pktclReq.GetType)
            funcRes = g_oBusLogic.GetCircuitObservationIIDetails(pktclReq)
            If funcRes.bStatus Then
                dt = funcRes.oRetObject
                stResp = New mdlStructures.stClientPositionDataResponse
                stResp.stClPosnData = New mdlStructures.stClientPositionData(149) {}
                ' For 320 rows, 320/150 rounds up to 3. The packets sent after i = 149 and i = 299
                ' carry 2 and 1, and the final send carries 0.
                stResp.Pktcount = Math.Ceiling(dt.Rows.Count / 150)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim j As Integer = i Mod 150
                    With stResp.stClPosnData(j)
                        ' These columns are read without a presence check. If one is missing, the
                        ' DataRow indexer throws, and the catch block logs the error and replies
                        ' with an error.
                        .ClientCode = dt.Rows(i)("ClientCode")
                        .BSEScripCode = dt.Rows(i)("ScripCode")
                        .TokenNo = 0
                        .NSEScripCode = dt.Rows(i)("ScripCodeNSE")
                        .Exchange = getStrDataIFColExists(dt.Rows(i), "Exchange")
                        .SymbolSeries = dt.Rows(i)("SymbolSeries")
                        .Series = dt.Rows(i)("GrpSeries")
                        .BOD = dt.Rows(i)("BOD")
                        .Rate = dt.Rows(i)("Rate")
                        .BuyQty = dt.Rows(i)("BuyQty")
                        .BuyAvgRate = dt.Rows(i)("BuyAvgRate")
                        .SellQty = dt.Rows(i)("SellQty")
                        .SellAvgRate = dt.Rows(i)("SellAvgRate")
                        .LastRate = dt.Rows(i)("LastRate")
                        ' Optional columns are mapped onto fields with different names: LedBal
                        ' goes to MktLot, StockValue to BODValue, and WeightagePerOfScrip to
                        ' NetValue.
                        If dt.Columns.IndexOf("LedBal") <> -1 Then
                            .MktLot = dt.Rows(i)("LedBal")
                        End If

                        If dt.Columns.IndexOf("StockValue") <> -1 Then
                            .BODValue = CLng(dt.Rows(i)("StockValue"))
                        End If

                        If dt.Columns.IndexOf("WeightagePerOfScrip") <> -1 Then
                            .NetValue = CLng(dt.Rows(i)("WeightagePerOfScrip"))
                        End If

                        If dt.Columns.IndexOf("CoverDebtAmtPerc") <> -1 Then
                            ' Scaled by 100 to hundredths before truncation. For example, 12.345
                            ' becomes 1234.
                            .CoverDebtAmtPerc = CLng(CDbl(dt.Rows(i)("CoverDebtAmtPerc")) * 100.0R)
                        End If

                        If dt.Columns.IndexOf("NetAvailableBalance") <> -1 Then
                            .NetAvailableBalance = dt.Rows(i)("NetAvailableBalance")
                        End If

                        If dt.Columns.IndexOf("OthScripsVal") <> -1 Then
                            .OthScripsVal = dt.Rows(i)("OthScripsVal")
                        End If

                        If dt.Columns.IndexOf("SMS") <> -1 Then
                            .SMS = dt.Rows(i)("SMS").ToString.Trim
                        End If

                        If dt.Columns.IndexOf("Status") <> -1 Then
                            .Status = dt.Rows(i)("Status").ToString.Trim
                        End If

                    End With
                    ' A full block of 150 rows is sent here unless it ends on the final row. That
                    ' block is left for the closing send.
                    If (i + 1) Mod 150 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            stResp.Pktcount -= 1
                            SendData2Clients(stResp, MessageCodes.CircuitObservationIIDetails, SocketID)
                            stResp.stClPosnData = New mdlStructures.stClientPositionData(149) {}
                        End If
                    End If
                Next
                ' Set to 0 rather than decremented, so the closing packet always reports zero,
                ' even for an empty table.
                stResp.Pktcount = 0
                SendData2Clients(stResp, MessageCodes.CircuitObservationIIDetails, SocketID)
            Else
                SendErrorMsg(SocketID, funcRes.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, funcRes.Msg, MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' Sends the detail table as a compressed byte stream split into chunks, each sent as a
    ''' FileData message under CircuitObservationDetails.
    ''' </summary>
    Public Sub ProcessCircuitObservation2DetRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim pktclReq As mdlStructures.ClientPosnRequest
        Dim tDataTable As DataTable
        Dim objFile As ClassLibrary.clsFileIO
        Try
            pktclReq = New mdlStructures.ClientPosnRequest
            objFile = New ClassLibrary.clsFileIO()

            pktclReq = Bytes2Struct(Bytes2Process, pktclReq.GetType)
            tDataTable = New DataTable
            tDataTable = g_oBusLogic.GetCircuitObs2Det(pktclReq)
            ' An empty result is answered with a "No Data" error instead of chunks.
            If tDataTable.Rows.Count >= 1 Then
                Dim bytDataTable As Byte() = objFile.CompressDataTable(tDataTable)
                Dim bytLength As Long = bytDataTable.Length
                Dim bytTemp() As Byte
                ' The array holds bytLength \ 9999 + 1 entries. For a 25,000-byte payload, that is
                ' 3 entries.
                Dim arrFileData(bytLength \ 9999) As ClientServer.mdlCustom.FileData
                Dim i As Integer = 0, gTotalSent As Long = 0
                While gTotalSent < bytLength
                    ' ReDim(9999) makes a fresh 10,000-byte buffer on each pass. On the final
                    ' chunk, any bytes past the copied data stay zero.
                    ReDim bytTemp(9999)
                    Array.Copy(bytDataTable, bytTemp, Math.Min(bytTemp.Length, bytDataTable.Length))
                    ' NoOfBytes tells the receiver how many bytes of the 10,000-byte buffer hold
                    ' data.
                    arrFileData(i).NoOfBytes = Math.Min(bytTemp.Length, bytDataTable.Length)
                    gTotalSent += arrFileData(i).NoOfBytes
                    arrFileData(i).SeqNo = i
                    arrFileData(i).FileSize = bytLength
                    arrFileData(i).FileName = "MyDt1"
                    arrFileData(i).FileContent = bytTemp
                    ' DownloadComplete is set only on the chunk that brings the running total up
                    ' to the full compressed length. That same condition ends the loop.
                    arrFileData(i).DownloadComplete = (gTotalSent = bytLength)
                    ' Each pass copies from the start of bytDataTable. While more remains than one
                    ' chunk, ChopOff is called with the chunk length before the next pass.
                    If bytDataTable.Length > bytTemp.Length Then
                        bytDataTable = ChopOff(bytDataTable, bytTemp.Length)
                    End If
                    SendData2Clients(arrFileData(i), MessageCodes.CircuitObservationDetails, SocketID)
                    i += 1
                End While
            Else
                SendErrorMsg(SocketID, "No Data", Msgcd)
            End If

        Catch ex As Exception
            ' Failures here are logged, and the client gets an error reply.
            ErrorLog(ex)
            ' Unlike the other handlers, this one sends the exception's own message to the client.
            SendErrorMsg(SocketID, ex.Message, Msgcd)
        End Try
    End Sub

End Module
