Option Strict Off
Option Explicit On
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlCommon
Imports ClassLibrary.mdlCommon 'This is for Writing Error Log
Imports xHawkEyeDataLayer.mdlCommon
Imports System.Security.Cryptography
Imports RMS


Partial Module mdlReq_xHawkEye

    Private ReadOnly m_oBranchIDLock As New Object()

    '******************************Client Wise Scrip wise Var Margin***********************************************

    Private Function PopulateStructfromDr_ClientWiseScripWiseVaRMgn(ByVal dr As DataRow) As stClientWiseScripWiseVarMgn
        Dim stClientWiseScripWiseVaRMgn As New stClientWiseScripWiseVarMgn()
        Try

            If (dr.Table.Columns.IndexOf("BranchCode") <> -1) Then stClientWiseScripWiseVaRMgn.BranchCode = CType(dr.Item("BranchCode"), String)
            If (dr.Table.Columns.IndexOf("ClientCode") <> -1) Then stClientWiseScripWiseVaRMgn.ClientCode = CType(dr.Item("ClientCode"), String)
            If (dr.Table.Columns.IndexOf("ZoneCode") <> -1) Then stClientWiseScripWiseVaRMgn.ZoneCode = CType(dr.Item("ZoneCode"), String)
            If (dr.Table.Columns.IndexOf("ClientType") <> -1) Then stClientWiseScripWiseVaRMgn.ClientType = CType(dr.Item("ClientType"), String)
            If (dr.Table.Columns.IndexOf("ScripCode") <> -1) Then stClientWiseScripWiseVaRMgn.ScripCode = CType(dr.Item("ScripCode"), String)
            If (dr.Table.Columns.IndexOf("Symbol") <> -1) Then stClientWiseScripWiseVaRMgn.Symbol = CType(dr.Item("Symbol"), String)
            If (dr.Table.Columns.IndexOf("VarPerc") <> -1) Then stClientWiseScripWiseVaRMgn.VarPerc = CType(dr.Item("VarPerc"), Double) * 100
            If (dr.Table.Columns.IndexOf("BuyValue") <> -1) Then stClientWiseScripWiseVaRMgn.BuyValue = CType(dr.Item("BuyValue"), Double) * 100
            If (dr.Table.Columns.IndexOf("SellValue") <> -1) Then stClientWiseScripWiseVaRMgn.SellValue = CType(dr.Item("SellValue"), Double) * 100
            If (dr.Table.Columns.IndexOf("TotValue") <> -1) Then stClientWiseScripWiseVaRMgn.TotValue = CType(dr.Item("TotValue"), Double) * 100

        Catch ex As Exception
            ErrorLog(ex)
            Throw
        End Try
        Return stClientWiseScripWiseVaRMgn
    End Function

    Public Sub ProcessClientWiseScripWiseVaRMgn(ByVal BytesRecd() As Byte, ByVal iSocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim udtReq As New ClientPosnRequest
            udtReq = CType(Bytes2Struct(BytesRecd, udtReq.GetType), ClientPosnRequest)
            Dim objData As FuncResponse = g_oBusLogic.GetClientWiseScripWiseVarMgn(udtReq)
            Dim dtData As DataTable = CType(objData.oRetObject, DataTable)
            Dim RecCount As Int16 = 100
            Dim udtResp As New stClientWiseScripWiseVarMgnResp()
            ReDim udtResp.Data(RecCount - 1)
            udtResp.SendComp = False
            udtResp.Recs = RecCount
            If objData.bStatus Then
                If (dtData IsNot Nothing AndAlso dtData.Rows.Count > 0) Then
                    Dim dr As DataRow
                    '**** Sending 100 REcords in 1 Packet
                    Dim iCount As Integer = 0
                    For i As Integer = 0 To dtData.Rows.Count - 1
                        dr = dtData.Rows(i)
                        udtResp.Data(iCount) = PopulateStructfromDr_ClientWiseScripWiseVaRMgn(dr)
                        iCount += 1
                        If (iCount = RecCount) Then
                            udtResp.SendComp = dtData.Rows.Count = (i + 1)
                            SendMsg2Client(iSocketID, Struct2Bytes(udtResp), MsgCd)
                            iCount = 0
                            ReDim udtResp.Data(RecCount - 1)
                        End If
                    Next
                    If iCount > 0 Then
                        udtResp.SendComp = True
                        udtResp.Recs = CShort(iCount)
                        SendMsg2Client(iSocketID, Struct2Bytes(udtResp), MsgCd)
                    End If
                Else
                    udtResp.Data(0).ClientCode = "" : udtResp.SendComp = True
                    SendMsg2Client(iSocketID, Struct2Bytes(udtResp), MsgCd)
                End If
            Else
                SendDBError(MsgCd, iSocketID)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendExcepError(MsgCd, iSocketID)
        End Try
    End Sub
    '******************************Client wise Scrip wise Var margin Cmpleted***********************************************

    '*********************************Client Exposure Report Started*********************************************************
    Public Sub ProcessClientExposureReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes) 'Process Client Exposure Report
        Try
            Dim objResponse As New FuncResponse
            Try
                Dim ClientExpRepRequest As New ClientPosnRequest()
                ClientExpRepRequest = CType(Bytes2Struct(Bytes2Process, ClientExpRepRequest.GetType), ClientPosnRequest)
                objResponse = g_oBusLogic.GetClientExposureReport(ClientExpRepRequest)
                Dim ClientExpRepdata As New DataTable
                If objResponse.bStatus Then
                    Dim dtClientExpRep As New DataTable
                    dtClientExpRep = CType(objResponse.oRetObject, DataTable)
                    Dim stClientExpRepres As New stClientExposureReportResponse
                    ReDim stClientExpRepres.stData(99)
                    stClientExpRepres.Pktcount = CInt(Math.Ceiling(dtClientExpRep.Rows.Count / 100))

                    For i = 0 To dtClientExpRep.Rows.Count - 1
                        Dim j As Integer = i Mod 100
                        With stClientExpRepres.stData(j)
                            If dtClientExpRep.Columns.IndexOf("ZoneCode") <> -1 Then .ZoneCode = CType(dtClientExpRep.Rows(i).Item("ZoneCode"), String)
                            If dtClientExpRep.Columns.IndexOf("BranchCode") <> -1 Then .BranchCode = CType(dtClientExpRep.Rows(i).Item("BranchCode"), String)
                            If dtClientExpRep.Columns.IndexOf("ClientCode") <> -1 Then .ClientCode = CType(dtClientExpRep.Rows(i).Item("ClientCode"), String)
                            If dtClientExpRep.Columns.IndexOf("ClientName") <> -1 Then .ClientName = CType(dtClientExpRep.Rows(i).Item("ClientName"), String)
                            If dtClientExpRep.Columns.IndexOf("ClientType") <> -1 Then .ClientType = CType(dtClientExpRep.Rows(i).Item("ClientType"), String)
                            If dtClientExpRep.Columns.IndexOf("RealTimeLedgerBal") <> -1 Then .RealTimeLedgerBal = CType(dtClientExpRep.Rows(i).Item("RealTimeLedgerBal"), Double) * 100
                            If dtClientExpRep.Columns.IndexOf("StockVal1AHC") <> -1 Then .StockVal1AHC = CType(dtClientExpRep.Rows(i).Item("StockVal1AHC"), Double) * 100
                            If dtClientExpRep.Columns.IndexOf("BalanceDebit") <> -1 Then .BalanceDebit = CType(dtClientExpRep.Rows(i).Item("BalanceDebit"), Double) * 100
                            If dtClientExpRep.Columns.IndexOf("StockVal2AHC") <> -1 Then .StockVal2AHC = CType(dtClientExpRep.Rows(i).Item("StockVal2AHC"), Double) * 100
                            If dtClientExpRep.Columns.IndexOf("ExposureVal") <> -1 Then .ExposureVal = CType(dtClientExpRep.Rows(i).Item("ExposureVal"), Double) * 100
                            If dtClientExpRep.Columns.IndexOf("CoverValBHC") <> -1 Then .CoverValBHC = CType(dtClientExpRep.Rows(i).Item("CoverValBHC"), Double) * 100
                            If dtClientExpRep.Columns.IndexOf("CoverBHCPerc") <> -1 Then .CoverBHCPerc = CType(dtClientExpRep.Rows(i).Item("CoverBHCPerc"), Double) * 100
                            If dtClientExpRep.Columns.IndexOf("CoverValAHC") <> -1 Then .CoverValAHC = CType(dtClientExpRep.Rows(i).Item("CoverValAHC"), Double) * 100
                            If dtClientExpRep.Columns.IndexOf("CoverAHCPerc") <> -1 Then .CoverAHCPerc = CType(dtClientExpRep.Rows(i).Item("CoverAHCPerc"), Double) * 100
                            If dtClientExpRep.Columns.IndexOf("ScripCount") <> -1 Then .ScripCnt = CType(dtClientExpRep.Rows(i).Item("ScripCount"), Double) * 100
                            If dtClientExpRep.Columns.IndexOf("Remarks") <> -1 Then .Remarks = CType(dtClientExpRep.Rows(i).Item("Remarks"), String).Trim
                        End With


                        '** Responding 100 records in 1 packet
                        If (i + 1) Mod 100 = 0 Then
                            If i <> dtClientExpRep.Rows.Count - 1 Then
                                stClientExpRepres.Pktcount = stClientExpRepres.Pktcount - 1
                                SendData2Clients(stClientExpRepres, MessageCodes.ClientExposureReport, SocketID)
                                stClientExpRepres.stData = New stClientExposureReport(99) {}
                            End If
                        End If
                    Next i
                    stClientExpRepres.Pktcount = 0
                    SendData2Clients(stClientExpRepres, MessageCodes.ClientExposureReport, SocketID)
                Else
                    SendErrorMsg(SocketID, objResponse.Msg, MsgCd)
                End If
            Catch ex As Exception
                ErrorLog(ex)
                SendErrorMsg(SocketID, "Unable to Process Client Exposure Report", MsgCd)
            End Try
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    '*********************************Client Exposure Report Completed*********************************************************

    Public Sub ProcessControlStatement(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes) 'Process Control Statement
        Dim objResponse As New FuncResponse
        Try
            Dim ControlStatementRequest As New ClientPosnRequest()
            ControlStatementRequest = CType(Bytes2Struct(Bytes2Process, ControlStatementRequest.GetType), ClientPosnRequest)
            objResponse = g_oBusLogic.GetControlStatement(ControlStatementRequest)
            Dim ControlStatementdata As New DataTable
            If objResponse.bStatus Then
                Dim dtControlStatement As New DataTable
                dtControlStatement = CType(objResponse.oRetObject, DataTable)
                Dim stControlStatementResp As New stControlStatementResponse
                ReDim stControlStatementResp.stControlStatement(49)
                stControlStatementResp.Pktcount = CInt(Math.Ceiling(dtControlStatement.Rows.Count / 50))
                For i = 0 To dtControlStatement.Rows.Count - 1
                    Dim j As Integer = i Mod 50
                    If ControlStatementRequest.Segment = "Equity" Then
                        With stControlStatementResp.stControlStatement(j)
                            .AccountCode = dtControlStatement.Rows(i).Item("AccountCode")
                            .AccountName = dtControlStatement.Rows(i).Item("AccountName")
                            .BenStocks = dtControlStatement.Rows(i).Item("BenStocks")
                            .BSEDrCr = dtControlStatement.Rows(i).Item("BSEDrCr")
                            .NSEDrCr = dtControlStatement.Rows(i).Item("NSEDrCr")
                            .NSECDrCr = dtControlStatement.Rows(i).Item("NSECDrCr")
                            .NSEFDrCr = dtControlStatement.Rows(i).Item("NSEFDrCr")
                            .MarginAC = dtControlStatement.Rows(i).Item("MarginAc")
                            .OtherDrCr = dtControlStatement.Rows(i).Item("OthersDrCr")
                            .OverallDrCr = dtControlStatement.Rows(i).Item("OverallDrCr")
                            .Colletral = dtControlStatement.Rows(i).Item("Collaterals")
                            .PoaStocks = dtControlStatement.Rows(i).Item("PoaStocks")
                            .SpanReq = dtControlStatement.Rows(i).Item("SpanReq")
                            .FinalDrCr = dtControlStatement.Rows(i).Item("FinalDrCr")
                        End With
                    ElseIf ControlStatementRequest.Segment = "Comm" Then
                        With stControlStatementResp.stControlStatement(j)
                            .AccountCode = dtControlStatement.Rows(i).Item("AccountCode")
                            .AccountName = dtControlStatement.Rows(i).Item("AccountName")
                            .BenStocks = dtControlStatement.Rows(i).Item("BenStocks")
                            .BSEDrCr = dtControlStatement.Rows(i).Item("BSEDrCr")
                            .MCXDrCr = dtControlStatement.Rows(i).Item("MCXDrCr")
                            .NCDXDrCr = dtControlStatement.Rows(i).Item("NCDXDrCr")
                            .DGCXDrCr = dtControlStatement.Rows(i).Item("DGCXDrCr")
                            .MarginAC = dtControlStatement.Rows(i).Item("MarginAc")
                            .OtherDrCr = dtControlStatement.Rows(i).Item("OthersDrCr")
                            .OverallDrCr = dtControlStatement.Rows(i).Item("OverallDrCr")
                            .FinalDrCr = dtControlStatement.Rows(i).Item("FinalDrCr")
                            .Colletral = dtControlStatement.Rows(i).Item("Collaterals")
                            .PoaStocks = dtControlStatement.Rows(i).Item("PoaStocks")
                            .SpanReq = dtControlStatement.Rows(i).Item("SpanReq")
                        End With
                    End If
                    '** Responding 50 records in 1 packet
                    If (i + 1) Mod 50 = 0 Then
                        If i <> dtControlStatement.Rows.Count - 1 Then
                            stControlStatementResp.Pktcount = stControlStatementResp.Pktcount - 1
                            If ControlStatementRequest.Segment = "Equity" Then
                                SendData2Clients(stControlStatementResp, MessageCodes.ControlStateEqty, SocketID)
                            ElseIf ControlStatementRequest.Segment = "Comm" Then
                                SendData2Clients(stControlStatementResp, MessageCodes.ControlStateComm, SocketID)
                            End If
                            stControlStatementResp.stControlStatement = New stControlStatementData(49) {}
                        End If
                    End If
                Next i
                stControlStatementResp.Pktcount = 0
                If ControlStatementRequest.Segment = "Equity" Then
                    SendData2Clients(stControlStatementResp, MessageCodes.ControlStateEqty, SocketID)
                ElseIf ControlStatementRequest.Segment = "Comm" Then
                    SendData2Clients(stControlStatementResp, MessageCodes.ControlStateComm, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, objResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Control Statement", MsgCd)
        End Try
    End Sub
    Public Sub ProcessGetBranchIds(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As MessageCodes) 'Process Get EntityIds
        Dim DtPos As DataTable
        Dim udtResp As HeirarchyDataRes
        Dim objResponse As FuncResponse
        Dim bStatus As Boolean
        Try
            Dim udtReq As New ClientPosnRequest
            udtReq = CType(Bytes2Struct(Bytes2Process, udtReq.GetType), ClientPosnRequest)
            SyncLock m_oBranchIDLock
                If IsNothing(g_dtBranchID) OrElse g_dtBranchID.Rows.Count = 0 Then
                    objResponse = g_oBusLogic.GetBranchIds()
                    g_dtBranchID = CType(objResponse.oRetObject, DataTable)
                End If
                DtPos = New DataView(g_dtBranchID, getLineageQry(udtReq.LoginID), "", DataViewRowState.CurrentRows).ToTable
            End SyncLock
            udtResp = New HeirarchyDataRes
            ReDim udtResp.Data(99)
            udtResp.PktCount = CInt(Math.Ceiling(DtPos.Rows.Count / 100))
            For i As Integer = 0 To DtPos.Rows.Count - 1
                Dim j As Integer = i Mod 100
                Dim dr As DataRow
                dr = DtPos.Rows(i)
                With udtResp.Data(j)
                    .EntityID = CStr(dr("EntityId"))
                    .EntityName = CStr(dr("EntityName"))
                    .ParentID = CStr(dr("ParentId"))
                    .BusinessType = CStr(dr("BusinessType"))
                    .Lineage = CStr(dr("Lineage"))
                End With
                If (i + 1) Mod 100 = 0 AndAlso i <> 0 Then
                    If Not i = DtPos.Rows.Count - 1 Then
                        udtResp.PktCount = udtResp.PktCount - 1
                        SendData2Clients(udtResp, MessageCodes.GetBranchID, iSocketId)
                        ReDim udtResp.Data(99)
                    End If
                End If
            Next i
            udtResp.PktCount = 0
            SendData2Clients(udtResp, MessageCodes.GetBranchID, iSocketId)
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to GetEntityIds", MsgCd)
        End Try
    End Sub

End Module
