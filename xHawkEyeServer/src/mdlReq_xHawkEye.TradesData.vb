#Region " Options, Imports "
Option Explicit On
Option Strict On
Option Infer On

Imports xHawkEyeDataLayer
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports ClientServer

#End Region

Partial Module mdlReq_xHawkEye
    Public Sub ProcessTradesDataNew(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim oClientPosnRequest As New ClientPosnRequest

            oClientPosnRequest = CType(Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType), ClientPosnRequest)

            Dim udtResGetTradesData As FuncResponse = g_oBusLogic.GetTradesDataNew(oClientPosnRequest.LoginID.Trim, oClientPosnRequest.Segment, oClientPosnRequest.ScripName, oClientPosnRequest.ClientCode)
            If udtResGetTradesData.bStatus Then
                Dim odtGetTrades As DataTable = New DataTable
                odtGetTrades = CType(udtResGetTradesData.oRetObject, DataTable)
                Dim oTradePosRes As New xHawkEyeStructures.mdlStructures.TradePositionRes
                oTradePosRes.TradePos = New TradePosition(49) {}

                oTradePosRes.Pktcount = CInt(Math.Ceiling(odtGetTrades.Rows.Count / 50))
                Dim i, rowindex As Integer
                For i = 0 To odtGetTrades.Rows.Count - 1
                    rowindex = i Mod 50
                    oTradePosRes.TradePos(rowindex).Branchcode = getStrDataIFColExists(odtGetTrades.Rows(i), "BranchId")
                    oTradePosRes.TradePos(rowindex).ClientCode = getStrDataIFColExists(odtGetTrades.Rows(i), "ClientCode")
                    oTradePosRes.TradePos(rowindex).ScripCode = getStrDataIFColExists(odtGetTrades.Rows(i), "ScripCode")
                    oTradePosRes.TradePos(rowindex).ScripCodeNse = getStrDataIFColExists(odtGetTrades.Rows(i), "ScripCodeNse")
                    oTradePosRes.TradePos(rowindex).Series = getStrDataIFColExists(odtGetTrades.Rows(i), "Series")
                    oTradePosRes.TradePos(rowindex).SymbolSeries = getStrDataIFColExists(odtGetTrades.Rows(i), "SymbolSeries")
                    oTradePosRes.TradePos(rowindex).SellBuy = CStr(odtGetTrades.Rows(i).Item("Buysell"))
                    oTradePosRes.TradePos(rowindex).TradedQty = CLng(odtGetTrades.Rows(i).Item("TradeQty"))
                    oTradePosRes.TradePos(rowindex).TradePrice = CLng(CDbl(odtGetTrades.Rows(i).Item("TrdPrice")) * 100)
                    oTradePosRes.TradePos(rowindex).OrderNo = CLng(odtGetTrades.Rows(i).Item("OrderNo"))
                    oTradePosRes.TradePos(rowindex).Ordertime = ClassLibrary.mdlCommon.D2N(CDate(odtGetTrades.Rows(i).Item("Ordertime")))
                    oTradePosRes.TradePos(rowindex).TradeNo = CLng(odtGetTrades.Rows(i).Item("TradeNo"))
                    oTradePosRes.TradePos(rowindex).TerminalID = CLng(odtGetTrades.Rows(i).Item("TerminalID"))
                    oTradePosRes.TradePos(rowindex).ClientName = getStrDataIFColExists(odtGetTrades.Rows(i), "ClientName")
                    oTradePosRes.TradePos(rowindex).FamilyName = getStrDataIFColExists(odtGetTrades.Rows(i), "FamilyName")
                    oTradePosRes.TradePos(rowindex).BranchName = getStrDataIFColExists(odtGetTrades.Rows(i), "BranchName")
                    oTradePosRes.TradePos(rowindex).StrikePrice = CLng(CDbl(odtGetTrades.Rows(i).Item("StrikePrice")) * 100)
                    If odtGetTrades.Columns.IndexOf("LedBal") <> -1 Then oTradePosRes.TradePos(rowindex).LedBal = CLng(CDbl(odtGetTrades.Rows(i).Item("LedBal")) * 100)
                    If odtGetTrades.Columns.IndexOf("NetMargin") <> -1 Then oTradePosRes.TradePos(rowindex).NetMargin = CLng(CDbl(odtGetTrades.Rows(i).Item("NetMargin")) * 100)
                    If odtGetTrades.Columns.IndexOf("NetCollateral") <> -1 Then oTradePosRes.TradePos(rowindex).NetColl = CLng(CDbl(odtGetTrades.Rows(i).Item("NetCollateral")) * 100)

                    If CStr(odtGetTrades.Rows(i).Item("Expiry")) <> "" Then oTradePosRes.TradePos(rowindex).Expiry = ClassLibrary.mdlCommon.D2N(CDate(odtGetTrades.Rows(i).Item("Expiry")))
                    oTradePosRes.TradePos(rowindex).TradeTime = ClassLibrary.mdlCommon.D2N(CDate(odtGetTrades.Rows(i).Item("Tradetime")))
                    oTradePosRes.TradePos(rowindex).CTCLID = getStrDataIFColExists(odtGetTrades.Rows(i), "CTCLId")
                    oTradePosRes.TradePos(rowindex).CPCode = getStrDataIFColExists(odtGetTrades.Rows(i), "CPCode")
                    If odtGetTrades.Columns.IndexOf("Product") <> -1 Then oTradePosRes.TradePos(rowindex).Product = CStr(odtGetTrades.Rows(i).Item("Product"))
                    If odtGetTrades.Columns.IndexOf("Bonus") <> -1 Then oTradePosRes.TradePos(rowindex).Bonus = CInt(odtGetTrades.Rows(i).Item("Bonus"))
                    If odtGetTrades.Columns.IndexOf("UserID") <> -1 Then oTradePosRes.TradePos(rowindex).UserID = CStr(odtGetTrades.Rows(i).Item("USERID"))
                    If odtGetTrades.Columns.IndexOf("Branch") <> -1 Then oTradePosRes.TradePos(rowindex).Branch = CStr(odtGetTrades.Rows(i).Item("Branch"))
                    If odtGetTrades.Columns.IndexOf("Partner") <> -1 Then oTradePosRes.TradePos(rowindex).Partner = CStr(odtGetTrades.Rows(i).Item("Partner"))
                    If odtGetTrades.Columns.IndexOf("Region") <> -1 Then oTradePosRes.TradePos(rowindex).Region = CStr(odtGetTrades.Rows(i).Item("Region"))
                    If (i + 1) Mod 50 = 0 Then
                        If i <> odtGetTrades.Rows.Count - 1 Then
                            oTradePosRes.Pktcount = oTradePosRes.Pktcount - 1
                            SendData2Clients(oTradePosRes, MessageCodes.TradesDataNew, SocketID)
                            ReDim oTradePosRes.TradePos(49)
                        End If
                    End If
                Next
                oTradePosRes.Pktcount = 0
                SendData2Clients(oTradePosRes, MessageCodes.TradesDataNew, SocketID)
            Else
                SendErrorMsg(SocketID, udtResGetTradesData.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Trades Request", MsgCd)
        End Try
    End Sub
    Public Sub ProcessSLBMTradesData(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Type As String, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim oClientPosnRequest As New ClientPosnRequest

            oClientPosnRequest = CType(Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType), ClientPosnRequest)

            Dim udtResGetTradesData As FuncResponse = g_oBusLogic.GetTradesSLBMData(oClientPosnRequest.LoginID.Trim, Type)
            If udtResGetTradesData.bStatus Then
                Dim odtGetTrades As DataTable = New DataTable
                odtGetTrades = CType(udtResGetTradesData.oRetObject, DataTable)
                Dim oTradePosRes As New xHawkEyeStructures.mdlStructures.TradePositionRes
                oTradePosRes.TradePos = New TradePosition(49) {}

                oTradePosRes.Pktcount = CInt(Math.Ceiling(odtGetTrades.Rows.Count / 50))
                Dim i, rowindex As Integer
                For i = 0 To odtGetTrades.Rows.Count - 1
                    rowindex = i Mod 50
                    oTradePosRes.TradePos(rowindex).Branchcode = getStrDataIFColExists(odtGetTrades.Rows(i), "BranchId")
                    oTradePosRes.TradePos(rowindex).ClientCode = getStrDataIFColExists(odtGetTrades.Rows(i), "ClientCode")
                    oTradePosRes.TradePos(rowindex).ScripCode = getStrDataIFColExists(odtGetTrades.Rows(i), "ScripCode")
                    oTradePosRes.TradePos(rowindex).ScripCodeNse = getStrDataIFColExists(odtGetTrades.Rows(i), "ScripCodeNse")
                    oTradePosRes.TradePos(rowindex).SymbolSeries = getStrDataIFColExists(odtGetTrades.Rows(i), "SymbolSeries")
                    oTradePosRes.TradePos(rowindex).Series = getStrDataIFColExists(odtGetTrades.Rows(i), "Series")
                    oTradePosRes.TradePos(rowindex).Buysell = CShort(odtGetTrades.Rows(i).Item("Buysell"))
                    oTradePosRes.TradePos(rowindex).TradedQty = CLng(odtGetTrades.Rows(i).Item("TradeQty"))
                    oTradePosRes.TradePos(rowindex).TradePrice = CLng(CDbl(odtGetTrades.Rows(i).Item("TrdPrice")) * 100)
                    oTradePosRes.TradePos(rowindex).OrderNo = CLng(odtGetTrades.Rows(i).Item("OrderNo"))
                    oTradePosRes.TradePos(rowindex).Ordertime = ClassLibrary.mdlCommon.D2N(CDate(odtGetTrades.Rows(i).Item("Ordertime")))
                    oTradePosRes.TradePos(rowindex).TradeNo = CLng(odtGetTrades.Rows(i).Item("TradeNo"))
                    oTradePosRes.TradePos(rowindex).TerminalID = CLng(odtGetTrades.Rows(i).Item("TerminalID"))
                    oTradePosRes.TradePos(rowindex).BranchName = getStrDataIFColExists(odtGetTrades.Rows(i), "BranchName")
                    oTradePosRes.TradePos(rowindex).FamilyName = getStrDataIFColExists(odtGetTrades.Rows(i), "FamilyName")
                    oTradePosRes.TradePos(rowindex).ClientName = getStrDataIFColExists(odtGetTrades.Rows(i), "ClientName")
                    oTradePosRes.TradePos(rowindex).StrikePrice = CLng(CDbl(odtGetTrades.Rows(i).Item("StrikePrice")) * 100)
                    If CStr(odtGetTrades.Rows(i).Item("Expiry")) <> "" Then oTradePosRes.TradePos(rowindex).Expiry = ClassLibrary.mdlCommon.D2N(CDate(odtGetTrades.Rows(i).Item("Expiry")))

                    oTradePosRes.TradePos(rowindex).GroupCode = getStrDataIFColExists(odtGetTrades.Rows(i), "GroupCode")
                    oTradePosRes.TradePos(rowindex).TradeTime = ClassLibrary.mdlCommon.D2N(CDate(odtGetTrades.Rows(i).Item("Tradetime")))
                    oTradePosRes.TradePos(rowindex).CTCLID = getStrDataIFColExists(odtGetTrades.Rows(i), "CTCLId")
                    oTradePosRes.TradePos(rowindex).CPCode = getStrDataIFColExists(odtGetTrades.Rows(i), "CPCode")
                    oTradePosRes.TradePos(rowindex).DealerID = getStrDataIFColExists(odtGetTrades.Rows(i), "DealerID")

                    If (i + 1) Mod 50 = 0 Then
                        If i <> odtGetTrades.Rows.Count - 1 Then
                            oTradePosRes.Pktcount = oTradePosRes.Pktcount - 1
                            SendData2Clients(oTradePosRes, MessageCodes.TradesSLBM, SocketID)
                            ReDim oTradePosRes.TradePos(49)
                        End If
                    End If
                Next
                oTradePosRes.Pktcount = 0
                SendData2Clients(oTradePosRes, MessageCodes.TradesSLBM, SocketID)
            Else
                SendErrorMsg(SocketID, udtResGetTradesData.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Trades Request", MsgCd)
        End Try
    End Sub

    Public Sub ProcessDealerTradesData(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim oClientPosnRequest As New stEVNOBEXDataRequest

            oClientPosnRequest = CType(Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType), stEVNOBEXDataRequest)

            Dim udtResGetTradesData As FuncResponse = g_oBusLogic.GetDealerTradesData(oClientPosnRequest.LoginID.Trim, oClientPosnRequest.FilterType)
            If udtResGetTradesData.bStatus Then
                Dim odtGetTrades As DataTable = New DataTable
                odtGetTrades = CType(udtResGetTradesData.oRetObject, DataTable)
                Dim oTradePosRes As New xHawkEyeStructures.mdlStructures.TradePositionRes
                oTradePosRes.TradePos = New TradePosition(49) {}

                oTradePosRes.Pktcount = CInt(Math.Ceiling(odtGetTrades.Rows.Count / 50))
                Dim i, rowindex As Integer
                For i = 0 To odtGetTrades.Rows.Count - 1
                    rowindex = i Mod 50
                    oTradePosRes.TradePos(rowindex).Branchcode = CStr(odtGetTrades.Rows(i).Item("BranchId"))
                    oTradePosRes.TradePos(rowindex).ClientCode = CStr(odtGetTrades.Rows(i).Item("ClientCode"))
                    oTradePosRes.TradePos(rowindex).ScripCode = CStr(odtGetTrades.Rows(i).Item("ScripCode"))
                    oTradePosRes.TradePos(rowindex).ScripCodeNse = CStr(odtGetTrades.Rows(i).Item("ScripCodeNse"))
                    oTradePosRes.TradePos(rowindex).SymbolSeries = CStr(odtGetTrades.Rows(i).Item("SymbolSeries"))
                    oTradePosRes.TradePos(rowindex).Series = CStr(odtGetTrades.Rows(i).Item("Series"))
                    oTradePosRes.TradePos(rowindex).Buysell = CShort(odtGetTrades.Rows(i).Item("Buysell"))
                    oTradePosRes.TradePos(rowindex).TradedQty = CLng(odtGetTrades.Rows(i).Item("TradeQty"))
                    oTradePosRes.TradePos(rowindex).TradePrice = CLng(CDbl(odtGetTrades.Rows(i).Item("TrdPrice")) * 100)
                    oTradePosRes.TradePos(rowindex).OrderNo = CLng(odtGetTrades.Rows(i).Item("OrderNo"))
                    oTradePosRes.TradePos(rowindex).Ordertime = ClassLibrary.mdlCommon.D2N(CDate(odtGetTrades.Rows(i).Item("Ordertime")))
                    oTradePosRes.TradePos(rowindex).TradeNo = CLng(odtGetTrades.Rows(i).Item("TradeNo"))
                    oTradePosRes.TradePos(rowindex).TerminalID = CLng(odtGetTrades.Rows(i).Item("TerminalID"))
                    oTradePosRes.TradePos(rowindex).BranchName = getStrDataIFColExists(odtGetTrades.Rows(i), "BranchName")
                    oTradePosRes.TradePos(rowindex).FamilyName = getStrDataIFColExists(odtGetTrades.Rows(i), "FamilyName")
                    oTradePosRes.TradePos(rowindex).ClientName = getStrDataIFColExists(odtGetTrades.Rows(i), "ClientName")
                    oTradePosRes.TradePos(rowindex).StrikePrice = CLng(CDbl(odtGetTrades.Rows(i).Item("StrikePrice")) * 100)
                    If CStr(odtGetTrades.Rows(i).Item("Expiry")) <> "" Then oTradePosRes.TradePos(rowindex).Expiry = ClassLibrary.mdlCommon.D2N(CDate(odtGetTrades.Rows(i).Item("Expiry")))
                    oTradePosRes.TradePos(rowindex).TradeTime = ClassLibrary.mdlCommon.D2N(CDate(odtGetTrades.Rows(i).Item("Tradetime")))
                    oTradePosRes.TradePos(rowindex).CTCLID = getStrDataIFColExists(odtGetTrades.Rows(i), "CTCLId")
                    oTradePosRes.TradePos(rowindex).CPCode = getStrDataIFColExists(odtGetTrades.Rows(i), "CPCode")
                    oTradePosRes.TradePos(rowindex).DealerID = getStrDataIFColExists(odtGetTrades.Rows(i), "DealerID")
                    oTradePosRes.TradePos(rowindex).ICEXOrderNo = CType(odtGetTrades.Rows(i).Item("Segment"), String)

                    If (i + 1) Mod 50 = 0 Then
                        If i <> odtGetTrades.Rows.Count - 1 Then
                            oTradePosRes.Pktcount = oTradePosRes.Pktcount - 1
                            SendData2Clients(oTradePosRes, MessageCodes.DealerTradeDetails, SocketID)
                            ReDim oTradePosRes.TradePos(49)
                        End If
                    End If
                Next
                oTradePosRes.Pktcount = 0
                SendData2Clients(oTradePosRes, MessageCodes.DealerTradeDetails, SocketID)
            Else
                SendErrorMsg(SocketID, udtResGetTradesData.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Dealer Trades Request", MsgCd)
        End Try
    End Sub

    Public Sub ProcessCommRMSReportData(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim oClientPosnRequest As New stEVNOBEXDataRequest

            oClientPosnRequest = CType(Bytes2Struct(Bytes2Process, oClientPosnRequest.GetType), stEVNOBEXDataRequest)

            Dim udtResGetTradesData As FuncResponse = g_oBusLogic.GetCommRMSReportData(oClientPosnRequest.LoginID.Trim, oClientPosnRequest.FilterType, oClientPosnRequest.TradedToday)
            If udtResGetTradesData.bStatus Then
                Dim odtGetTrades As DataTable = New DataTable
                odtGetTrades = CType(udtResGetTradesData.oRetObject, DataTable)
                Dim oTradePosRes As New xHawkEyeStructures.mdlStructures.TradePositionRes
                oTradePosRes.TradePos = New TradePosition(49) {}

                oTradePosRes.Pktcount = CInt(Math.Ceiling(odtGetTrades.Rows.Count / 50))
                Dim i, rowindex As Integer
                For i = 0 To odtGetTrades.Rows.Count - 1
                    rowindex = i Mod 50
                    oTradePosRes.TradePos(rowindex).Branchcode = CType(odtGetTrades.Rows(i).Item("BranchId"), String)

                    oTradePosRes.TradePos(rowindex).BranchName = CType(odtGetTrades.Rows(i).Item("GroupCode"), String)
                    oTradePosRes.TradePos(rowindex).FamilyName = CType(odtGetTrades.Rows(i).Item("FamilyCode"), String)
                    oTradePosRes.TradePos(rowindex).ClientCode = CType(odtGetTrades.Rows(i).Item("ClientCode"), String)
                    oTradePosRes.TradePos(rowindex).ClientName = CType(odtGetTrades.Rows(i).Item("ClientName"), String)

                    oTradePosRes.TradePos(rowindex).LedBal = CLng(CDbl(odtGetTrades.Rows(i).Item("LedBal")) * 100)
                    oTradePosRes.TradePos(rowindex).UnClear = CLng(CDbl(odtGetTrades.Rows(i).Item("UnClear")) * 100)
                    oTradePosRes.TradePos(rowindex).SharesColl = CLng(CDbl(odtGetTrades.Rows(i).Item("SharesColl")) * 100)
                    oTradePosRes.TradePos(rowindex).CommMgn = CLng(CDbl(odtGetTrades.Rows(i).Item("CommMgn")) * 100)
                    oTradePosRes.TradePos(rowindex).MTM = CLng(CDbl(odtGetTrades.Rows(i).Item("MTM")) * 100)
                    oTradePosRes.TradePos(rowindex).Debit = CLng(CDbl(odtGetTrades.Rows(i).Item("Debit")) * 100)
                    oTradePosRes.TradePos(rowindex).RMSPerc = CLng(CDbl(odtGetTrades.Rows(i).Item("RMSPerc")) * 100)
                    oTradePosRes.TradePos(rowindex).ShortFall = CLng(CDbl(odtGetTrades.Rows(i).Item("ShortFall")) * 100)

                    If (i + 1) Mod 50 = 0 Then
                        If i <> odtGetTrades.Rows.Count - 1 Then
                            oTradePosRes.Pktcount = oTradePosRes.Pktcount - 1
                            SendData2Clients(oTradePosRes, MessageCodes.CommRMSReport, SocketID)
                            ReDim oTradePosRes.TradePos(49)
                        End If
                    End If
                Next
                oTradePosRes.Pktcount = 0
                SendData2Clients(oTradePosRes, MessageCodes.CommRMSReport, SocketID)
            Else
                SendErrorMsg(SocketID, udtResGetTradesData.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Commodity RMS Request", MsgCd)
        End Try
    End Sub
    Public Sub ProcessDealerTradesUpdateData(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim oTradeUpdationReq As New TradeUpdationRes

            oTradeUpdationReq = CType(Bytes2Struct(Bytes2Process, oTradeUpdationReq.GetType), TradeUpdationRes)
            Dim i As Integer
            For i = 0 To TradeUpdationRes.cNoOfRecs - 1
                If oTradeUpdationReq.TradePos(i).DealerID <> "" Then
                    Dim udtResGetTradesData As FuncResponse = g_oBusLogic.GetTradesDataUpdate(oTradeUpdationReq.TradePos(i).OrdTrdNo.Trim, oTradeUpdationReq.TradePos(i).Segment.Trim, oTradeUpdationReq.TradePos(i).DealerID.Trim, oTradeUpdationReq.TradePos(i).LoginId.Trim)
                    If Not udtResGetTradesData.bStatus Then
                        SendErrorMsg(SocketID, udtResGetTradesData.Msg, MsgCd)
                        Exit Sub
                    End If
                End If
            Next
            If oTradeUpdationReq.SendComp Then
                SendData2Clients(oTradeUpdationReq, MessageCodes.DealerTradeDetailsUpdate, SocketID)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Dealer Trades Request", MsgCd)
        End Try
    End Sub
    Public Sub ProcessDealerTradesUpdateDataNew(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim oTradeUpdationReq As New TradeUpdationRes

            oTradeUpdationReq = CType(Bytes2Struct(Bytes2Process, oTradeUpdationReq.GetType), TradeUpdationRes)
            Dim i As Integer
            For i = 0 To TradeUpdationRes.cNoOfRecs - 1
                If oTradeUpdationReq.TradePos(i).DealerID <> "" Then
                    Dim udtResGetTradesData As FuncResponse = g_oBusLogic.GetTradesDataUpdateNew(oTradeUpdationReq.TradePos(i).ClientName.Trim, oTradeUpdationReq.TradePos(i).DealerID.Trim, oTradeUpdationReq.TradePos(i).SalesPersonName.Trim)
                    If Not udtResGetTradesData.bStatus Then
                        SendErrorMsg(SocketID, udtResGetTradesData.Msg, MsgCd)
                        Exit Sub
                    End If
                End If
            Next
            If oTradeUpdationReq.SendComp Then
                SendData2Clients(oTradeUpdationReq, MessageCodes.DealerTradeDetailsUpdateNew, SocketID)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Dealer Trades Request", MsgCd)
        End Try
    End Sub

End Module
