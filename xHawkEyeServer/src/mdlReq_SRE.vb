' Answers SRE commodity margin summary requests: the bytes are decoded by message code and the
' reply is built from business-layer data. ProcessBytesResSRE passes each supported code to a
' handler. Each handler turns the bytes into a ClientPosnRequest, gets a DataTable from
' g_oBusLogic, and streams the rows back to the same socket in response structures of 100 slots
' each. Pktcount counts down across the packets, and the last packet carries zero. A failed
' business call or an exception becomes an error message on that socket.
#Region "Imports"
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary
Imports PointerStructures
Imports System.Windows.Forms
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructMCX
Imports System.Drawing
Imports System.Data
Imports System.Math
#End Region


Module mdlReq_SRE
#Region "Process Bytes Responses"
    ''' <summary>
    ''' Returns False only for a message code it does not handle. The result starts as True, so it
    ''' stays True when a handler throws and the exception is logged here.
    ''' </summary>
    Public Function ProcessBytesResSRE(ByVal BytesRes() As Byte _
                                    , ByVal SocketID As Integer _
                                    , ByVal MsgCd As MessageCodes) As Boolean
        ProcessBytesResSRE = True
        Try

            Select Case MsgCd

                Case MessageCodes.ReqCommodityMarginSummaryII_SRE
                    ProcessSRECommodityMarginSummaryIIRequest(BytesRes, SocketID, MsgCd)

                Case MessageCodes.ReqCommodityMarginSummaryIIDetails_SRE
                    ProcessSRECommodityMarginSummaryIIDetailsRequest(BytesRes, SocketID, MsgCd)


                Case Else
                    ProcessBytesResSRE = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Sends the summary rows in blocks of 100. The row fields are read and cast by column name, so
    ''' a missing column or a DBNull value throws. The catch then sends an error message, possibly
    ''' after some data packets have already gone out.
    ''' </summary>
    Sub ProcessSRECommodityMarginSummaryIIRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oRetval As New FuncResponse
            Dim RetBytes() As Byte
            Dim ClientPosnDet As New ClientPosnRequest
            Dim objectDT As New DataTable

            ClientPosnDet = Bytes2Struct(Bytes2Process, ClientPosnDet.GetType())
            oRetval = g_oBusLogic.GetSRECommodityMarginSummaryIIData(ClientPosnDet)

            Dim objDT As New DataTable

            If oRetval.bStatus = True Then
                objDT = oRetval.oRetObject
                Dim stRes As New stSRECommodityMarginSummaryResponse
                Dim stObj As stSRECommodityMarginSummary()
                ' The array is fixed at 100 slots. A block with fewer rows keeps default-valued
                ' slots after the last filled one.
                stRes.stSREMgnSummData = New stSRECommodityMarginSummary(99) {}
                ' Gives the number of packets that will be sent. For example, 250 rows give
                ' Ceiling(2.5) = 3.
                stRes.Pktcount = Math.Ceiling(objDT.Rows.Count / 100)

                For i As Integer = 0 To objDT.Rows.Count - 1

                    ' Row i goes into slot i Mod 100. For example, row 205 lands in slot 5 of the
                    ' third packet.
                    Dim APosn As Integer = i Mod 100
                    With stRes.stSREMgnSummData(APosn)
                        .BranchID = CType(objDT.Rows(i)("BranchId"), String).Trim
                        .ClientCode = CType(objDT.Rows(i)("ClientCode"), String).Trim
                        .ClientName = CType(objDT.Rows(i)("ClientName"), String).Trim
                        ' Amounts are scaled by 100 and converted to Long, so they travel as whole
                        ' hundredths. For example, 1500.75 is sent as 150075. The client has to
                        ' divide by 100 to get the value back.
                        .MCXDrCr = CLng(CType(objDT.Rows(i)("MCXDrCr"), Double) * 100)
                        .NCDEXDrCr = CLng(CType(objDT.Rows(i)("NCDEXDrCr"), Double) * 100)
                        .FinalDrCr = CLng(CType(objDT.Rows(i)("FinalDrCr"), Double) * 100)

                        .UncLear = CLng(CType(objDT.Rows(i)("UncLear"), Double) * 100)
                        .Collateral = CLng(CType(objDT.Rows(i)("Collateral"), Double) * 100)
                        .OverallDrCr = CLng(CType(objDT.Rows(i)("OverallDrCr"), Double) * 100)
                        .SPANReq = CLng(CType(objDT.Rows(i)("SPANReq"), Double) * 100)
                        .ExpNoOfTimes = CLng(CType(objDT.Rows(i)("ExpNoOfTimes"), Double) * 100)
                        .M2M = CLng(CType(objDT.Rows(i)("M2M"), Double) * 100)
                        .M2MPerC = CLng(CType(objDT.Rows(i)("M2MPerC"), Double) * 100)
                        .SREMCXSPANMgn = CLng(CType(objDT.Rows(i)("SREMCXMgn"), Double) * 100)
                        .SRENCDEXSPANMgn = CLng(CType(objDT.Rows(i)("SRENCDEXMgn"), Double) * 100)
                        .SecuredUnSecured = CLng(CType(objDT.Rows(i)("SecuredUnSecured"), Double) * 100)

                        ' Sends a block as soon as slot 99 is filled, unless that row is the last
                        ' one. The last row is always left for the final send below, so the final
                        ' packet is never empty when rows exist.
                        If ((i + 1) Mod 100) = 0 Then
                            If i <> objDT.Rows.Count - 1 Then
                                ' Decrements Pktcount before sending, so the value sent is the
                                ' number of packets still to follow. With 250 rows the packets
                                ' carry 2, 1 and then 0. With exactly 200 rows they carry 1 and
                                ' then 0.
                                stRes.Pktcount = stRes.Pktcount - 1
                                SendData2Clients(stRes, MessageCodes.ReqCommodityMarginSummaryII_SRE, SocketID)
                                ' Replaces the array so that rows from the block just sent do not
                                ' reappear in a shorter next block.
                                stRes.stSREMgnSummData = New stSRECommodityMarginSummary(99) {}
                            End If
                        End If

                    End With
                Next
                ' Zero marks the final packet. When the table has no rows, this is the only packet
                ' sent, and all of its slots hold default values.
                stRes.Pktcount = 0


                SendData2Clients(stRes, MessageCodes.ReqCommodityMarginSummaryII_SRE, SocketID)
            Else
                ' Sends the business layer's own message when the data call reports failure.
                SendErrorMsg(SocketID, oRetval.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Commodity Margin Summary II Request", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the summary handler for per-scrip detail rows. It uses the same blocks of 100, the
    ''' same Pktcount countdown and the same error paths.
    ''' </summary>
    Sub ProcessSRECommodityMarginSummaryIIDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim oRetval As New FuncResponse
            Dim RetBytes() As Byte
            Dim ClientPosnDet As New ClientPosnRequest
            Dim objectDT As New DataTable

            ClientPosnDet = Bytes2Struct(Bytes2Process, ClientPosnDet.GetType())
            oRetval = g_oBusLogic.GetSRECommodityMarginSummaryIIDetailsData(ClientPosnDet)

            Dim objDT As New DataTable
            If oRetval.bStatus = True Then
                objDT = oRetval.oRetObject
                Dim stRes As New stSRECommodityMgnSummDetailsResponse
                Dim stObj As stSRECommodityMgnSummDetails()
                stRes.stSRESummData = New stSRECommodityMgnSummDetails(99) {}
                ' This uses the same packet-count formula as the summary handler. For example, 100
                ' rows give 1 packet and 101 rows give 2.
                stRes.Pktcount = Math.Ceiling(objDT.Rows.Count / 100)
                For i As Integer = 0 To objDT.Rows.Count - 1

                    Dim APosn As Integer = i Mod 100
                    With stRes.stSRESummData(APosn)
                        .BranchID = CType(objDT.Rows(i)("BranchId"), String).Trim
                        .ClientCode = CType(objDT.Rows(i)("ClientCode"), String).Trim
                        ' TokenNo is always sent as zero, and no column is read for it.
                        .TokenNo = 0
                        .ScripName = CType(objDT.Rows(i)("ScripName"), String).Trim
                        .Exchange = CType(objDT.Rows(i)("Exchange"), String).Trim
                        .SymbolSeries = CType(objDT.Rows(i)("SymbolSeries"), String).Trim
                        ' Unlike the summary amounts, these values are copied as plain casts with
                        ' no scaling by 100. Rates therefore stay as Single values.
                        .BOD = CType(objDT.Rows(i)("BOD"), Integer)
                        .Rate = CType(objDT.Rows(i)("Rate"), Single)
                        .BuyQty = CType(objDT.Rows(i)("BuyQty"), Long)
                        .BuyAvgRate = CType(objDT.Rows(i)("BuyAvgRate"), Single)
                        .SellQty = CType(objDT.Rows(i)("SellQty"), Long)
                        .SellAvgRate = CType(objDT.Rows(i)("SellAvgRate"), Single)
                        .LastRate = CType(objDT.Rows(i)("LastRate"), Single)
                        .SPANMgn = CType(objDT.Rows(i)("SPANMgn"), Single)
                        .Price_Denominator = CType(objDT.Rows(i)("Price_Denominator"), Single)
                        .Price_Numerator = CType(objDT.Rows(i)("Price_Numerator"), Single)
                        .General_Denominator = CType(objDT.Rows(i)("General_Denominator"), Single)
                        .General_Numerator = CType(objDT.Rows(i)("General_Numerator"), Single)
                        .MktLot = CType(objDT.Rows(i)("MktLot"), Long)

                        ' Sends a block when slot 99 is filled, except at the last row. That last
                        ' row is sent by the final call after the loop.
                        If ((i + 1) Mod 100) = 0 Then
                            If i <> objDT.Rows.Count - 1 Then
                                stRes.Pktcount = stRes.Pktcount - 1
                                SendData2Clients(stRes, MessageCodes.ReqCommodityMarginSummaryIIDetails_SRE, SocketID)
                                ' Clears the block so the next packet starts with default-valued
                                ' slots.
                                stRes.stSRESummData = New stSRECommodityMgnSummDetails(99) {}
                            End If
                        End If

                    End With
                Next
                ' Zero tells the client this is the last detail packet.
                stRes.Pktcount = 0

                SendData2Clients(stRes, MessageCodes.ReqCommodityMarginSummaryIIDetails_SRE, SocketID)
            Else
                SendErrorMsg(SocketID, oRetval.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Logs the exception and then reports a fixed failure text for the details request.
            SendErrorMsg(SocketID, "Unable to Process Commodity Margin Summary II Details Request", MsgCd)
        End Try

    End Sub


#End Region
End Module
