' Handles client requests for pledge and branchwise reports on the server. Every handler turns the
' raw request bytes into a ClientPosnRequest with Bytes2Struct, asks g_oBusLogic for a DataTable,
' and replies on the same SocketID. Four handlers copy table rows into stClientPositionResponse
' packets of 30 rows each, with Pktcount counting down to 0 on the last packet. The other three
' compress a whole DataTable and stream it as numbered FileData chunks of up to 10000 bytes.
' Exceptions are logged with ErrorLog and reported to the client through SendErrorMsg under the
' request's MsgCd.
Imports ClassLibrary
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports ClientServer.mdlCommon
Imports ClientServer.mdlCustom
Imports xHawkEyeStructures.mdlStructures

Partial Public Module mdlReq_MoreReports

    ''' <summary>
    ''' Sends the pledge report II detail rows for the filters in the request, in packets of 30
    ''' under MessageCodes.PledgeReportIIdetails. Several columns land in fields with other names:
    ''' PledgeQty goes to NetQty, PledgeValue to LiqVal, ISIN to BranchName and TotalQty to BOD.
    ''' </summary>
    Public Sub ProcessPledgeReportIIDetails(ByVal Bytes2Process() As Byte, _
                                                       ByVal SocketID As Integer, _
                                                       ByVal MsgCd As MessageCodes)
        Dim oPosnRequest As New ClientPosnRequest
        ' Declared outside the Try so the Catch can still send oFuncResponse.Msg; if the exception
        ' comes before the business call returns, that is the message of this freshly constructed
        ' FuncResponse.
        Dim oFuncResponse As New FuncResponse
        Try
            Dim oRequest As New ClientPosnRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())
            ' Expiry, percent and the two filters are passed unchanged, while LoginID and
            ' ScripName have leading and trailing spaces trimmed first.
            oFuncResponse = g_oBusLogic.GetPledgeReportIIDetails(oRequest.Expiry, oRequest.LoginID.Trim, oRequest.ScripName.Trim, oRequest.percent, oRequest.Filter, oRequest.Filter1)
            ' The grid entry is written before bStatus is checked, so it appears even when the
            ' report fails.
            UpdateGrid(SocketID, "Pledge Report Details II For " & oRequest.ClientCode.Trim, "", "", "")
            If oFuncResponse.bStatus = True Then
                Dim cTable As New DataTable
                cTable = CType(oFuncResponse.oRetObject, DataTable)
                Dim stClientPosition As New stClientPositionResponse
                ' Holds one packet's rows: indexes 0 to 29 give 30 slots, matching the divisor
                ' used for Pktcount and iIndex.
                ReDim stClientPosition.stClientPosnRespData(29)
                ' Pktcount starts as the number of packets needed and counts down; for 65 rows it
                ' is Ceiling(65 / 30) = 3, so the sends inside the loop carry 2 and 1 and the
                ' final send carries 0. For an empty table it is 0 and only the final, empty
                ' packet goes out.
                stClientPosition.Pktcount = CInt(Math.Ceiling(cTable.Rows.Count / 30))
                For i As Integer = 0 To cTable.Rows.Count - 1
                    ' Row i fills slot i Mod 30, e.g. row 31 goes to slot 1 of the second packet.
                    Dim iIndex As Integer = i Mod 30
                    ' Each field is set only when its column exists, so a table lacking a column
                    ' leaves that field at its default instead of throwing; a DBNull cell passed
                    ' to CDbl or CStr still throws and ends in the Catch, after any earlier
                    ' packets have already been sent.
                    If cTable.Columns.IndexOf("BSECODE") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).BSEScripCode = cTable.Rows(i).Item("BSECODE")
                    If cTable.Columns.IndexOf("NSECODE") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).NSEScripCode = (cTable.Rows(i).Item("NSECODE"))
                    If cTable.Columns.IndexOf("SymbolSeries") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).SymbolSeries = (cTable.Rows(i).Item("SymbolSeries"))
                    ' Quantities and amounts are multiplied by 100 before sending, e.g. a Rate of
                    ' 12.5 is sent as 1250.
                    If cTable.Columns.IndexOf("PledgeQty") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).NetQty = CDbl(cTable.Rows(i).Item("PledgeQty")) * 100
                    If cTable.Columns.IndexOf("Rate") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).Rate = CDbl(cTable.Rows(i).Item("Rate")) * 100
                    If cTable.Columns.IndexOf("PledgeValue") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).LiqVal = CDbl(cTable.Rows(i).Item("PledgeValue")) * 100
                    If cTable.Columns.IndexOf("ISIN") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).BranchName = CStr(cTable.Rows(i).Item("ISIN"))
                    If cTable.Columns.IndexOf("ClientCode") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).CCode = CStr(cTable.Rows(i).Item("ClientCode"))
                    If cTable.Columns.IndexOf("TotalQty") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).BOD = CDbl(cTable.Rows(i).Item("TotalQty")) * 100
                    ' A full packet is sent after every 30th row unless that row is the last one;
                    ' the last packet is left to the send after the loop, so it alone carries
                    ' Pktcount 0.
                    If (i + 1) Mod 30 = 0 Then
                        If i <> cTable.Rows.Count - 1 Then
                            stClientPosition.Pktcount -= 1
                            SendData2Clients(stClientPosition, MessageCodes.PledgeReportIIdetails, SocketID)
                            ' A fresh array is needed because slots not overwritten by the next
                            ' packet's rows would otherwise still hold the previous packet's
                            ' values.
                            ReDim stClientPosition.stClientPosnRespData(0 To 29)
                        End If
                    End If
                Next
                ' With exactly 60 rows the loop sent one packet with Pktcount 1 and skipped the
                ' send at row 59, so rows 30 to 59 go out here; with 65 rows, rows 60 to 64 fill
                ' slots 0 to 4 and slots 5 to 29 stay empty.
                stClientPosition.Pktcount = 0
                SendData2Clients(stClientPosition, MessageCodes.PledgeReportIIdetails, SocketID)
            Else
                ' When bStatus is False, the business layer's message is relayed under the
                ' request's own MsgCd, not under the report's message code.
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' The error reply reuses oFuncResponse.Msg rather than ex.Message, so the client sees
            ' the business layer's text, or the default one if the call never returned.
            SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends Pledge 1 report rows for the whole request, passed as is to GetPledge1, in 30-row
    ''' packets under MessageCodes.Pledge1Rpt, using the same packet and countdown scheme as
    ''' ProcessPledgeReportIIDetails.
    ''' </summary>
    Public Sub ProcessPledge1(ByVal Bytes2Process() As Byte, _
                                                       ByVal SocketID As Integer, _
                                                       ByVal MsgCd As MessageCodes)
        Dim oPosnRequest As New ClientPosnRequest
        ' Kept outside the Try for the Catch's error reply, as in the handler above.
        Dim oFuncResponse As New FuncResponse
        Try
            Dim oRequest As New ClientPosnRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())
            oFuncResponse = g_oBusLogic.GetPledge1(oRequest)
            UpdateGrid(SocketID, "Pledge 1 For  " & oRequest.ClientCode.Trim, "", "", "")
            If oFuncResponse.bStatus = True Then
                Dim cTable As New DataTable
                cTable = CType(oFuncResponse.oRetObject, DataTable)
                Dim stClientPosition As New stClientPositionResponse
                ReDim stClientPosition.stClientPosnRespData(29)
                stClientPosition.Pktcount = CInt(Math.Ceiling(cTable.Rows.Count / 30))
                For i As Integer = 0 To cTable.Rows.Count - 1
                    Dim iIndex As Integer = i Mod 30
                    If cTable.Columns.IndexOf("ClientCode") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).ClientCode = cTable.Rows(i).Item("ClientCode")
                    If cTable.Columns.IndexOf("Product") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).Product = cTable.Rows(i).Item("Product")
                    If cTable.Columns.IndexOf("ScripCode") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).ScripCode = (cTable.Rows(i).Item("ScripCode"))
                    If cTable.Columns.IndexOf("ScripCodeNse") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).ScripCodeNse = (cTable.Rows(i).Item("ScripCodeNse"))
                    If cTable.Columns.IndexOf("ISIN") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).ISIN = CStr(cTable.Rows(i).Item("ISIN"))
                    ' Stock_Qty is converted with CStr, not CDbl. Rate and HairCut are sent
                    ' unscaled, while Debit and AHC_Value are multiplied by 100, e.g. a Debit of
                    ' 250.5 is sent as 25050.
                    If cTable.Columns.IndexOf("Stock_Qty") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).Stock_Qty = CStr(cTable.Rows(i).Item("Stock_Qty"))
                    If cTable.Columns.IndexOf("Rate") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).Rate = CDbl(cTable.Rows(i).Item("Rate"))
                    If cTable.Columns.IndexOf("HairCut") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).Haircut = CDbl(cTable.Rows(i).Item("HairCut"))
                    If cTable.Columns.IndexOf("Debit") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).Debit = CDbl(cTable.Rows(i).Item("Debit")) * 100
                    If cTable.Columns.IndexOf("AHC_Value") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).AHC_Value = CDbl(cTable.Rows(i).Item("AHC_Value")) * 100

                    ' Same 30-row boundary rule as above: no send here on the table's last row.
                    If (i + 1) Mod 30 = 0 Then
                        If i <> cTable.Rows.Count - 1 Then
                            stClientPosition.Pktcount -= 1
                            SendData2Clients(stClientPosition, MessageCodes.Pledge1Rpt, SocketID)
                            ReDim stClientPosition.stClientPosnRespData(0 To 29)
                        End If
                    End If
                Next
                ' The final packet, with Pktcount 0, holds the remaining 1 to 30 rows, or none
                ' when the table was empty.
                stClientPosition.Pktcount = 0
                SendData2Clients(stClientPosition, MessageCodes.Pledge1Rpt, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams the pledge detail table for the request's LoginID as a compressed file: the
    ''' DataTable is compressed by clsFileIO.CompressDataTable and sent in chunks under
    ''' MessageCodes.Pledge1RptDetails, each carrying its SeqNo, the total FileSize and a
    ''' DownloadComplete flag.
    ''' </summary>
    Public Sub ProcessPledge1Details(ByVal Bytes2Process() As Byte, _
                                                   ByVal SocketID As Integer,
                                                ByVal MsgCd As MessageCodes)
        Try
            Dim oPosnRequest As New ClientPosnRequest
            Dim oclsFileIO As New clsFileIO
            oPosnRequest = Bytes2Struct(Bytes2Process, oPosnRequest.GetType())
            Dim oCompressByte As Byte()
            Dim oDt As New DataTable
            oDt = g_oBusLogic.GetPledgeReportDetails(oPosnRequest.LoginID)
            oCompressByte = oclsFileIO.CompressDataTable(oDt)
            ' lFileSize is the compressed byte length, not a row count, and every chunk carries it
            ' in FileSize.
            Dim lFileSize As Long = oCompressByte.Length
            ' The upper bound lFileSize \ 9999 gives one element more than that quotient, which is
            ' at least the number of 10000-byte chunks: for 25000 bytes it is 25000 \ 9999 = 2,
            ' i.e. 3 slots, and the data needs chunks of 10000, 10000 and 5000.
            Dim oFileData(lFileSize \ 9999) As FileData
            Dim i As Integer = 0
            Dim lTotalBytesSent As Long = 0
            Dim bOriginalBytes As Byte() = oCompressByte
            ' The loop ends when the summed NoOfBytes reaches lFileSize; a zero-length result
            ' sends no chunk at all, so the client gets neither data nor an error.
            Do While lTotalBytesSent < lFileSize
                ' bFileByte(9999) has 10000 elements, and a new buffer is allocated each pass
                ' because each FileData's FileContent refers to its own array.
                Dim bFileByte(9999) As Byte
                ' Copies from index 0 of oCompressByte every time; progress through the data comes
                ' from replacing oCompressByte with ChopOff's result further down.
                Array.Copy(oCompressByte, bFileByte, Math.Min(bFileByte.Length, oCompressByte.Length))
                ' NoOfBytes is the count of valid bytes; on the last chunk the rest of the
                ' 10000-byte FileContent stays zero, e.g. 5000 valid bytes followed by 5000 zeros
                ' for a 25000-byte file.
                oFileData(i).NoOfBytes = Math.Min(bFileByte.Length, oCompressByte.Length)
                lTotalBytesSent += oFileData(i).NoOfBytes
                oFileData(i).SeqNo = i
                oFileData(i).FileSize = lFileSize
                ' All three file handlers in this module use the name "MyDt1"; only the message
                ' code differs between them.
                oFileData(i).FileName = "MyDt1"
                oFileData(i).FileContent = bFileByte
                ' True only on the chunk that brings the running total to lFileSize, i.e. the
                ' third chunk in the 25000-byte example.
                oFileData(i).DownloadComplete = lTotalBytesSent = lFileSize
                ' Skipped on the last chunk, when 10000 or fewer bytes remain; the loop then ends
                ' on the byte count, not on the array length.
                If oCompressByte.Length > bFileByte.Length Then oCompressByte = ChopOff(oCompressByte, bFileByte.Length)
                SendData2Clients(oFileData(i), MessageCodes.Pledge1RptDetails, SocketID)
                i += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            ' On any exception a fixed text is sent instead of a business-layer message; chunks
            ' sent before the failure have already gone to the client.
            SendErrorMsg(SocketID, "Unable to Process Pledge Report III Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends Pledge 2 report rows for the request under MessageCodes.Pledge2Rpt in the same 30-row
    ''' packet scheme; none of its columns is scaled by 100.
    ''' </summary>
    Public Sub ProcessPledge2(ByVal Bytes2Process() As Byte, _
                                                 ByVal SocketID As Integer, _
                                                 ByVal MsgCd As MessageCodes)
        Dim oPosnRequest As New ClientPosnRequest
        Dim oFuncResponse As New FuncResponse
        Try
            Dim oRequest As New ClientPosnRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())
            oFuncResponse = g_oBusLogic.GetPledge2(oRequest)
            UpdateGrid(SocketID, "Pledge 2 For  " & oRequest.ClientCode.Trim, "", "", "")
            If oFuncResponse.bStatus = True Then
                Dim cTable As New DataTable
                cTable = CType(oFuncResponse.oRetObject, DataTable)
                Dim stClientPosition As New stClientPositionResponse
                ReDim stClientPosition.stClientPosnRespData(29)
                stClientPosition.Pktcount = CInt(Math.Ceiling(cTable.Rows.Count / 30))
                For i As Integer = 0 To cTable.Rows.Count - 1
                    Dim iIndex As Integer = i Mod 30
                    If cTable.Columns.IndexOf("ClientCode") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).ClientCode = cTable.Rows(i).Item("ClientCode")
                    If cTable.Columns.IndexOf("AccountName") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).AccountName = cTable.Rows(i).Item("AccountName")
                    ' ClosingDebit, ClosingCredit and Status are assigned without an explicit
                    ' conversion, relying on VB's implicit conversion to the field type, while
                    ' AlreadyPledgedAmount and RemainingDebit go through CDbl.
                    If cTable.Columns.IndexOf("ClosingDebit") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).ClosingDebit = (cTable.Rows(i).Item("ClosingDebit"))
                    If cTable.Columns.IndexOf("ClosingCredit") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).ClosingCredit = (cTable.Rows(i).Item("ClosingCredit"))
                    If cTable.Columns.IndexOf("AlreadyPledgedAmount") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).AlreadyPledgedAmount = CDbl(cTable.Rows(i).Item("AlreadyPledgedAmount"))
                    If cTable.Columns.IndexOf("RemainingDebit") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).RemainingDebit = CDbl(cTable.Rows(i).Item("RemainingDebit"))
                    If cTable.Columns.IndexOf("Status") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).Status = cTable.Rows(i).Item("Status")

                    If (i + 1) Mod 30 = 0 Then
                        If i <> cTable.Rows.Count - 1 Then
                            stClientPosition.Pktcount -= 1
                            SendData2Clients(stClientPosition, MessageCodes.Pledge2Rpt, SocketID)
                            ReDim stClientPosition.stClientPosnRespData(0 To 29)
                        End If
                    End If
                Next
                ' Last packet, Pktcount 0, with any rows left after the last full 30.
                stClientPosition.Pktcount = 0
                SendData2Clients(stClientPosition, MessageCodes.Pledge2Rpt, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Same chunked, compressed transfer as ProcessPledge1Details, but for GetPledgeReport2Details
    ''' and under MessageCodes.Pledge2RptDetails.
    ''' </summary>
    Public Sub ProcessPledge2Details(ByVal Bytes2Process() As Byte, _
                                             ByVal SocketID As Integer,
                                          ByVal MsgCd As MessageCodes)
        Try
            Dim oPosnRequest As New ClientPosnRequest
            Dim oclsFileIO As New clsFileIO
            oPosnRequest = Bytes2Struct(Bytes2Process, oPosnRequest.GetType())
            Dim oCompressByte As Byte()
            Dim oDt As New DataTable
            oDt = g_oBusLogic.GetPledgeReport2Details(oPosnRequest.LoginID)
            oCompressByte = oclsFileIO.CompressDataTable(oDt)
            Dim lFileSize As Long = oCompressByte.Length
            ' As above, at least as many slots as 10000-byte chunks are needed.
            Dim oFileData(lFileSize \ 9999) As FileData
            Dim i As Integer = 0
            Dim lTotalBytesSent As Long = 0
            Dim bOriginalBytes As Byte() = oCompressByte
            Do While lTotalBytesSent < lFileSize
                Dim bFileByte(9999) As Byte
                Array.Copy(oCompressByte, bFileByte, Math.Min(bFileByte.Length, oCompressByte.Length))
                oFileData(i).NoOfBytes = Math.Min(bFileByte.Length, oCompressByte.Length)
                lTotalBytesSent += oFileData(i).NoOfBytes
                oFileData(i).SeqNo = i
                oFileData(i).FileSize = lFileSize
                oFileData(i).FileName = "MyDt1"
                oFileData(i).FileContent = bFileByte
                ' As in ProcessPledge1Details, only the final chunk has this True.
                oFileData(i).DownloadComplete = lTotalBytesSent = lFileSize
                If oCompressByte.Length > bFileByte.Length Then oCompressByte = ChopOff(oCompressByte, bFileByte.Length)
                SendData2Clients(oFileData(i), MessageCodes.Pledge2RptDetails, SocketID)
                i += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Pledge Report 2 Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Sends branchwise turnover rows under MessageCodes.BranchwiseTurnoverRpt in 30-row packets;
    ''' unlike the other three row-packet handlers it writes no UpdateGrid entry.
    ''' </summary>
    Public Sub ProcessBranchwiseTurnover(ByVal Bytes2Process() As Byte, _
                                                       ByVal SocketID As Integer, _
                                                       ByVal MsgCd As MessageCodes)
        Dim oPosnRequest As New ClientPosnRequest
        Dim oFuncResponse As New FuncResponse
        Try
            Dim oRequest As New ClientPosnRequest
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())
            oFuncResponse = g_oBusLogic.GetBranchTurn(oRequest)
            If oFuncResponse.bStatus = True Then
                Dim cTable As New DataTable
                cTable = CType(oFuncResponse.oRetObject, DataTable)
                Dim stClientPosition As New stClientPositionResponse
                ReDim stClientPosition.stClientPosnRespData(29)
                stClientPosition.Pktcount = CInt(Math.Ceiling(cTable.Rows.Count / 30))
                For i As Integer = 0 To cTable.Rows.Count - 1
                    Dim iIndex As Integer = i Mod 30
                    ' All values are copied unscaled; the three total columns fill the fields
                    ' NSE_FNO, MCX and NCDEX, while the FUT and OPT columns go to fields of their
                    ' own names.
                    If cTable.Columns.IndexOf("Zone") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).Zone = cTable.Rows(i).Item("Zone")
                    If cTable.Columns.IndexOf("BSE_Cash") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).BSE_Cash = (cTable.Rows(i).Item("BSE_Cash"))
                    If cTable.Columns.IndexOf("NSE_Cash") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).NSE_Cash = (cTable.Rows(i).Item("NSE_Cash"))
                    If cTable.Columns.IndexOf("NSE_FNO_FUT") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).NSE_FNO_FUT = (cTable.Rows(i).Item("NSE_FNO_FUT"))
                    If cTable.Columns.IndexOf("NSE_FNO_OPT") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).NSE_FNO_OPT = (cTable.Rows(i).Item("NSE_FNO_OPT"))
                    If cTable.Columns.IndexOf("NSE_FNO_TOTAL") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).NSE_FNO = (cTable.Rows(i).Item("NSE_FNO_TOTAL"))
                    If cTable.Columns.IndexOf("MCX_OPT") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).MCX_OPT = (cTable.Rows(i).Item("MCX_OPT"))
                    If cTable.Columns.IndexOf("MCX_FUT") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).MCX_FUT = (cTable.Rows(i).Item("MCX_FUT"))
                    If cTable.Columns.IndexOf("MCX_TOTAL") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).MCX = (cTable.Rows(i).Item("MCX_TOTAL"))
                    If cTable.Columns.IndexOf("NCDEX_OPT") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).NCDEX_OPT = (cTable.Rows(i).Item("NCDEX_OPT"))
                    If cTable.Columns.IndexOf("NCDEX_FUT") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).NCDEX_FUT = (cTable.Rows(i).Item("NCDEX_FUT"))
                    If cTable.Columns.IndexOf("NCDEX_Total") <> -1 Then stClientPosition.stClientPosnRespData(iIndex).NCDEX = (cTable.Rows(i).Item("NCDEX_Total"))
                    If (i + 1) Mod 30 = 0 Then
                        If i <> cTable.Rows.Count - 1 Then
                            stClientPosition.Pktcount -= 1
                            SendData2Clients(stClientPosition, MessageCodes.BranchwiseTurnoverRpt, SocketID)
                            ReDim stClientPosition.stClientPosnRespData(0 To 29)
                        End If
                    End If
                Next
                ' Final packet with Pktcount 0, sent even for an empty table.
                stClientPosition.Pktcount = 0
                SendData2Clients(stClientPosition, MessageCodes.BranchwiseTurnoverRpt, SocketID)
            Else
                SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oFuncResponse.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams the branch client table from GetBranchClient for the request's LoginID as compressed
    ''' 10000-byte chunks under MessageCodes.BranchwiseClient, with the same sizing and completion
    ''' rules as ProcessPledge1Details.
    ''' </summary>
    Public Sub ProcessBranchwiseClient(ByVal Bytes2Process() As Byte, _
                                             ByVal SocketID As Integer,
                                          ByVal MsgCd As MessageCodes)
        Try
            Dim oPosnRequest As New ClientPosnRequest
            Dim oclsFileIO As New clsFileIO
            oPosnRequest = Bytes2Struct(Bytes2Process, oPosnRequest.GetType())
            Dim oCompressByte As Byte()
            Dim oDt As New DataTable
            oDt = g_oBusLogic.GetBranchClient(oPosnRequest.LoginID)
            oCompressByte = oclsFileIO.CompressDataTable(oDt)
            Dim lFileSize As Long = oCompressByte.Length
            Dim oFileData(lFileSize \ 9999) As FileData
            Dim i As Integer = 0
            Dim lTotalBytesSent As Long = 0
            Dim bOriginalBytes As Byte() = oCompressByte
            Do While lTotalBytesSent < lFileSize
                Dim bFileByte(9999) As Byte
                Array.Copy(oCompressByte, bFileByte, Math.Min(bFileByte.Length, oCompressByte.Length))
                oFileData(i).NoOfBytes = Math.Min(bFileByte.Length, oCompressByte.Length)
                lTotalBytesSent += oFileData(i).NoOfBytes
                oFileData(i).SeqNo = i
                oFileData(i).FileSize = lFileSize
                oFileData(i).FileName = "MyDt1"
                oFileData(i).FileContent = bFileByte
                oFileData(i).DownloadComplete = lTotalBytesSent = lFileSize
                If oCompressByte.Length > bFileByte.Length Then oCompressByte = ChopOff(oCompressByte, bFileByte.Length)
                SendData2Clients(oFileData(i), MessageCodes.BranchwiseClient, SocketID)
                i += 1
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            ' Fixed error text sent under the request's MsgCd; as in the other file handlers, the
            ' exception itself goes only to ErrorLog.
            SendErrorMsg(SocketID, "Unable to Process Branchwise Turnover Request", MsgCd)
        End Try
    End Sub

End Module
