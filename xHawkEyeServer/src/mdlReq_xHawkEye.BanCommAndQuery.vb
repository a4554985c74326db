Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon

Partial Module mdlReq_xHawkEye
    Public Sub ProcessMgnMonitorClientRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, sType As Integer, ByVal Msgcd As MessageCodes)
        Dim lError As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oMrgnMntrDetail As New stEVNOBEXDataRequest
            oMrgnMntrDetail = Bytes2Struct(Bytes2Process, oMrgnMntrDetail.GetType())


            lError = g_oBusLogic.GetMgnMonitorClientDetails(oMrgnMntrDetail)
            If lError.bStatus = True Then

                Dim MrgnMonitorTable As New DataTable
                Dim oMrgnMntrRes As stNFNOSegResponse
                Dim i, PktNo As Integer
                MrgnMonitorTable = lError.oRetObject
                oMrgnMntrRes = New stNFNOSegResponse()
                ReDim oMrgnMntrRes.NFNOSegment(40 - 1)
                oMrgnMntrRes.Pktcount = Math.Ceiling(MrgnMonitorTable.Rows.Count / 40)
                For i = 0 To MrgnMonitorTable.Rows.Count - 1
                    PktNo = i Mod (40)
                    With oMrgnMntrRes.NFNOSegment(PktNo)
                        .FamilyCode = MrgnMonitorTable.Rows(i)("Exchange").ToString().Trim()
                        .TotalCollaterals = DBNull2Dbl(MrgnMonitorTable.Rows(i)("TotCollateral")) * 100
                        .InitMgn = DBNull2Dbl(MrgnMonitorTable.Rows(i)("InitMgn")) * 100
                        .AddHocMgn = DBNull2Dbl(MrgnMonitorTable.Rows(i)("AddHocMgn")) * 100
                        .OtherMgn = DBNull2Dbl(MrgnMonitorTable.Rows(i)("OtherMgn")) * 100
                        .TotMgn = DBNull2Dbl(MrgnMonitorTable.Rows(i)("TotMgn")) * 100
                        .MTM = DBNull2Dbl(MrgnMonitorTable.Rows(i)("MTM")) * 100
                        .IMUtilization = DBNull2Dbl(MrgnMonitorTable.Rows(i)("IMUtilization")) * 100
                        .OtherUtilization = DBNull2Dbl(MrgnMonitorTable.Rows(i)("OtherUtilization")) * 100
                        .TotUtilization = DBNull2Dbl(MrgnMonitorTable.Rows(i)("TotUtilization")) * 100
                        .Difference = DBNull2Dbl(MrgnMonitorTable.Rows(i)("Differences")) * 100
                        .BranchName = MrgnMonitorTable.Rows(i)("Alert").ToString().Trim()
                        .PO = DBNull2Dbl(MrgnMonitorTable.Rows(i)("PayIO")) * 100

                    End With
                    If (i + 1) Mod (40) = 0 Then
                        If i <> MrgnMonitorTable.Rows.Count - 1 Then
                            oMrgnMntrRes.Pktcount = oMrgnMntrRes.Pktcount - 1
                            SendData2Clients(oMrgnMntrRes, MessageCodes.MgnMonitorClient, SocketID)
                            ReDim oMrgnMntrRes.NFNOSegment(40 - 1)
                        End If
                    End If
                Next
                oMrgnMntrRes.Pktcount = 0
                SendData2Clients(oMrgnMntrRes, MessageCodes.MgnMonitorClient, SocketID)
            Else
                SendErrorMsg(SocketID, lError.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, lError.Msg, Msgcd)
        End Try
    End Sub

    Public Sub ProcessTradedBanCommReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, sType As Integer, ByVal Msgcd As MessageCodes)
        Dim lError As New ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim oMrgnMntrDetail As New stEVNOBEXDataRequest
            oMrgnMntrDetail = Bytes2Struct(Bytes2Process, oMrgnMntrDetail.GetType())



            lError = g_oBusLogic.GetTradedBanCommReport(oMrgnMntrDetail)
            If lError.bStatus = True Then

                Dim MrgnMonitorTable As New DataTable
                Dim oMrgnMntrRes As stGalvetroResponse
                Dim i, PktNo As Integer
                MrgnMonitorTable = lError.oRetObject
                oMrgnMntrRes = New stGalvetroResponse()
                ReDim oMrgnMntrRes.GalvetroResp(50 - 1)
                oMrgnMntrRes.Pktcount = Math.Ceiling(MrgnMonitorTable.Rows.Count / 50)
                For i = 0 To MrgnMonitorTable.Rows.Count - 1
                    PktNo = i Mod (50)
                    With oMrgnMntrRes.GalvetroResp(PktNo)

                        .Remarks = MrgnMonitorTable.Rows(i)("Contract").ToString().Trim()
                        .ClientLocation = MrgnMonitorTable.Rows(i)("Expiry").ToString().Trim()
                        .ClientCode = MrgnMonitorTable.Rows(i)("Exchange").ToString().Trim()

                    End With
                    If (i + 1) Mod (50) = 0 Then
                        If i <> MrgnMonitorTable.Rows.Count - 1 Then
                            oMrgnMntrRes.Pktcount = oMrgnMntrRes.Pktcount - 1
                            SendData2Clients(oMrgnMntrRes, MessageCodes.TradedBanComm, SocketID)
                            ReDim oMrgnMntrRes.GalvetroResp(50 - 1)
                        End If
                    End If
                Next
                oMrgnMntrRes.Pktcount = 0
                SendData2Clients(oMrgnMntrRes, MessageCodes.TradedBanComm, SocketID)
            Else
                SendErrorMsg(SocketID, lError.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, lError.Msg, Msgcd)
        End Try
    End Sub

    Public Sub ProcessBanCommTrades(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, segment As String, ByVal msgcd As MessageCodes)
        Dim oError As New ClassLibrary.mdlStructure.FuncResponse
        Try

            Dim oClientPosnRequest As New ClientPosnRequest
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType())
            oClientPosnRequest.Segment = segment.Trim()
            oError = g_oBusLogic.GetBanCommTrades(oClientPosnRequest)
            If oError.bStatus = True Then
                Dim TradePosBCD As New DataTable
                Dim oTradePosRes As TradePositionRes
                Dim i, PktNo As Integer
                TradePosBCD = oError.oRetObject
                oTradePosRes = New TradePositionRes
                ReDim oTradePosRes.TradePos(50 - 1)
                oTradePosRes.Pktcount = Math.Ceiling(TradePosBCD.Rows.Count / 50)

                For i = 0 To TradePosBCD.Rows.Count - 1
                    PktNo = i Mod 50
                    With oTradePosRes.TradePos(PktNo)
                        .ICEXOrderNo = TradePosBCD.Rows(i)("Exchange").ToString()
                        .Branchcode = TradePosBCD.Rows(i)("BranchId").ToString()
                        .ClientCode = TradePosBCD.Rows(i)("ClientCode").ToString()
                        .ScripCodeNse = TradePosBCD.Rows(i)("ScripCodeNse").ToString()
                        .SymbolSeries = TradePosBCD.Rows(i)("SymbolSeries").ToString()
                        .Series = TradePosBCD.Rows(i)("Series").ToString()
                        .Buysell = CShort(TradePosBCD.Rows(i)("Buysell"))
                        .TradedQty = CLng(TradePosBCD.Rows(i)("TradeQty"))
                        If segment = "MXU" Then
                            .TradePrice = DBNull2Dbl(TradePosBCD.Rows(i)("TrdPrice")) * 10000
                        Else
                            .TradePrice = DBNull2Dbl(TradePosBCD.Rows(i)("TrdPrice")) * 100
                        End If
                        .OrderNo = CLng(TradePosBCD.Rows(i)("OrderNo"))
                        .Ordertime = SecondsFrom1980(TradePosBCD.Rows(i)("Ordertime"))
                        .TradeNo = CLng(TradePosBCD.Rows(i)("TradeNo"))
                        .TerminalID = CLng(TradePosBCD.Rows(i)("TerminalID"))
                        .Expiry = SecondsFrom1980(TradePosBCD.Rows(i)("Expiry"))
                        If TradePosBCD.Columns.IndexOf("DealerID") <> -1 Then
                            .DealerID = TradePosBCD.Rows(i)("DealerID")
                        End If

                        .BranchName = getStrDataIFColExists(TradePosBCD.Rows(i), "BranchName")
                        .FamilyName = getStrDataIFColExists(TradePosBCD.Rows(i), "FamilyName")
                        .ClientName = getStrDataIFColExists(TradePosBCD.Rows(i), "ClientName")
                        If TradePosBCD.Columns.IndexOf("StrikePrice") <> -1 Then
                            .StrikePrice = DBNull2Dbl(TradePosBCD.Rows(i)("StrikePrice")) * 100
                        End If
                        If TradePosBCD.Columns.IndexOf("Tradetime") <> -1 Then
                            .TradeTime = D2N(CType(TradePosBCD.Rows(i)("Tradetime"), Date))
                        End If

                        .CTCLID = getStrDataIFColExists(TradePosBCD.Rows(i), "CTCLId")
                        .CPCode = getStrDataIFColExists(TradePosBCD.Rows(i), "CPCode")

                    End With

                    If (i + 1) Mod (50) = 0 Then
                        If i <> TradePosBCD.Rows.Count - 1 Then
                            oTradePosRes.Pktcount = oTradePosRes.Pktcount - 1
                            SendData2Clients(oTradePosRes, MessageCodes.BanCommTrades, SocketID)
                            ReDim oTradePosRes.TradePos(50 - 1)
                        End If

                    End If

                Next i
                oTradePosRes.Pktcount = 0
                SendData2Clients(oTradePosRes, MessageCodes.BanCommTrades, SocketID)

            Else
                SendErrorMsg(SocketID, oError.Msg, msgcd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Ban Commodities Trades Request", msgcd)
        End Try

    End Sub
    Public Sub ProcessBanCommsummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oClientPosnRequest As ClientPosnRequest
        Dim oError As ClassLibrary.mdlStructure.FuncResponse
        Try


            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType())
            oError = g_oBusLogic.BanCommsummary(oClientPosnRequest)
            If oError.bStatus = True Then
                Dim IlliquidScripData As New DataTable
                Dim oIllScripsResponse As stIlliquidscripsResponse
                Dim i, PktNo As Integer
                IlliquidScripData = oError.oRetObject
                oIllScripsResponse = New stIlliquidscripsResponse
                ReDim oIllScripsResponse.stIllScripData(100 - 1)
                oIllScripsResponse.PktCount = Math.Ceiling(IlliquidScripData.Rows.Count / 100.0)
                For i = 0 To IlliquidScripData.Rows.Count - 1
                    PktNo = i Mod 100
                    With oIllScripsResponse.stIllScripData(PktNo)
                        .ClientCode = CType(IlliquidScripData.Rows(i)("ClientCode"), String)
                        .ScripCode = CType(IlliquidScripData.Rows(i)("ScripCode"), String)
                        .ScripCodeNse = CType(IlliquidScripData.Rows(i)("ScripCodeNse"), String)
                        .SymbolSeries = CType(IlliquidScripData.Rows(i)("SymbolSeries"), String)
                        .Exch = CType(IlliquidScripData.Rows(i)("Exch"), String)
                        .BOD = CLng(IlliquidScripData.Rows(i)("BOD"))
                        .BuyQty = CLng(IlliquidScripData.Rows(i)("BuyQty"))
                        .BuyAvgRate = CLng(CDbl(IlliquidScripData.Rows(i)("BuyPrice")) * 100)
                        .SellQty = CLng(IlliquidScripData.Rows(i)("SellQty"))
                        .SellAvgRate = DBNull2Dbl(IlliquidScripData.Rows(i)("Sellprice")) * 100
                        .NetQty = CLng(IlliquidScripData.Rows(i)("NetQty"))
                        .NetAmt = CLng(CDbl(IlliquidScripData.Rows(i)("NetAmt")) * 100)
                        .ExchQty = CLng(IlliquidScripData.Rows(i)("ExchQty"))
                        .OI = CLng(CLng(IlliquidScripData.Rows(i)("OI")) * 100)
                        .QtyPerC = DBNull2Dbl(IlliquidScripData.Rows(i)("Perc")) * 100
                        .TerminalID = CLng(IlliquidScripData.Rows(i)("TerminalID"))

                    End With
                    If (i + 1) Mod 100 = 0 Then
                        If i <> IlliquidScripData.Rows.Count - 1 Then
                            oIllScripsResponse.PktCount = oIllScripsResponse.PktCount - 1
                            SendData2Clients(oIllScripsResponse, MessageCodes.BanCommSummary, SocketID)
                            ReDim oIllScripsResponse.stIllScripData(100 - 1)
                        End If
                    End If
                Next i
                oIllScripsResponse.PktCount = 0
                SendData2Clients(oIllScripsResponse, MessageCodes.BanCommSummary, SocketID)
            Else
                SendErrorMsg(SocketID, oError.Msg, Msgcd)

            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Request for Trades Difference ", Msgcd)
        End Try
    End Sub
    Public Sub ProcessQueryExecuteRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oError As ClassLibrary.mdlStructure.FuncResponse
        Dim Result As DataTable
        Try

            oError = New ClassLibrary.mdlStructure.FuncResponse
            Dim oADO As ClassLibrary.clsADO
            Dim stQuerySol As New xHawkEyeStructures.mdlStructureSalesMisEVNOBEX.stQuerySolutionNew
            stQuerySol = Bytes2Struct(Bytes2Process, stQuerySol.GetType())
            Dim sSql As String = stQuerySol.Sql
            oADO = New ClassLibrary.clsADO
            Result = New DataTable()
            If sSql.Substring(0, 6).ToUpper = "SELECT" Then
                Result = oADO.GetDataTable(sSql, mdlCommon.g_sConnStr)
            ElseIf sSql.Substring(0, 4).ToUpper = "EXEC" Then
                Result = oADO.GetDataTable(sSql, mdlCommon.g_sConnStr)
            Else
                oADO.ExecuteNonQuery(sSql, mdlCommon.g_sConnStr)
                SendErrorMsg(SocketID, "Done", Msgcd)
            End If
            SendData2Clients(Result, MessageCodes.QueryExecute, SocketID)

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Request for Trades Difference ", Msgcd)
        End Try
    End Sub

    Public Sub ProcessCommTurnOverRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oClientPosnRequest As ClientPosnRequest
        Dim oError As ClassLibrary.mdlStructure.FuncResponse
        Try
            oClientPosnRequest = Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType())
            oError = g_oBusLogic.GetCommTurnOver(oClientPosnRequest)
            If oError.bStatus = True Then
                Dim CommTurnOver As DataTable
                Dim oTradePosRes As TradePositionRes
                Dim i, PktNo As Integer
                CommTurnOver = oError.oRetObject
                oTradePosRes = New TradePositionRes
                ReDim oTradePosRes.TradePos(50 - 1)
                oTradePosRes.Pktcount = Math.Ceiling(CommTurnOver.Rows.Count / 50)

                For i = 0 To CommTurnOver.Rows.Count - 1
                    PktNo = i Mod 50
                    With oTradePosRes.TradePos(PktNo)
                        .ScripCode = CommTurnOver.Rows(i)("Segment").ToString()
                        .TradePrice = DBNull2Dbl(CommTurnOver.Rows(i)("TotalTurnOver")) * 100
                        .TradeNo = CLng(CommTurnOver.Rows(i)("TotalTrades"))
                        .TerminalID = CLng(CommTurnOver.Rows(i)("LastTradeTime"))
                    End With

                    If (i + 1) Mod (50) = 0 Then
                        If i <> CommTurnOver.Rows.Count - 1 Then
                            oTradePosRes.Pktcount = oTradePosRes.Pktcount - 1
                            SendData2Clients(oTradePosRes, MessageCodes.CommTurnOver, SocketID)
                            ReDim oTradePosRes.TradePos(50 - 1)
                        End If
                    End If

                Next i
                oTradePosRes.Pktcount = 0
                SendData2Clients(oTradePosRes, MessageCodes.CommTurnOver, SocketID)

            Else
                SendErrorMsg(SocketID, oError.Msg, Msgcd)
            End If


        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Commodity TurnOver Request", Msgcd)
        End Try
    End Sub

    Public Sub SendSpanStatus(ByVal SocketId As Integer, ByVal msgcd As MessageCodes, Optional sSeg As String = "")
        Try
            If sSeg = "" Then
                ProcessSPANFileDisplay(SocketId, msgcd, "SN")
                ProcessSPANFileDisplay(SocketId, msgcd, "SC")
                ProcessSPANFileDisplay(SocketId, msgcd, "MC")
                ProcessSPANFileDisplay(SocketId, msgcd, "TX")
                ProcessSPANFileDisplay(SocketId, msgcd, "NX")
                ProcessSPANFileDisplay(SocketId, msgcd, "NC")
                ProcessSPANFileDisplay(SocketId, msgcd, "BC")
            Else
                ProcessSPANFileDisplay(SocketId, msgcd, sSeg)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Module
