' Turns database results for MCX/NCDEX-related requests into fixed-size wire structures and sends
' them back to a client socket. Both Process...Request handlers follow one pattern. They decode
' the request bytes into a request structure and pass it to mdlCommon.g_oBusLogic. They then split
' the returned DataTable into fixed-size arrays: 120 rows for margin shortfall, 100 for combined
' commodity quantities. Each array goes out through SendData2Clients with a count of packets still
' to follow, or SendErrorMsg replies on failure. ConvertDtSttoStruAllseg fills one slot of a
' caller-owned all-segment response from a single row, and SendDt2Client streams a serialized
' table in 8000-byte sequenced chunks.
Imports xHawkEyeStructures
Imports xHawkEyeDataLayer
Imports ClassLibrary
Imports System.Data.SqlClient

Partial Module mdlReq_MCXNCDEX

    ''' <summary>
    ''' Copies one DataRow into slot iRow of oRes.ostAllSegmentCombData, which the caller must
    ''' already have sized to hold that index; oRes is ByRef so the filled slot is visible to the
    ''' caller.
    ''' </summary>
    Public Sub ConvertDtSttoStruAllseg(ByRef oRes As mdlStructMCX.stAllSegmentCombinedResponse, ByVal DtRow As DataRow, ByVal iRow As Integer, Optional ByVal isBod As Boolean = False)
        Try
            ' ClientCode and BranchCode are written only when their columns exist, so rows lacking
            ' them keep whatever the slot already held.
            If DtRow.Table.Columns.IndexOf("ClientCode") <> -1 Then oRes.ostAllSegmentCombData(iRow).ClientCode = CStr(DtRow("ClientCode"))
            If DtRow.Table.Columns.IndexOf("BranchCode") <> -1 Then oRes.ostAllSegmentCombData(iRow).BranchCode = DtRow("BranchCode").ToString
            ' These four text fields are read without a column check, so a missing column or a
            ' DBNull value throws and jumps to the Catch, leaving every later field of the slot
            ' unfilled.
            oRes.ostAllSegmentCombData(iRow).BranchName = CStr(DtRow("BranchName"))
            oRes.ostAllSegmentCombData(iRow).SubBrkrcode = CStr(DtRow("SubBrkrcode"))
            oRes.ostAllSegmentCombData(iRow).FamilyName = CStr(DtRow("FamilyName"))
            oRes.ostAllSegmentCombData(iRow).familyCode = CStr(DtRow("FamilyCode"))

            ' Numeric values go through getDecDataIFColExists by column name; several column names
            ' differ from the field names (BOfno to BOFNO, BuyValueCash to DayBuyValueCash), so a
            ' renamed column must be matched here.
            oRes.ostAllSegmentCombData(iRow).BOCash = mdlCommon.getDecDataIFColExists(DtRow, "BOCash")
            oRes.ostAllSegmentCombData(iRow).BOFNO = mdlCommon.getDecDataIFColExists(DtRow, "BOfno")
            oRes.ostAllSegmentCombData(iRow).BOCurrency = mdlCommon.getDecDataIFColExists(DtRow, "BOCurrency")
            oRes.ostAllSegmentCombData(iRow).BOMCX = mdlCommon.getDecDataIFColExists(DtRow, "BOMCX")
            oRes.ostAllSegmentCombData(iRow).BONCDEX = mdlCommon.getDecDataIFColExists(DtRow, "BONCDEX")
            oRes.ostAllSegmentCombData(iRow).BOMCXCurr = mdlCommon.getDecDataIFColExists(DtRow, "BOMCXCurr")

            oRes.ostAllSegmentCombData(iRow).BenStockAHC = mdlCommon.getDecDataIFColExists(DtRow, "BenStockAHC")
            oRes.ostAllSegmentCombData(iRow).BenStockBHC = mdlCommon.getDecDataIFColExists(DtRow, "BenStockBHC")
            oRes.ostAllSegmentCombData(iRow).DPStockAHC = mdlCommon.getDecDataIFColExists(DtRow, "DPStockAHC")
            oRes.ostAllSegmentCombData(iRow).DPStockBHC = mdlCommon.getDecDataIFColExists(DtRow, "DPStockBHC")
            oRes.ostAllSegmentCombData(iRow).CollateralStockAHC = mdlCommon.getDecDataIFColExists(DtRow, "CollateralStockAHC")
            oRes.ostAllSegmentCombData(iRow).CollateralStockBHC = mdlCommon.getDecDataIFColExists(DtRow, "CollateralStockBHC")

            oRes.ostAllSegmentCombData(iRow).TotalStockAHC = mdlCommon.getDecDataIFColExists(DtRow, "TotalStockAHC")
            oRes.ostAllSegmentCombData(iRow).TotalStockBHC = mdlCommon.getDecDataIFColExists(DtRow, "TotalStockBHC")

            oRes.ostAllSegmentCombData(iRow).DayBuyValueCash = mdlCommon.getDecDataIFColExists(DtRow, "BuyValueCash")
            oRes.ostAllSegmentCombData(iRow).DaySellValueCash = mdlCommon.getDecDataIFColExists(DtRow, "SellValueCash")
            oRes.ostAllSegmentCombData(iRow).NetShortCash = mdlCommon.getDecDataIFColExists(DtRow, "NetShortCash")

            ' Each segment gets six margin figures in the same order: initial exposure, initial
            ' SPAN and their total, then the current exposure, SPAN and total; the same block
            ' repeats for MCX, MCX currency, NCDEX and NSE currency.
            oRes.ostAllSegmentCombData(iRow).InitialExpMgnFNO = mdlCommon.getDecDataIFColExists(DtRow, "InitExpMgnFNO")
            oRes.ostAllSegmentCombData(iRow).InitialSpnMgnFNO = mdlCommon.getDecDataIFColExists(DtRow, "InitSpnMgnFNO")
            oRes.ostAllSegmentCombData(iRow).TotalInitialSpnExpMgnFNO = mdlCommon.getDecDataIFColExists(DtRow, "TotalInitMgnFNO")
            oRes.ostAllSegmentCombData(iRow).CurrentExpMgnFNO = mdlCommon.getDecDataIFColExists(DtRow, "ExpMgnFNO")
            oRes.ostAllSegmentCombData(iRow).CurrentSpnMgnFNO = mdlCommon.getDecDataIFColExists(DtRow, "SPNMgnFNO")
            oRes.ostAllSegmentCombData(iRow).TotalCurrentSpnExpMgnFNO = mdlCommon.getDecDataIFColExists(DtRow, "TotalMgnFNO")

            oRes.ostAllSegmentCombData(iRow).InitialExpMgnMCX = mdlCommon.getDecDataIFColExists(DtRow, "InitExpMgnMCX")
            oRes.ostAllSegmentCombData(iRow).InitialSpnMgnMCX = mdlCommon.getDecDataIFColExists(DtRow, "InitSpnMgnMCX")
            oRes.ostAllSegmentCombData(iRow).TotalInitialSpnExpMgnMCX = mdlCommon.getDecDataIFColExists(DtRow, "TotalInitMgnMCX")
            oRes.ostAllSegmentCombData(iRow).CurrentExpMgnMCX = mdlCommon.getDecDataIFColExists(DtRow, "ExpMgnMCX")
            oRes.ostAllSegmentCombData(iRow).CurrentSpnMgnMCX = mdlCommon.getDecDataIFColExists(DtRow, "SPNMgnMCX")
            oRes.ostAllSegmentCombData(iRow).TotalCurrentSpnExpMgnMCX = mdlCommon.getDecDataIFColExists(DtRow, "TotalMgnMCX")

            oRes.ostAllSegmentCombData(iRow).InitialExpMgnMCXCURR = mdlCommon.getDecDataIFColExists(DtRow, "InitExpMgnMCXCurr")
            oRes.ostAllSegmentCombData(iRow).InitialSpnMgnMCXCURR = mdlCommon.getDecDataIFColExists(DtRow, "InitSpnMgnMCXCurr")
            oRes.ostAllSegmentCombData(iRow).TotalInitialSpnExpMgnMCXCURR = mdlCommon.getDecDataIFColExists(DtRow, "TotalInitMgnMCXCurr")
            oRes.ostAllSegmentCombData(iRow).CurrentExpMgnMCXCURR = mdlCommon.getDecDataIFColExists(DtRow, "ExpMgnMCXCurr")
            oRes.ostAllSegmentCombData(iRow).CurrentSpnMgnMCXCURR = mdlCommon.getDecDataIFColExists(DtRow, "SPNMgnMCXCurr")
            oRes.ostAllSegmentCombData(iRow).TotalCurrentSpnExpMgnMCXCURR = mdlCommon.getDecDataIFColExists(DtRow, "TotalMgnMCXCurr")


            oRes.ostAllSegmentCombData(iRow).InitialExpMgnNCDEX = mdlCommon.getDecDataIFColExists(DtRow, "InitExpMgnNCDEX")
            oRes.ostAllSegmentCombData(iRow).InitialSpnMgnNCDEX = mdlCommon.getDecDataIFColExists(DtRow, "InitSpnMgnNCDEX")
            oRes.ostAllSegmentCombData(iRow).TotalInitialSpnExpMgnNCDEX = mdlCommon.getDecDataIFColExists(DtRow, "TotalInitMgnNCDEX")
            oRes.ostAllSegmentCombData(iRow).CurrentExpMgnNCDEX = mdlCommon.getDecDataIFColExists(DtRow, "ExpMgnNCDEX")
            oRes.ostAllSegmentCombData(iRow).CurrentSpnMgnNCDEX = mdlCommon.getDecDataIFColExists(DtRow, "SPNMgnNCDEX")
            oRes.ostAllSegmentCombData(iRow).TotalCURRENTSpnExpMgnNCDEX = mdlCommon.getDecDataIFColExists(DtRow, "TotalMgnNCDEX")

            oRes.ostAllSegmentCombData(iRow).InitialExpMgnNSECURR = mdlCommon.getDecDataIFColExists(DtRow, "InitExpMgnNSECurr")
            oRes.ostAllSegmentCombData(iRow).InitialSpnMgnNSECURR = mdlCommon.getDecDataIFColExists(DtRow, "InitSpnMgnNSECurr")
            oRes.ostAllSegmentCombData(iRow).TotalInitialSpnExpMgnNSECURR = mdlCommon.getDecDataIFColExists(DtRow, "TotalInitMgnNSECurr")
            oRes.ostAllSegmentCombData(iRow).CurrentExpMgnNSECURR = mdlCommon.getDecDataIFColExists(DtRow, "ExpMgnNSECurr")
            oRes.ostAllSegmentCombData(iRow).CurrentSpnMgnNSECURR = mdlCommon.getDecDataIFColExists(DtRow, "SPNMgnNSECurr")
            oRes.ostAllSegmentCombData(iRow).TotalCURRENTSpnExpMgnNSECURR = mdlCommon.getDecDataIFColExists(DtRow, "TotalMgnNSECurr")

            ' Option premium and MTM figures exist only for FNO and NSE currency; the M2M booked
            ' values follow for all six segments.
            oRes.ostAllSegmentCombData(iRow).OptionBuyPremiumFNO = mdlCommon.getDecDataIFColExists(DtRow, "OptBuyPremFNO")
            oRes.ostAllSegmentCombData(iRow).OptionShortPremiumFNO = mdlCommon.getDecDataIFColExists(DtRow, "OptShortPremFNO")
            oRes.ostAllSegmentCombData(iRow).OptionMTMFNO = mdlCommon.getDecDataIFColExists(DtRow, "OptMTMFNO")
            oRes.ostAllSegmentCombData(iRow).OptionBuyPremiumNSECURR = mdlCommon.getDecDataIFColExists(DtRow, "OptBuyPremCurr")
            oRes.ostAllSegmentCombData(iRow).OptionShortPremiumNSECURR = mdlCommon.getDecDataIFColExists(DtRow, "OptShortPremCurr")
            oRes.ostAllSegmentCombData(iRow).OptionMTMNSECURR = mdlCommon.getDecDataIFColExists(DtRow, "OptMTMCurr")
            oRes.ostAllSegmentCombData(iRow).NSECASHM2MBKD = mdlCommon.getDecDataIFColExists(DtRow, "NSECASHM2MBKD")
            oRes.ostAllSegmentCombData(iRow).NSECURRM2MBKD = mdlCommon.getDecDataIFColExists(DtRow, "NSECURRM2MBKD")
            oRes.ostAllSegmentCombData(iRow).NSEFNOM2MBKD = mdlCommon.getDecDataIFColExists(DtRow, "NSEFNOM2MBKD")
            oRes.ostAllSegmentCombData(iRow).MCXCURRM2MBKD = mdlCommon.getDecDataIFColExists(DtRow, "MCXCURRM2MBKD")
            oRes.ostAllSegmentCombData(iRow).MCXM2MBKD = mdlCommon.getDecDataIFColExists(DtRow, "MCXM2MBKD")
            oRes.ostAllSegmentCombData(iRow).NCDEXM2MBKD = mdlCommon.getDecDataIFColExists(DtRow, "NCDEXM2MBKD")
            'updated on 10 03 2015 for MCX changes 
            oRes.ostAllSegmentCombData(iRow).ChequeReceived = mdlCommon.getDecDataIFColExists(DtRow, "ChequeReceived")

        Catch ex As Exception
            ' Errors are logged and swallowed, so the caller cannot tell a partly filled slot from
            ' a complete one.
            ClassLibrary.mdlCommon.ErrorLog(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Answers a margin shortfall request for one client position query, replying under the fixed
    ''' shortfall message code while errors go back under the request's own Msgcd.
    ''' </summary>
    Public Sub ProcessMCXMarginShortfallRequest(ByVal Bytes2Process() As Byte, SocketID As Integer, ByVal Msgcd As mdlStructures.MessageCodes)
        Try
            Dim oReq As mdlStructures.ClientPositionDataRequest
            oReq = New mdlStructures.ClientPositionDataRequest
            ' The raw request bytes are mapped onto the ClientPositionDataRequest layout before
            ' being handed to the business layer.
            oReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, oReq.GetType)

            Dim oResp As ClassLibrary.mdlStructure.FuncResponse
            oResp = mdlCommon.g_oBusLogic.GetMCXMarginShortfallData(oReq)

            If oResp.bStatus = True Then
                Dim dtMarginShortfall As System.Data.DataTable
                dtMarginShortfall = New System.Data.DataTable
                dtMarginShortfall = oResp.oRetObject

                Dim RespData As mdlStructures.MarginShortFallResponse
                RespData = New mdlStructures.MarginShortFallResponse
                ' One packet carries 120 slots; the array is replaced after each send rather than
                ' cleared.
                RespData.Data = New mdlStructures.MarginShortFall_Data(119) {}
                ' PktCount starts as the total packet count, e.g. 250 rows gives Ceiling(250/120)
                ' = 3.
                RespData.PktCount = Math.Ceiling(dtMarginShortfall.Rows.Count / 120)
                For iRowIdx As Integer = 0 To dtMarginShortfall.Rows.Count - 1
                    ' PosIndex wraps every 120 rows, so row 120 lands back in slot 0 of the next
                    ' packet.
                    Dim PosIndex As Integer = iRowIdx Mod 120
                    RespData.Data(PosIndex).ClientCode = dtMarginShortfall.Rows(iRowIdx).Item("ClientCode").ToString
                    ' Money values are multiplied by 100 so two decimal places survive the
                    ' fixed-format transfer; the receiver must divide back.
                    RespData.Data(PosIndex).SPANMgn = CDbl(dtMarginShortfall.Rows(iRowIdx).Item("SpanMgn")) * 100
                    RespData.Data(PosIndex).OptBuyPrem = CDbl(dtMarginShortfall.Rows(iRowIdx).Item("OptBuyPrem")) * 100
                    RespData.Data(PosIndex).TotalSpanMgn = CDbl(dtMarginShortfall.Rows(iRowIdx).Item("TotalSpanMgn")) * 100
                    RespData.Data(PosIndex).ExposureMgn = CDbl(dtMarginShortfall.Rows(iRowIdx).Item("ExposureMgn")) * 100
                    RespData.Data(PosIndex).SPANRecd = CDbl(dtMarginShortfall.Rows(iRowIdx).Item("SPANRecd")) * 100
                    RespData.Data(PosIndex).SPANShortFall = CDbl(dtMarginShortfall.Rows(iRowIdx).Item("SPANShortFall")) * 100
                    ' Datadt is assigned as stored in the table, without conversion or scaling.
                    RespData.Data(PosIndex).Datadt = dtMarginShortfall.Rows(iRowIdx).Item("Datadt")
                    RespData.Data(PosIndex).TotalSPAN = CDbl(dtMarginShortfall.Rows(iRowIdx).Item("TotalSPAN")) * 100
                    ' After every 120th row a full packet is sent unless that row is the last one,
                    ' which is left for the final send. For 250 rows, packets go out after rows
                    ' 119 and 239 with PktCount 2 and 1, and rows 240 to 249 follow with 0.
                    If (iRowIdx + 1) Mod 120 = 0 Then
                        If iRowIdx <> dtMarginShortfall.Rows.Count - 1 Then
                            RespData.PktCount -= 1
                            SendData2Clients(RespData, mdlStructures.MessageCodes._REC_GET_Client_MCX_NCDEX_CRBL_MARGIN_SHORTFALL, SocketID)
                            ' A fresh array keeps earlier rows out of the next packet; in a final
                            ' partial packet the slots past the last row stay at default values.
                            RespData.Data = New mdlStructures.MarginShortFall_Data(119) {}
                        End If
                    End If
                Next
                ' The last packet is always marked 0 regardless of the decremented count. With
                ' zero rows a single packet of empty slots is still sent.
                RespData.PktCount = 0
                SendData2Clients(RespData, mdlStructures.MessageCodes._REC_GET_Client_MCX_NCDEX_CRBL_MARGIN_SHORTFALL, SocketID)
            Else
                ' A failed business call returns its own message to the client under the request's
                ' message code.
                SendErrorMsg(SocketID, oResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' Any exception is logged and a fixed error text is sent so the client is not left
            ' waiting.
            SendErrorMsg(SocketID, "Unable to Process MCX Margin ShortFall Request", Msgcd)

        End Try
    End Sub
    ''' <summary>
    ''' Serializes a DataTable through clsSendRecvDT.dt2bytes and streams the bytes as ByteData
    ''' messages of up to 8000 bytes. Each message carries TotalSize, SeqNo starting at 0 and a
    ''' SendComp flag on the last one, so the receiver can reassemble them.
    ''' </summary>
    Private Sub SendDt2Client(ByVal iSocketID As Integer, ByVal dt As DataTable, ByVal MsgCd As mdlStructures.MessageCodes)
        Try
            ' Each chunk sent is logged to logs\LargeDtSend.txt under the application startup
            ' folder.
            Dim oLogLarg As New clsWriteLog(Application.StartupPath & "\logs\LargeDtSend.txt")
            Dim strPath As String = Application.StartupPath

            If Not dt Is Nothing Then

                Dim clsObj As clsSendRecvDT
                clsObj = New clsSendRecvDT

                Dim CompressedData() As Byte
                CompressedData = clsObj.dt2bytes(dt, True)

                ' An empty byte result is treated as a compression failure and reported instead of
                ' sending anything.
                If CompressedData.Length > 0 Then

                    Dim Bsize As Integer = CompressedData.Length
                    Dim SeqNo As Integer
                    Dim sDTByte() As Byte = CompressedData

                    Dim DtByte As ClassLibrary.mdlCommon.ByteData
                    DtByte = New ClassLibrary.mdlCommon.ByteData

                    DtByte.TotalSize = Bsize
                    Dim i As Integer

                    ' i is the offset of the next chunk. For 20000 bytes, chunks of 8000, 8000 and
                    ' 4000 go out with SeqNo 0, 1 and 2, and only the third has SendComp set. When
                    ' the length is an exact multiple of 8000, e.g. 16000, the <= test lets a
                    ' third pass run that sends 0 bytes carrying the SendComp flag.
                    While i <= Bsize

                        ' A new 8000-byte buffer is used per chunk, so Content is always 8000
                        ' bytes long and NoOfBytes tells the receiver how many are valid.
                        Dim DTByteData(7999) As Byte

                        DtByte.NoOfBytes = System.Math.Min(DTByteData.Length, CompressedData.Length - i)
                        Array.Copy(CompressedData, i, DTByteData, 0, DtByte.NoOfBytes)
                        DtByte.SeqNo = SeqNo
                        SeqNo += 1
                        i += 8000
                        DtByte.Content = DTByteData
                        ' Set once the advanced offset passes the total length, i.e. on the chunk
                        ' that reaches or overruns the end.
                        DtByte.SendComp = i > CompressedData.Length
                        ' The logged length is the buffer size, always 8000, not NoOfBytes.
                        oLogLarg.Add(Now.ToString("HH:mm:ss.ffff") & "|" & DtByte.SeqNo & "," & DTByteData.Length & "," & CompressedData.Length)
                        SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(DtByte), MsgCd)

                    End While

                Else
                    ClassLibrary.mdlCommon.ErrorLog("Error in Compression : " & MsgCd)
                    SendErrorMsg(iSocketID, "Error in compression", MsgCd)
                End If

            Else
                ' A Nothing table is reported to the client as a database error.
                SendErrorMsg(iSocketID, "Database Error", MsgCd)
            End If

        Catch ex As Exception
            ' Exceptions here are only logged; no error message is sent, so the client receives
            ' nothing further.
            ClassLibrary.mdlCommon.ErrorLog(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Answers a combined scrip-wise commodity quantity request in packets of 100 rows, sent under
    ''' the combined commodity buy qty reply code.
    ''' </summary>
    Public Sub ProcessCombinedScripCommodityQtyRequest(ByVal Bytes2Process() As Byte, SocketID As Integer, ByVal MsgCd As mdlStructures.MessageCodes)
        ' Created before the Try so the Catch can still send oResp.Msg. If the failure comes
        ' before the business call returns, that text is whatever a new FuncResponse holds.
        Dim oResp As FuncResponse = New FuncResponse()
        Try
            Dim oReq As mdlStructures.ClientPosnRequest

            oReq = New mdlStructures.ClientPosnRequest

            oReq = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, oReq.GetType)

            oResp = mdlCommon.g_oBusLogic.GetCombinedScripWiseCommodityQty(oReq)

            If oResp.bStatus = True Then
                Dim dt As System.Data.DataTable

                dt = oResp.oRetObject

                Dim res As mdlStructMCX.stMCXClientPosnResponse
                Dim intPktCount As Integer
                ' Total packets up front, e.g. 250 rows gives 3; each send decrements first, so
                ' packets carry 2, 1 and 0.
                intPktCount = Math.Ceiling(dt.Rows.Count / 100)
                res.stMCXBaseData = New mdlStructMCX.stMCXClPosnData(99) {}
                For RowIndex As Integer = 0 To dt.Rows.Count - 1
                    ' Slot within the current packet; rows 100, 200 and so on restart at slot 0.
                    Dim iPosIndex As Integer = RowIndex Mod 100
                    res.Pktcount = intPktCount

                    res.stMCXBaseData(iPosIndex).NSEScripCode = dt.Rows(RowIndex).Item("ScripName").ToString
                    ' Expiry passes through D2N before being stored.
                    res.stMCXBaseData(iPosIndex).Expiry = ClassLibrary.mdlCommon.D2N(dt.Rows(RowIndex).Item("Expiry"))
                    res.stMCXBaseData(iPosIndex).SymbolSeries = CStr(dt.Rows(RowIndex).Item("SymbolSeries"))
                    res.stMCXBaseData(iPosIndex).Exchange = CStr(dt.Rows(RowIndex).Item("Exchange"))

                    res.stMCXBaseData(iPosIndex).BOD = CLng(dt.Rows(RowIndex).Item("BOD"))
                    ' Rates are scaled by 100 and rounded to a whole Long by CLng, e.g. 123.456
                    ' becomes 12345.6 and then 12346.
                    res.stMCXBaseData(iPosIndex).Rate = CLng(CDbl(dt.Rows(RowIndex).Item("Rate")) * 100)

                    res.stMCXBaseData(iPosIndex).BuyQty = CLng(dt.Rows(RowIndex).Item("BuyQty"))
                    res.stMCXBaseData(iPosIndex).BuyAvgRate = CLng(CDbl(dt.Rows(RowIndex).Item("BuyAvgRate")) * 100)
                    res.stMCXBaseData(iPosIndex).SellQty = CLng(dt.Rows(RowIndex).Item("SellQty"))
                    res.stMCXBaseData(iPosIndex).SellAvgRate = CLng(CDbl(dt.Rows(RowIndex).Item("SellAvgRate")) * 100)
                    'update for Dealing live screen data needed
                    If Not dt.Columns.IndexOf("Price_Denominator") = -1 Then res.stMCXBaseData(iPosIndex).Price_Denominator = CType(mdlCommon.getNumDataIFColExists(dt.Rows(RowIndex), "Price_Denominator"), Single)
                    If Not dt.Columns.IndexOf("Price_Numerator") = -1 Then res.stMCXBaseData(iPosIndex).Price_Numerator = CType(mdlCommon.getNumDataIFColExists(dt.Rows(RowIndex), "Price_Numerator"), Single)
                    If Not dt.Columns.IndexOf("General_Denominator") = -1 Then res.stMCXBaseData(iPosIndex).General_Denominator = CType(mdlCommon.getNumDataIFColExists(dt.Rows(RowIndex), "General_Denominator"), Single)
                    If Not dt.Columns.IndexOf("General_Numerator") = -1 Then res.stMCXBaseData(iPosIndex).General_Numerator = CType(mdlCommon.getNumDataIFColExists(dt.Rows(RowIndex), "General_Numerator"), Single)
                    If Not dt.Columns.IndexOf("MktLot") = -1 Then res.stMCXBaseData(iPosIndex).MktLot = mdlCommon.getNumDataIFColExists(dt.Rows(RowIndex), "MktLot")
                    'update for LTP
                    If Not dt.Columns.IndexOf("LastRate") = -1 Then res.stMCXBaseData(iPosIndex).LastRate = CLng(CDbl(dt.Rows(RowIndex).Item("LastRate")) * 100)
                    ' A full packet is sent after every 100th row unless it is the final row,
                    ' which the send after the loop covers.
                    If (RowIndex + 1) Mod 100 = 0 Then
                        If RowIndex <> dt.Rows.Count - 1 Then
                            intPktCount -= 1
                            res.Pktcount = intPktCount
                            SendData2Clients(res, mdlStructures.MessageCodes._REC_Get_Client_Combined_Commodity_Buy_Qty_Data, SocketID)
                            res.stMCXBaseData = New mdlStructMCX.stMCXClPosnData(99) {}
                        End If
                    End If
                Next RowIndex
                ' The final packet always goes out after one more decrement. With zero rows the
                ' count starts at 0, so a single empty packet is sent with Pktcount -1.
                intPktCount -= 1
                res.Pktcount = intPktCount
                SendData2Clients(res, mdlStructures.MessageCodes._REC_Get_Client_Combined_Commodity_Buy_Qty_Data, SocketID)
            Else
                ' Business-layer failures are passed to the client with the layer's own message.
                mdlServer.SendErrorMsg(SocketID, oResp.Msg, MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, oResp.Msg, MsgCd)
        End Try
    End Sub


End Module
