' Handles MCX/NCDEX report requests that arrive as raw bytes from a client socket. Each handler
' decodes the bytes into a request structure with Bytes2Struct, asks g_oBusLogic for data, and
' replies to the same SocketID. The trade and commodity handlers copy rows into fixed-size arrays
' and stream them as packets, counting Pktcount down so that the final packet carries 0. The
' dealing handlers send the whole DataTable through SendDt2Client. ConvertDtSttoStruDGCX
' separately maps one DataRow into one slot of a DGCX position response, and failures are logged
' with ErrorLog and answered through SendErrorMsg.
Imports System.Net.Sockets
Imports System.Runtime.CompilerServices

Imports ClassLibrary
Imports ClientServer
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlStructure

Partial Module mdlReq_MCXNCDEX

#Region "Settlement Report" 'Process Settlement Request 
    ''' <summary>
    ''' Streams the rows from GetCommodityTrades in packets of 50. Packets are sent only when
    ''' segment is "Ipsta"; for any other segment the rows are mapped but nothing is sent on
    ''' success. A failed lookup forwards the business layer's message under msgcd.
    ''' </summary>
    Public Sub ProcessIpstaAllClientsTrades(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal segment As String, ByVal msgcd As MessageCodes)
        Dim oResponse As New FuncResponse
        Try
            Dim oReq As New ClientPosnRequest
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType)
            oReq.Segment = segment.Trim

            oResponse = g_oBusLogic.GetCommodityTrades(oReq)

            If oResponse.bStatus = True Then
                Dim dt As New DataTable
                dt = oResponse.oRetObject
                Dim oRes As New TradePositionRes
                ' ReDim gives each packet 50 fresh default entries, so a final packet with fewer
                ' rows carries trailing empty slots.
                ReDim oRes.TradePos(50 - 1)
                ' Pktcount starts at the number of packets needed and is decremented before each
                ' in-loop send. For example, 120 rows give Ceiling(2.4) = 3.
                oRes.Pktcount = Math.Ceiling(dt.Rows.Count / 50)

                For i = 0 To dt.Rows.Count - 1
                    ' This is the slot within the current packet, so row 57 lands in slot 7 of the
                    ' second packet.
                    Dim iRow As Integer = i Mod 50
                    oRes.TradePos(iRow).Branchcode = dt.Rows(i)("BranchId").ToString
                    oRes.TradePos(iRow).ClientCode = dt.Rows(i)("ClientCode").ToString
                    oRes.TradePos(iRow).ScripCodeNse = dt.Rows(i)("ScripCodeNse").ToString
                    oRes.TradePos(iRow).SymbolSeries = dt.Rows(i)("SymbolSeries").ToString
                    oRes.TradePos(iRow).Series = dt.Rows(i)("Series").ToString
                    oRes.TradePos(iRow).Buysell = CShort(dt.Rows(i)("Buysell"))
                    oRes.TradePos(iRow).TradedQty = CLng(dt.Rows(i)("TradeQty"))
                    ' Prices are sent scaled by 10000 for MXU and by 100 otherwise, so 123.4567
                    ' becomes 1234567 under MXU and 123.45 becomes 12345 elsewhere.
                    If segment = "MXU" Then
                        oRes.TradePos(iRow).TradePrice = CDbl(dt.Rows(i)("TrdPrice")) * 10000
                    Else
                        oRes.TradePos(iRow).TradePrice = CDbl(dt.Rows(i)("TrdPrice")) * 100
                    End If
                    oRes.TradePos(iRow).OrderNo = CLng(dt.Rows(i)("OrderNo"))
                    ' CDate throws on DBNull, and that exception sends the whole request to the
                    ' catch with no packet for the remaining rows.
                    oRes.TradePos(iRow).Ordertime = SecondsFrom1980(CDate(dt.Rows(i)("Ordertime")))
                    oRes.TradePos(iRow).TradeNo = CLng(dt.Rows(i)("TradeNo"))
                    oRes.TradePos(iRow).TerminalID = dt.Rows(i)("TerminalID")
                    oRes.TradePos(iRow).Expiry = SecondsFrom1980(CDate(dt.Rows(i)("Expiry")))
                    ' Optional columns are checked with IndexOf first, because indexing a DataRow
                    ' by a missing column name throws an ArgumentException.
                    If dt.Columns.IndexOf("DealerID") <> -1 Then oRes.TradePos(iRow).DealerID = dt.Rows(i)("DealerID")

                    oRes.TradePos(iRow).BranchName = getStrDataIFColExists(dt.Rows(i), "BranchName")
                    oRes.TradePos(iRow).FamilyName = getStrDataIFColExists(dt.Rows(i), "FamilyName")

                    oRes.TradePos(iRow).ClientName = getStrDataIFColExists(dt.Rows(i), "ClientName")

                    ' StrikePrice is always scaled by 100, whatever the segment.
                    If dt.Columns.IndexOf("StrikePrice") <> -1 Then oRes.TradePos(iRow).StrikePrice = CDbl(dt.Rows(i)("StrikePrice")) * 100
                    If dt.Columns.IndexOf("Tradetime") <> -1 Then oRes.TradePos(iRow).TradeTime = D2N(dt.Rows(i)("Tradetime"))
                    oRes.TradePos(iRow).CTCLID = getStrDataIFColExists(dt.Rows(i), "CTCLId")
                    oRes.TradePos(iRow).CPCode = getStrDataIFColExists(dt.Rows(i), "CPCode")
                    ' A full packet is sent here only if more rows remain; the packet holding the
                    ' last row is left for the final send. With 120 rows, i=49 sends with Pktcount
                    ' 2 and i=99 with 1, and rows 100-119 go out below with 0. With exactly 100
                    ' rows, i=99 is the last row, so that packet is held and sent with 0.
                    If (i + 1) Mod 50 = 0 Then
                        If i <> dt.Rows.Count - 1 Then
                            oRes.Pktcount -= 1
                            If segment = "Ipsta" Then SendData2Clients(oRes, MessageCodes.FO_Positions_IrisAll_Response, SocketID)
                            ' Reallocating stops rows of the previous packet from reappearing in
                            ' unfilled slots of the next one.
                            ReDim oRes.TradePos(50 - 1)
                        End If
                    End If
                Next

                ' Pktcount 0 marks the final packet. For an empty table this is the only packet,
                ' and all 50 slots are default.
                oRes.Pktcount = 0
                If segment = "Ipsta" Then SendData2Clients(oRes, MessageCodes.FO_Positions_IrisAll_Response, SocketID)
            Else
                SendErrorMsg(SocketID, oResponse.Msg, msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim sMsg As String = ""
            ' For other segments sMsg stays empty and the text reads "Unable to Process  ALL
            ' Trades Request".
            If segment = "Ipsta" Then sMsg = "Ipsta"
            SendErrorMsg(SocketID, "Unable to Process " & sMsg & " ALL Trades Request", msgcd)
        End Try
    End Sub

#End Region



#Region "Commodity Report"

    ''' <summary>
    ''' Uses the same packet scheme as the trade stream, but with 150 rows per packet. Every packet
    ''' goes out under Commodity_TM_Report_Response_New with no segment check.
    ''' </summary>
    Public Sub ProcessCommodityTMReportNewRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oResponse As New FuncResponse
        Try
            Dim oReq As New ClientPosnRequest
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType())
            oResponse = g_oBusLogic.GetCommodityTMReportDataNew(oReq)
            If oResponse.bStatus = True Then
                Dim DT1 As New DataTable
                DT1 = oResponse.oRetObject
                Dim oRes As New xHawkEyeStructures.mdlStructMCX.stCommodityM2MDataRepsonse
                ReDim oRes.CommodityM2MData(150 - 1)
                ' For example, 301 rows give Ceiling(2.0067) = 3. Packets are sent at i=149 with
                ' Pktcount 2 and at i=299 with 1, and row 300 goes out alone in slot 0 with 0.
                oRes.Pktcount = Math.Ceiling(DT1.Rows.Count / 150)
                Dim iRow As Integer

                For i = 0 To DT1.Rows.Count - 1
                    iRow = i Mod 150
                    With oRes.CommodityM2MData(iRow)
                        .BranchID = DT1.Rows(i)("BranchID").ToString.Trim
                        .ClientCode = DT1.Rows(i)("ClientCode").ToString.Trim
                        .ClientName = DT1.Rows(i)("ClientName").ToString.Trim
                        ' Every amount, the percentages included, is multiplied by 100, so a 12.5
                        ' percent margin is sent as 1250.
                        .Deposit = CDbl(DT1.Rows(i)("Deposit")) * 100
                        .TotalM2M = CDbl(DT1.Rows(i)("MTM")) * 100
                        .M2MPerC = CDbl(DT1.Rows(i)("MTMPerc")) * 100
                        .TotalMargin = CDbl(DT1.Rows(i)("TotalMargin")) * 100
                        .MarginPerc = CDbl(DT1.Rows(i)("MarginPerc")) * 100
                        .ChequeRecd = CDbl(DT1.Rows(i)("ChequeRecd")) * 100
                        .TenderMgn = CDbl(DT1.Rows(i)("TendMgn")) * 100
                        ' When these columns are absent, the fields keep the default value that
                        ' ReDim gave the slot.
                        If DT1.Columns.IndexOf("AddMgn") <> -1 Then .AddMgn = CDbl(DT1.Rows(i)("AddMgn")) * 100
                        If DT1.Columns.IndexOf("ELMMgn") <> -1 Then .ELMMgn = CDbl(DT1.Rows(i)("ELMMgn")) * 100
                        If DT1.Columns.IndexOf("SpecialMgn") <> -1 Then .SpecialMgn = CDbl(DT1.Rows(i)("SpecialMgn")) * 100
                    End With
                    If (i + 1) Mod 150 = 0 Then
                        If i <> DT1.Rows.Count - 1 Then
                            oRes.Pktcount -= 1
                            SendData2Clients(oRes, MessageCodes.Commodity_TM_Report_Response_New, SocketID)
                            ReDim oRes.CommodityM2MData(150 - 1)
                        End If
                    End If
                Next

                oRes.Pktcount = 0
                SendData2Clients(oRes, MessageCodes.Commodity_TM_Report_Response_New, SocketID)
            Else
                SendErrorMsg(SocketID, oResponse.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oResponse.Msg, Msgcd)
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Maps one DataRow onto oRes. BranchCode, ClientCode and Category in the header are
    ''' overwritten on every call, and slot iRow of stDGCXBaseData receives the row's position data.
    ''' The caller must have sized the array beyond iRow. Any exception is logged and swallowed, so
    ''' a row that fails partway leaves that slot partly filled and the caller is not told.
    ''' </summary>
    Public Sub ConvertDtSttoStruDGCX(ByRef oRes As xHawkEyeStructures.stDGCXClientPosnResponse, ByVal DtRow As DataRow, ByVal iRow As Integer, Optional ByVal isBod As Boolean = False)
        Try
            oRes.BranchCode = DtRow("BranchID").ToString
            If DtRow.Table.Columns.IndexOf("ClientCode") <> -1 Then oRes.ClientCode = DtRow("ClientCode")

            oRes.Category = DtRow("Category")
            Dim TokenNo As Integer
            ' TokenNo stays 0 when ScripCodeNSE is not numeric, while NSEScripCode below still
            ' receives the raw value.
            If IsNumeric(CStr(DtRow("ScripCodeNSE"))) Then TokenNo = DtRow("ScripCodeNSE")

            If DtRow.Table.Columns.IndexOf("ClientCode") <> -1 Then oRes.stDGCXBaseData(iRow).ClientCode = DtRow("ClientCode")
            If DtRow.Table.Columns.IndexOf("Series") <> -1 Then oRes.stDGCXBaseData(iRow).Series = DtRow("Series")
            ' When the SpanMgn block runs, this value is overwritten through
            ' getNumDataIFColExists.
            If DtRow.Table.Columns.IndexOf("StrikePrice") <> -1 Then oRes.stDGCXBaseData(iRow).StrikePrice = DtRow("StrikePrice")
            If DtRow.Table.Columns.IndexOf("ClientName") <> -1 Then oRes.stDGCXBaseData(iRow).ClientName = DtRow("ClientName")
            If DtRow.Table.Columns.IndexOf("BranchID") <> -1 Then oRes.stDGCXBaseData(iRow).BranchID = DtRow("BranchID").ToString
            oRes.stDGCXBaseData(iRow).Category = DtRow("Category")
            oRes.stDGCXBaseData(iRow).TokenNo = TokenNo
            oRes.stDGCXBaseData(iRow).NSEScripCode = DtRow("ScripCodeNSE")
            oRes.stDGCXBaseData(iRow).Exchange = getStrDataIFColExists(DtRow, "Exchange")
            oRes.stDGCXBaseData(iRow).SymbolSeries = DtRow("SymbolSeries")
            ' BOD, Rate, BuyQty, SellQty, LastRate, SymbolSeries and Category are read without a
            ' column check. A missing one throws, and mapping stops at that field.
            oRes.stDGCXBaseData(iRow).BOD = DtRow("BOD")
            If DtRow.Table.Columns.IndexOf("DaysLeft") <> -1 Then oRes.stDGCXBaseData(iRow).DaysLeft = DtRow("DaysLeft")
            oRes.stDGCXBaseData(iRow).Rate = Conv2Sng(DtRow("Rate"))
            oRes.stDGCXBaseData(iRow).BuyQty = DtRow("BuyQty")
            If DtRow.Table.Columns.IndexOf("BuyPrice") <> -1 Then oRes.stDGCXBaseData(iRow).BuyAvgRate = Conv2Sng(DtRow("BuyPrice"))

            oRes.stDGCXBaseData(iRow).SellQty = DtRow("SellQty")
            If DtRow.Table.Columns.IndexOf("SellPrice") <> -1 Then oRes.stDGCXBaseData(iRow).SellAvgRate = Conv2Sng(DtRow("SellPrice"))
            oRes.stDGCXBaseData(iRow).LastRate = Conv2Sng(DtRow("LastRate"))

            oRes.stDGCXBaseData(iRow).Price_Numerator = getNumDataIFColExists(DtRow, "Price_Numerator")
            oRes.stDGCXBaseData(iRow).Price_Denominator = getNumDataIFColExists(DtRow, "Price_Denominator")
            oRes.stDGCXBaseData(iRow).General_Numerator = getNumDataIFColExists(DtRow, "General_Numerator")
            oRes.stDGCXBaseData(iRow).General_Denominator = getNumDataIFColExists(DtRow, "General_Denominator")

            oRes.stDGCXBaseData(iRow).PriceUnit = getStrDataIFColExists(DtRow, "PriceUnit")
            oRes.stDGCXBaseData(iRow).Qtyunit = getStrDataIFColExists(DtRow, "QuantityUnit")
            oRes.stDGCXBaseData(iRow).DelvUnit = getStrDataIFColExists(DtRow, "DelvUnit")

            If DtRow.Table.Columns.IndexOf("Multiplier") <> -1 Then oRes.stDGCXBaseData(iRow).Multiplier = CLng(Conv2Sng(DtRow("Multiplier")))

            ' The margin, expiry, strike and option-type fields are set only when a SpanMgn column
            ' exists. That block then also requires the ExposureMgn and Inst columns, and turns
            ' DBNull margins into 0.
            If DtRow.Table.Columns.IndexOf("SpanMgn") <> -1 Then

                If DtRow("SPANMgn") Is DBNull.Value Then
                    oRes.stDGCXBaseData(iRow).SPANMgn = 0
                Else
                    oRes.stDGCXBaseData(iRow).SPANMgn = (DtRow("SPANMgn"))
                End If

                If DtRow("ExposureMgn") Is DBNull.Value Then
                    oRes.stDGCXBaseData(iRow).ExpMgn = 0
                Else
                    oRes.stDGCXBaseData(iRow).ExpMgn = Conv2Sng(DtRow("ExposureMgn"))
                End If


                ' Expiry is converted only when the value parses as a date, so a null or malformed
                ' value leaves the slot's existing Expiry.
                If DtRow.Table.Columns.IndexOf("Expiry") <> -1 Then If IsDate(DtRow("Expiry")) Then oRes.stDGCXBaseData(iRow).Expiry = D2N(DtRow("Expiry"))
                oRes.stDGCXBaseData(iRow).StrikePrice = getNumDataIFColExists(DtRow, "StrikePrice")

                ' A DBNull Inst becomes an empty OptType, which keeps a null out of the string
                ' field.
                If DtRow("Inst") Is DBNull.Value Then
                    oRes.stDGCXBaseData(iRow).OptType = ""
                Else
                    oRes.stDGCXBaseData(iRow).OptType = DtRow("Inst")
                End If
            End If
            ' These four values are read through getDecDataIFColExists rather than indexed
            ' directly, then narrowed to Single.
            oRes.stDGCXBaseData(iRow).BODValue = Convert.ToSingle(getDecDataIFColExists(DtRow, "BODValue"))
            oRes.stDGCXBaseData(iRow).BuyValue = Convert.ToSingle(getDecDataIFColExists(DtRow, "BuyValue"))
            oRes.stDGCXBaseData(iRow).SellValue = Convert.ToSingle(getDecDataIFColExists(DtRow, "SellValue"))
            oRes.stDGCXBaseData(iRow).NetValue = Convert.ToSingle(getDecDataIFColExists(DtRow, "NetValue"))
            oRes.stDGCXBaseData(iRow).MktLot = getNumDataIFColExists(DtRow, "MktLot")
            If DtRow.Table.Columns.IndexOf("Booked") <> -1 Then oRes.stDGCXBaseData(iRow).Booked = Convert.ToDouble(getDecDataIFColExists(DtRow, "Booked"))
            If DtRow.Table.Columns.IndexOf("M2M") <> -1 Then oRes.stDGCXBaseData(iRow).M2M = Convert.ToDouble(getDecDataIFColExists(DtRow, "M2M"))
            If DtRow.Table.Columns.IndexOf("LiqValue") <> -1 Then oRes.stDGCXBaseData(iRow).LiqValue = Convert.ToDouble(getDecDataIFColExists(DtRow, "LiqValue"))
            If DtRow.Table.Columns.IndexOf("Shortage") <> -1 Then oRes.stDGCXBaseData(iRow).Shortage = Convert.ToSingle(getDecDataIFColExists(DtRow, "Shortage"))
            ' CLng rounds to the nearest whole number, with halves going to the even value, so 2.5
            ' becomes 2. A DBNull value throws into the catch.
            If DtRow.Table.Columns.IndexOf("TenderMGN") <> -1 Then oRes.stDGCXBaseData(iRow).TenderMGN = CLng(DtRow("TenderMGN"))
            If DtRow.Table.Columns.IndexOf("ADDMGN") <> -1 Then oRes.stDGCXBaseData(iRow).ADDMGN = CLng(DtRow("ADDMGN"))
            If DtRow.Table.Columns.IndexOf("SpecialMGN") <> -1 Then oRes.stDGCXBaseData(iRow).SpecialMGN = CLng(DtRow("SpecialMGN"))
            ' GroupCode repeats Category from the same row.
            If DtRow.Table.Columns.IndexOf("Category") <> -1 Then oRes.stDGCXBaseData(iRow).GroupCode = DtRow("Category")
            If DtRow.Table.Columns.IndexOf("PrevMTM") <> -1 Then oRes.stDGCXBaseData(iRow).PrevMTM = DtRow("PrevMTM")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#Region "Dealing Reports"
    ''' <summary>
    ''' The dealing reports share one flow: decode the request, fetch a DataTable, then either send
    ''' it whole with SendDt2Client or send "No Data". Replies use the report's fixed message code,
    ''' not Msgcd.
    ''' </summary>
    Public Sub ProcessDealMoneyReport(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oReq As New ClientPosnRequest
            Dim ofile As New ClassLibrary.clsFileIO
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType())
            Dim dtOrderBook As New DataTable
            dtOrderBook = g_oBusLogic.GetDealMoneyReport(oReq)
            ' An empty table is answered with "No Data" under this report's message code. An
            ' exception is logged and answered with an error under the same code.
            If dtOrderBook.Rows.Count >= 1 Then
                SendDt2Client(SocketID, dtOrderBook, MessageCodes.MCX_DEAL_MONEY_REPORT)
            Else
                SendErrorMsg(SocketID, "No Data", MessageCodes.MCX_DEAL_MONEY_REPORT)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Deal Money Report Request", MessageCodes.MCX_DEAL_MONEY_REPORT)
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same flow, backed by Getsp1 and answered under MCX_DATA_REPORT1. An empty table
    ''' and an exception are both reported under that code.
    ''' </summary>
    Public Sub Processreport1(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oReq As New ClientPosnRequest
            Dim ofile As New ClassLibrary.clsFileIO
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType())
            Dim dtOrderBook As New DataTable
            dtOrderBook = g_oBusLogic.Getsp1(oReq)

            ' If the business layer returns Nothing, reading Rows throws, and the catch sends the
            ' error text instead of "No Data".
            If dtOrderBook.Rows.Count >= 1 Then
                SendDt2Client(SocketID, dtOrderBook, MessageCodes.MCX_DATA_REPORT1)
            Else
                SendErrorMsg(SocketID, "No Data", MessageCodes.MCX_DATA_REPORT1)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Report Request", MessageCodes.MCX_DATA_REPORT1)
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same flow, backed by Getsp2 and answered under MCX_DATA_REPORT2.
    ''' </summary>
    Public Sub Processreport2(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oReq As New ClientPosnRequest
            Dim ofile As New ClassLibrary.clsFileIO
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType())

            Dim dtOrderBook As New DataTable
            dtOrderBook = g_oBusLogic.Getsp2(oReq)
            If dtOrderBook.Rows.Count >= 1 Then
                SendDt2Client(SocketID, dtOrderBook, MessageCodes.MCX_DATA_REPORT2)
            Else
                SendErrorMsg(SocketID, "No Data", MessageCodes.MCX_DATA_REPORT2)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Report Request", MessageCodes.MCX_DATA_REPORT2)
        End Try
    End Sub

    ''' <summary>
    ''' Differs from the other report handlers only in decoding the bytes as
    ''' ClientPositionDataRequest before calling Getsp5, so the incoming byte layout must match that
    ''' structure.
    ''' </summary>
    Public Sub Processreport5(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oReq As New ClientPositionDataRequest
            Dim ofile As New ClassLibrary.clsFileIO
            oReq = Bytes2Struct(Bytes2Process, oReq.GetType())

            Dim dtOrderBook As New DataTable
            dtOrderBook = g_oBusLogic.Getsp5(oReq)

            ' A table that has columns but no rows is answered with "No Data" under
            ' MCX_DATA_REPORT5.
            If dtOrderBook.Rows.Count >= 1 Then
                SendDt2Client(SocketID, dtOrderBook, MessageCodes.MCX_DATA_REPORT5)
            Else
                SendErrorMsg(SocketID, "No Data", MessageCodes.MCX_DATA_REPORT5)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Report Request", MessageCodes.MCX_DATA_REPORT5)
        End Try
    End Sub
#End Region


End Module
