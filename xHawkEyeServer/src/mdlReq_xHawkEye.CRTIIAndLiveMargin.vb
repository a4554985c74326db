' Handles socket requests for client position reports and margin data. Each handler turns the raw
' request bytes into a structure, asks g_oBusLogic for the data, and streams the result back to
' the same SocketID; on failure it logs and sends an error under the caller's message code.
' Position handlers pack DataTable rows into 30-row packets whose Pktcount counts down to 0 on the
' last one. Margin-file handlers compress a DataTable and send it as numbered 10000-byte FileData
' chunks. Live-margin handlers send 50-row summary packets, always finishing with one whose
' PktCount is 0. Option Strict Off lets Math.Ceiling's Double and oRetObject's Object be assigned
' to Integer and DataTable without casts.
Option Strict Off
Option Explicit On

Imports ClassLibrary.mdlStructure
Imports PointerStructures.Enumerations
Imports xHawkEyeDataLayer.DBDriverNew
Imports xHawkEyeDataLayer
Imports xHawkEyeStructures.mdlStructures
Imports ClientServer.mdlCommon
Imports ClientServer.mdlCustom
Imports ClassLibrary.mdlCommon

Partial Module mdlReq_xHawkEye
	''' <summary>
	''' Answers an NCDEX commodity position request by sending the client's rows in
	''' ClientPositionRes packets. ConvertDtSttoStru writes each row into slot j of the current
	''' packet.
	''' </summary>
	Public Sub ProcessCRTNCDEXCommRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Segment As String, ByVal IsBOD As Boolean, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
		Dim gReq As FuncResponse = New FuncResponse
		Try
			Dim stReq As ClientPosnRequest = New ClientPosnRequest
			' The New instance only supplies the target type to Bytes2Struct; the deserialized
			' structure replaces it.
			stReq = CType(Bytes2Struct(Bytes2Process, stReq.GetType()), ClientPosnRequest)

			gReq = g_oBusLogic.getClientPositionNCDEXComm(stReq.ClientCode.Trim, stReq.LoginID.Trim, Segment, IsBOD)
			UpdateGrid(SocketID, "NCDDEX Commodity Posn Req For " & stReq.ClientCode.Trim, "", "", "")
			If gReq.bStatus Then
				Dim stClientDetails As stClientDetails = CType(gReq.oRetObject, stClientDetails)
				Dim blnBalanceRemaining As Boolean = False
				Dim RemPKtCount As Integer
				Dim stClientPosnResp As stClientPositionResponse
				' Packets needed at 30 rows each. For 65 rows this gives 3, and the packets go out
				' with Pktcount 2, 1 and 0, so the client can tell the last one by its 0.
				RemPKtCount = Math.Ceiling(stClientDetails.dtClientData.Rows.Count / 30)
				stClientPosnResp = New stClientPositionResponse
				stClientPosnResp.Pktcount = RemPKtCount
				' Upper bound 29 gives 30 slots, matching the divisor of 30 above.
				stClientPosnResp.stClientPosnRespData = New stClientPosnData(29) {}
				stClientPosnResp.LedgerBalance = stClientDetails.LedgerBal
				Dim dt As DataTable = stClientDetails.dtClientData
				Dim j As Integer = 0

				For k As Integer = 0 To dt.Rows.Count - 1
					' Slot 29 is the last one, so this row completes the packet. The count is
					' decremented and the packet sent before the row is lost when the array is
					' replaced.
					If j = 29 Then
						blnBalanceRemaining = False
						RemPKtCount -= 1
						stClientPosnResp.Pktcount = RemPKtCount
						ConvertDtSttoStru(stClientPosnResp, dt.Rows(k), j, False)
						SendData2Clients(stClientPosnResp, MessageCodes.ClientPositionRes, SocketID)
						' A fresh array stops rows from the previous packet reappearing in a
						' shorter final packet. LedgerBalance is not reset, so every packet
						' carries it.
						stClientPosnResp.stClientPosnRespData = New stClientPosnData(29) {}
						j = 0
					Else
						blnBalanceRemaining = True
						ConvertDtSttoStru(stClientPosnResp, dt.Rows(k), j, False)
						j += 1
					End If
				Next

				' Only a partly filled packet is still unsent here. With 60 rows both packets went
				' out in the loop, and the flag was cleared by the second. With no rows nothing at
				' all is sent.
				If blnBalanceRemaining = True Then
					RemPKtCount -= 1
					stClientPosnResp.Pktcount = RemPKtCount
					SendData2Clients(stClientPosnResp, MessageCodes.ClientPositionRes, SocketID)
				End If
			Else
				SendErrorMsg(SocketID, gReq.Msg, MsgCd)
			End If
		Catch ex As Exception
			ErrorLog(ex)
			' If the exception occurs before the business call returns, the message comes from the
			' FuncResponse created at the top of the method.
			SendErrorMsg(SocketID, gReq.Msg, MsgCd)
		End Try
	End Sub

	''' <summary>
	''' Same paging as the NCDEX handler, but rows go through ConvertDtSttoStruBSE and the request
	''' structure is passed whole to getClientPositionII.
	''' </summary>
	Public Sub ProcessCRTIIRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
		Dim gReq As FuncResponse = New FuncResponse
		Try
			Dim stReq As ClientPosnRequest = New ClientPosnRequest
			stReq = CType(Bytes2Struct(Bytes2Process, stReq.GetType()), ClientPosnRequest)

			gReq = g_oBusLogic.getClientPositionII(stReq)
			UpdateGrid(SocketID, "Cash Posn II Req For " & stReq.ClientCode.Trim, "", "", "")
			If gReq.bStatus Then
				Dim stClientDetails As stClientDetails = CType(gReq.oRetObject, stClientDetails)
				Dim blnBalanceRemaining As Boolean = False
				Dim RemPKtCount As Integer
				Dim stClientPosnResp As stClientPositionResponse
				RemPKtCount = Math.Ceiling(stClientDetails.dtClientData.Rows.Count / 30)
				stClientPosnResp = New stClientPositionResponse
				stClientPosnResp.Pktcount = RemPKtCount
				stClientPosnResp.stClientPosnRespData = New stClientPosnData(29) {}
				stClientPosnResp.LedgerBalance = stClientDetails.LedgerBal
				Dim dt As DataTable = stClientDetails.dtClientData
				Dim j As Integer = 0

				For k As Integer = 0 To dt.Rows.Count - 1
					If j = 29 Then
						blnBalanceRemaining = False
						RemPKtCount -= 1
						stClientPosnResp.Pktcount = RemPKtCount
						ConvertDtSttoStruBSE(stClientPosnResp, dt.Rows(k), j, False)
						' The reply code follows the caller's code. CashPositionIIRes is echoed
						' back, and any other code gets ClientPositionIIRes. The same choice is
						' repeated for the final packet.
						If Msgcd = MessageCodes.CashPositionIIRes Then
							SendData2Clients(stClientPosnResp, MessageCodes.CashPositionIIRes, SocketID)
						Else
							SendData2Clients(stClientPosnResp, MessageCodes.ClientPositionIIRes, SocketID)
						End If

						stClientPosnResp.stClientPosnRespData = New stClientPosnData(29) {}
						j = 0
					Else
						blnBalanceRemaining = True
						ConvertDtSttoStruBSE(stClientPosnResp, dt.Rows(k), j, False)
						j += 1
					End If
				Next

				If blnBalanceRemaining = True Then
					RemPKtCount -= 1
					stClientPosnResp.Pktcount = RemPKtCount
					If Msgcd = MessageCodes.CashPositionIIRes Then
						SendData2Clients(stClientPosnResp, MessageCodes.CashPositionIIRes, SocketID)
					Else
						SendData2Clients(stClientPosnResp, MessageCodes.ClientPositionIIRes, SocketID)
					End If
				End If
			Else
				SendErrorMsg(SocketID, gReq.Msg, Msgcd)
			End If
		Catch ex As Exception
			ErrorLog(ex)
			SendErrorMsg(SocketID, gReq.Msg, Msgcd)
		End Try
	End Sub

	''' <summary>
	''' Same paging again, using the getClientPositionIIforho data and ConvertDtSttoStruBSEforho for
	''' each row.
	''' </summary>
	Public Sub ProcessCRTIIRequestHo(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
		Dim gReq As FuncResponse = New FuncResponse
		Try
			Dim stReq As ClientPosnRequest = New ClientPosnRequest
			stReq = CType(Bytes2Struct(Bytes2Process, stReq.GetType()), ClientPosnRequest)

			gReq = g_oBusLogic.getClientPositionIIforho(stReq)
			UpdateGrid(SocketID, "Cash Posn II Req For " & stReq.ClientCode.Trim, "", "", "")
			If gReq.bStatus Then
				Dim stClientDetails As stClientDetails = CType(gReq.oRetObject, stClientDetails)
				Dim blnBalanceRemaining As Boolean = False
				Dim RemPKtCount As Integer
				Dim stClientPosnResp As stClientPositionResponse
				RemPKtCount = Math.Ceiling(stClientDetails.dtClientData.Rows.Count / 30)
				stClientPosnResp = New stClientPositionResponse
				stClientPosnResp.Pktcount = RemPKtCount
				stClientPosnResp.stClientPosnRespData = New stClientPosnData(29) {}
				stClientPosnResp.LedgerBalance = stClientDetails.LedgerBal
				Dim dt As DataTable = stClientDetails.dtClientData
				Dim j As Integer = 0

				For k As Integer = 0 To dt.Rows.Count - 1
					If j = 29 Then
						blnBalanceRemaining = False
						RemPKtCount -= 1
						stClientPosnResp.Pktcount = RemPKtCount
						ConvertDtSttoStruBSEforho(stClientPosnResp, dt.Rows(k), j, False)
						' Both branches send CashviewPositionIIResho, so Msgcd does not affect the
						' reply code here; it is only used for error replies.
						If Msgcd = MessageCodes.CashPositionIIRes Then
							SendData2Clients(stClientPosnResp, MessageCodes.CashviewPositionIIResho, SocketID)
						Else
							SendData2Clients(stClientPosnResp, MessageCodes.CashviewPositionIIResho, SocketID)
						End If

						stClientPosnResp.stClientPosnRespData = New stClientPosnData(29) {}
						j = 0
					Else
						blnBalanceRemaining = True
						ConvertDtSttoStruBSEforho(stClientPosnResp, dt.Rows(k), j, False)
						j += 1
					End If
				Next

				If blnBalanceRemaining = True Then
					RemPKtCount -= 1
					stClientPosnResp.Pktcount = RemPKtCount
					If Msgcd = MessageCodes.CashPositionIIRes Then
						SendData2Clients(stClientPosnResp, MessageCodes.CashviewPositionIIResho, SocketID)
					Else
						SendData2Clients(stClientPosnResp, MessageCodes.CashviewPositionIIResho, SocketID)
					End If
				End If
			Else
				SendErrorMsg(SocketID, gReq.Msg, Msgcd)
			End If
		Catch ex As Exception
			ErrorLog(ex)
			SendErrorMsg(SocketID, gReq.Msg, Msgcd)
		End Try
	End Sub

	''' <summary>
	''' Sends the var-margin table as a compressed byte stream split into FileData chunks. The
	''' receiver rebuilds it from SeqNo, NoOfBytes and DownloadComplete.
	''' </summary>
	Public Sub ProcessVarMarginRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
		Dim gReq As FuncResponse
		Try
			Dim objFileIO As New ClassLibrary.clsFileIO
			Dim stVarMargin As New VarMargin
			stVarMargin = CType(Bytes2Struct(Bytes2Process, stVarMargin.GetType), VarMargin)

			gReq = g_oBusLogic.getVarMargin(stVarMargin)
			If gReq.bStatus Then
				Dim dtVar As DataTable = New DataTable
				dtVar = CType(gReq.oRetObject, DataTable)
				Dim byVar() As Byte = objFileIO.CompressDataTable(dtVar)
				Dim lngbit As Long = byVar.Length
				' Upper bound lngbit \ 9999 leaves one slot per chunk. For 25000 bytes it gives
				' bounds 0 to 2, three entries, matching chunks of 10000, 10000 and 5000.
				Dim VarFile(lngbit \ 9999) As FileData
				Dim ValueCtr As Integer = 0
				Dim Totbytes As Long = 0
				Do While Totbytes < lngbit
					' Declared with bound 9999, so each buffer holds 10000 bytes. Array.Copy takes
					' the first min(10000, remaining) bytes of byVar.
					Dim curBytes(9999) As Byte
					Array.Copy(byVar, curBytes, Math.Min(curBytes.Length, byVar.Length))

					' The final chunk's buffer is still 10000 bytes long, so NoOfBytes is the only
					' record of how many are valid. In the 25000-byte example the third chunk has
					' NoOfBytes 5000.
					VarFile(ValueCtr).NoOfBytes = Math.Min(curBytes.Length, byVar.Length)
					Totbytes = Totbytes + VarFile(ValueCtr).NoOfBytes
					VarFile(ValueCtr).SeqNo = ValueCtr
					VarFile(ValueCtr).FileSize = lngbit
					VarFile(ValueCtr).FileName = "Var Margin"
					VarFile(ValueCtr).FileContent = curBytes
					' True only on the chunk whose bytes bring the running total to the compressed
					' length, which marks the end for the receiver.
					VarFile(ValueCtr).DownloadComplete = (Totbytes = lngbit)
					' The next pass copies from the start of whatever ChopOff returns. The loop
					' ends only when Totbytes reaches lngbit.
					If byVar.Length > curBytes.Length Then byVar = ClientServer.mdlCommon.ChopOff(byVar, curBytes)
					SendData2Clients(VarFile(ValueCtr), MessageCodes.VarMargin, SocketID)
					ValueCtr = ValueCtr + 1
				Loop
			Else
				SendErrorMsg(SocketID, gReq.Msg, Msgcd)
			End If
		Catch ex As Exception
			ErrorLog(ex)
			SendErrorMsg(SocketID, "Unable to Process Var Margin Request", Msgcd)
		End Try
	End Sub


	''' <summary>
	''' Same chunking as the var-margin handler, but with no request fields. Bytes2Process is not
	''' read, and the report comes from getMarginDifferenceReport.
	''' </summary>
	Public Sub ProcessMarginDifferenceReportRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
		Dim gReq As FuncResponse
		Try
			Dim objFileIO As New ClassLibrary.clsFileIO
			gReq = g_oBusLogic.getMarginDifferenceReport()
			If gReq.bStatus Then
				Dim dtMarginDiff As DataTable = New DataTable
				dtMarginDiff = CType(gReq.oRetObject, DataTable)
				Dim byVar() As Byte = objFileIO.CompressDataTable(dtMarginDiff)
				Dim lngbit As Long = byVar.Length
				Dim VarFile(lngbit \ 9999) As FileData
				Dim ValueCtr As Integer = 0
				Dim Totbytes As Long = 0
				Do While Totbytes < lngbit
					Dim curBytes(9999) As Byte
					Array.Copy(byVar, curBytes, Math.Min(curBytes.Length, byVar.Length))

					VarFile(ValueCtr).NoOfBytes = Math.Min(curBytes.Length, byVar.Length)
					Totbytes = Totbytes + VarFile(ValueCtr).NoOfBytes
					VarFile(ValueCtr).SeqNo = ValueCtr
					VarFile(ValueCtr).FileSize = lngbit
					VarFile(ValueCtr).FileName = "Margin Difference"
					VarFile(ValueCtr).FileContent = curBytes
					VarFile(ValueCtr).DownloadComplete = (Totbytes = lngbit)
					If byVar.Length > curBytes.Length Then byVar = ClientServer.mdlCommon.ChopOff(byVar, curBytes)
					SendData2Clients(VarFile(ValueCtr), MessageCodes.MarginDifferenceRes, SocketID)
					ValueCtr = ValueCtr + 1
				Loop
			Else
				SendErrorMsg(SocketID, gReq.Msg, Msgcd)
			End If

		Catch ex As Exception
			ErrorLog(ex)
			' Any exception here sends this fixed text rather than a message from the business
			' layer.
			SendErrorMsg(SocketID, "Unable to Process Var Margin Request", Msgcd)
		End Try
	End Sub

	''' <summary>
	''' Sends per-client live margin figures in 50-entry M2MSummaryRes packets under LiveMarginRes.
	''' </summary>
	Public Sub ProcessLiveMarginRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
		Try
			Dim stClientReq As New ClientReq
			Dim funcRes As FuncResponse
			stClientReq = CType(Bytes2Struct(Bytes2Process, stClientReq.GetType), ClientReq)

			funcRes = g_oBusLogic.getLiveMargin(stClientReq)

			If funcRes.bStatus Then
				Dim dtLiveMargin As New DataTable
				Dim stLiveMarginRes As M2MSummaryRes
				dtLiveMargin = funcRes.oRetObject

				stLiveMarginRes = New M2MSummaryRes
				stLiveMarginRes.M2MCFSummary = New M2MSummary(49) {}
				' For 120 rows this gives 3. Packets then go out with PktCount 2 at i = 49, 1 at i
				' = 99, and 0 for the final 20 rows.
				stLiveMarginRes.PktCount = Math.Ceiling(dtLiveMargin.Rows.Count / 50)

				Dim cnt As Integer
				For i As Integer = 0 To dtLiveMargin.Rows.Count - 1
					cnt = i Mod 50
					With stLiveMarginRes.M2MCFSummary(cnt)
						.clientCode = dtLiveMargin.Rows(i)("ClientCode").ToString.Trim
						' Amounts are sent as whole hundredths. 1234.567 becomes 123456.7, and
						' CLng rounds it to 123457. A DBNull cell makes CDbl throw, so the catch
						' reports an error after any packets already sent.
						.LedBal = CLng(CDbl(dtLiveMargin.Rows(i)("LedBalFNO")) * 100)

						.FNOM2M = CLng(CDbl(dtLiveMargin.Rows(i)("FNOMTM")) * 100)
						.CurrSMgn = CLng(CDbl(dtLiveMargin.Rows(i)("SPANMgn")) * 100)
						.CurrEMgn = CLng(CDbl(dtLiveMargin.Rows(i)("ExposureMgn")) * 100)
						.OptBuyPrem = CLng(CDbl(dtLiveMargin.Rows(i)("OptBuyPrem")) * 100)
						.OptSellPrem = CLng(CDbl(dtLiveMargin.Rows(i)("OptSellPrem")) * 100)

						.IncDecTotalMgn = CLng(CDbl(dtLiveMargin.Rows(i)("IncDecTotalMgn")) * 100)
					End With

					' A full packet is sent early only when more rows follow. If row i is the
					' last, the loop leaves the packet for the send after it, so 100 rows produce
					' exactly two packets.
					If (i + 1) Mod 50 = 0 Then
						If i <> dtLiveMargin.Rows.Count - 1 Then
							stLiveMarginRes.PktCount = stLiveMarginRes.PktCount - 1
							SendData2Clients(stLiveMarginRes, MessageCodes.LiveMarginRes, SocketID)
							stLiveMarginRes.M2MCFSummary = New M2MSummary(49) {}
						End If
					End If
				Next
				' Forced to 0 because the final packet is always sent here. With zero rows this
				' sends a single packet of 50 default entries.
				stLiveMarginRes.PktCount = 0

				SendData2Clients(stLiveMarginRes, MessageCodes.LiveMarginRes, SocketID)
			Else
				SendErrorMsg(SocketID, funcRes.Msg, Msgcd)
				Exit Sub
			End If
		Catch ex As Exception
			ErrorLog(ex)
			SendErrorMsg(SocketID, "Unable to  Process Live Margin Request", Msgcd)
		End Try
	End Sub

	''' <summary>
	''' Same paging as the live-margin handler, using getMCXLiveMargin and the MCXLiveMarginRes
	''' code.
	''' </summary>
	Public Sub ProcessMCXLiveMarginRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
		Try
			Dim stClientReq As New ClientReq
			Dim funcRes As FuncResponse
			stClientReq = CType(Bytes2Struct(Bytes2Process, stClientReq.GetType), ClientReq)

			funcRes = g_oBusLogic.getMCXLiveMargin(stClientReq)

			If funcRes.bStatus Then
				Dim dtLiveMargin As New DataTable
				Dim stLiveMarginRes As M2MSummaryRes
				dtLiveMargin = funcRes.oRetObject

				stLiveMarginRes = New M2MSummaryRes
				stLiveMarginRes.M2MCFSummary = New M2MSummary(49) {}
				stLiveMarginRes.PktCount = Math.Ceiling(dtLiveMargin.Rows.Count / 50)

				Dim cnt As Integer
				For i As Integer = 0 To dtLiveMargin.Rows.Count - 1
					cnt = i Mod 50
					With stLiveMarginRes.M2MCFSummary(cnt)
						.clientCode = dtLiveMargin.Rows(i)("ClientCode").ToString.Trim
						' The MCX ledger balance and MCXMTM are stored in the same LedBal and
						' FNOM2M fields the F&O handler uses, so the response layout is shared.
						.LedBal = CLng(CDbl(dtLiveMargin.Rows(i)("LedBalMCX")) * 100)

						.FNOM2M = CLng(CDbl(dtLiveMargin.Rows(i)("MCXMTM")) * 100)
						.CurrSMgn = CLng(CDbl(dtLiveMargin.Rows(i)("SPANMgn")) * 100)
						.CurrEMgn = CLng(CDbl(dtLiveMargin.Rows(i)("ExposureMgn")) * 100)
						.OptBuyPrem = CLng(CDbl(dtLiveMargin.Rows(i)("OptBuyPrem")) * 100)
						.OptSellPrem = CLng(CDbl(dtLiveMargin.Rows(i)("OptSellPrem")) * 100)

						.IncDecTotalMgn = CLng(CDbl(dtLiveMargin.Rows(i)("IncDecTotalMgn")) * 100)
					End With

					If (i + 1) Mod 50 = 0 Then
						If i <> dtLiveMargin.Rows.Count - 1 Then
							stLiveMarginRes.PktCount = stLiveMarginRes.PktCount - 1
							SendData2Clients(stLiveMarginRes, MessageCodes.MCXLiveMarginRes, SocketID)
							stLiveMarginRes.M2MCFSummary = New M2MSummary(49) {}
						End If
					End If
				Next
				stLiveMarginRes.PktCount = 0

				SendData2Clients(stLiveMarginRes, MessageCodes.MCXLiveMarginRes, SocketID)
			Else
				SendErrorMsg(SocketID, funcRes.Msg, Msgcd)
				Exit Sub
			End If
		Catch ex As Exception
			ErrorLog(ex)
			' The fixed text is sent with the request's Msgcd, not MCXLiveMarginRes.
			SendErrorMsg(SocketID, "Unable to  Process MCX Live Margin Request", Msgcd)
		End Try
	End Sub
End Module
