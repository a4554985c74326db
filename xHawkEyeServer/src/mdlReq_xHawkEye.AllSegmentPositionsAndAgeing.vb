' Handlers here take a client request from a socket, run a business-layer query and stream the
' result rows back in fixed-size packets. Each handler turns the byte buffer into a request
' structure with Bytes2Struct and calls a g_oBusLogic method that returns a FuncResponse. When
' bStatus is True, the handler copies the DataTable rows into a fixed-length array, sends each
' full array with SendData2Clients and resets it with ReDim. Pktcount counts down from the total
' packet count so the client can tell when the last packet arrives. Failures and exceptions go
' through SendErrorMsg, and exceptions are logged with ErrorLog first.
Imports ClassLibrary.mdlCommon
Imports System.Net.Sockets
Imports ClassLibrary
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeDataLayer
Imports System.Math
Imports ClientServer.mdlCommon
Imports xHawkEyeServer.mdlServer
Imports xHawkEyeServer.mdlCommon
Imports xHawkEyeServer.clsBUSINESSLOGIC

Partial Module mdlReq_xHawkEye


    ''' <summary>
    ''' Segment and IsBOD come from the caller, not from the request bytes. Rows go out in packets
    ''' of 30, and only when IsBOD is True and Segment is "CF"; otherwise the rows are still mapped
    ''' but no data packet is sent.
    ''' </summary>
    Public Sub ProcessNBFCAllClientsCRTRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, _
                                                    ByVal Segment As String, ByVal IsBOD As Boolean, ByVal MsgCd As MessageCodes)
        Try
            Dim oRetStruct As New ClassLibrary.mdlStructure.FuncResponse
            Dim oRequest As New ClientPosnRequest
            Dim oStallClientPosRes As New stClientDetails

            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType)
            oRetStruct = g_oBusLogic.getNBFCAllClientPositionCF(Segment, IsBOD, "", oRequest.LoginID.Trim(), oRequest.ClientCode.Trim())

            If oRetStruct.bStatus = True Then

                ' On success, oRetObject is taken as a stClientDetails, and its dtClientData table
                ' drives the loop below.
                oStallClientPosRes = oRetStruct.oRetObject


                Dim oStClPosRes As New stClientPositionResponse
                Dim bDataRemains As Boolean = False
                Dim Pktcount As Integer = 0

                ' Pktcount starts at the total number of 30-row packets and is decremented before
                ' each send, so the last packet carries 0. Example: 65 rows gives Ceiling(2.17) =
                ' 3, so packets go out marked 2, 1 and 0, and the last one holds rows 60 to 64 in
                ' slots 0 to 4.
                Pktcount = Ceiling(oStallClientPosRes.dtClientData.Rows.Count / 30)
                oStClPosRes.Pktcount = Pktcount
                ' This gives thirty slots, indexes 0 to 29. ReDim without Preserve creates fresh
                ' default entries, so unused slots in a partial packet stay at their defaults.
                ReDim oStClPosRes.stClientPosnRespData(29)

                With oStallClientPosRes.dtClientData
                    Dim iRowCnt As Integer = 0
                    ' iRowCnt is the slot index inside the current packet and is kept apart from
                    ' the table row index RowCnt.
                    For RowCnt = 0 To .Rows.Count - 1
                        ' Slot 29 is the last slot: the row is stored there first, then the full
                        ' packet is sent and both the array and the slot counter are reset.
                        If iRowCnt = 29 Then  'please don't change this...this is required for backend processing to send data....
                            ' False records that the current packet has just been sent. Any later
                            ' row sets it back to True.
                            bDataRemains = False
                            Pktcount = Pktcount - 1
                            oStClPosRes.Pktcount = Pktcount
                            ConvertDtSttoStru(oStClPosRes, .Rows(RowCnt), iRowCnt, False)
                            If IsBOD = True Then
                                If Segment = "CF" Then
                                    SendData2Clients(oStClPosRes, MessageCodes.MSGCD_OPNPOSNRES, SocketID)
                                End If

                            End If

                            ReDim oStClPosRes.stClientPosnRespData(29)

                            iRowCnt = 0
                        Else
                            bDataRemains = True
                            ConvertDtSttoStru(oStClPosRes, .Rows(RowCnt), iRowCnt, False)
                            iRowCnt = iRowCnt + 1
                        End If
                    Next

                End With

                ' When the final row landed in slot 29, its packet was already sent inside the
                ' loop and bDataRemains is False. That happens whenever the row count is a
                ' multiple of 30, including zero rows, and the Else branch then sends the
                ' business-layer message through SendErrorMsg instead of data.
                If bDataRemains = True Then
                    Pktcount = Pktcount - 1
                    oStClPosRes.Pktcount = Pktcount
                    If IsBOD = True Then
                        If Segment = "CF" Then
                            SendData2Clients(oStClPosRes, MessageCodes.MSGCD_OPNPOSNRES, SocketID)

                        End If
                    End If
                Else
                    SendErrorMsg(SocketID, oRetStruct.Msg, MsgCd)
                End If


            Else
                SendErrorMsg(SocketID, oRetStruct.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' Failures in deserialising, in the business call or in row conversion all end here.
            ' The client gets a fixed text under the request's own message code.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Error to Process 'ProcessAllClientsCRTRequest'", MsgCd)
        End Try

    End Sub

    ''' <summary>
    ''' Streams a client's positions across segments in packets of 150 rows under
    ''' MSGCD_CLIENTPOSITIONDATASEGMENTS.
    ''' </summary>
    Public Sub ProcessClientPositionDataAllSegmentsRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oRetStruct As New ClassLibrary.mdlStructure.FuncResponse
        Dim strSegment As String
        Dim oRequest As ClientPositionDataRequest

        Try
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())
            strSegment = ""
            strSegment = oRequest.Segment.Trim()
            ' The trimmed segment is written back only after this call, so the business layer
            ' receives the request exactly as it was deserialised.
            oRetStruct = g_oBusLogic.GetClientPositionDataAllSegments(oRequest)
            oRequest.Segment = strSegment.Trim()

            If oRetStruct.bStatus = True Then
                Dim dt As DataTable
                Dim ostRespData As stClientPositionDataResponse
                dt = oRetStruct.oRetObject

                ostRespData = New stClientPositionDataResponse
                ReDim ostRespData.stClPosnData(149)

                ' The count goes down by one for each packet sent mid-stream, and the final packet
                ' is forced to 0. Example: 320 rows gives 3, so packets go out marked 2 after row
                ' 149 and 1 after row 299, and rows 300 to 319 go out with 0.
                ostRespData.Pktcount = Ceiling(dt.Rows.Count / 150)
                For RowCntr = 0 To dt.Rows.Count - 1
                    Dim IDx As Integer
                    ' The slot index cycles from 0 to 149. After each send, ReDim supplies a new
                    ' array, so every slot within a packet is written at most once.
                    IDx = RowCntr Mod 150
                    With ostRespData.stClPosnData(IDx)
                        ' Columns read with CStr, CInt, CLng or CSng must exist and hold a
                        ' non-null value. A DBNull or a missing column throws and ends the
                        ' response in the Catch, and any packets already sent stay sent.
                        .BranchCode = CStr(dt.Rows(RowCntr)("BranchID"))
                        .ClientCode = CStr(dt.Rows(RowCntr)("ClientCode"))
                        .NSEScripCode = CStr(dt.Rows(RowCntr)("ScripCodeNSE"))
                        .BSEScripCode = CStr(dt.Rows(RowCntr)("ScripCodeBSE"))
                        .SymbolSeries = CStr(dt.Rows(RowCntr)("SymbolSeries"))
                        .Exchange1 = getStrDataIFColExists(dt.Rows(RowCntr), "Exchange")
                        .Series = CStr(dt.Rows(RowCntr)("Series"))
                        .BOD = CInt(dt.Rows(RowCntr)("BOD"))
                        .Rate = CSng(dt.Rows(RowCntr)("Rate"))
                        .BuyQty = CLng(dt.Rows(RowCntr)("BuyQty"))
                        .BuyAvgRate = CSng(dt.Rows(RowCntr)("BuyAvgRate"))
                        .BuyValue = CSng(dt.Rows(RowCntr)("BuyValue"))
                        .SellQty = CLng(dt.Rows(RowCntr)("SellQty"))
                        .SellAvgRate = CSng(dt.Rows(RowCntr)("SellAvgRate"))
                        .SellValue = CSng(dt.Rows(RowCntr)("SellValue"))
                        .LastRate = CSng(dt.Rows(RowCntr)("LastRate"))
                        .NetValue = CSng(dt.Rows(RowCntr)("NetValue"))
                        .SPANMgn = CSng(dt.Rows(RowCntr)("SPANMgn"))      '''' Span Margin
                        .ExposureMgn = CSng(dt.Rows(RowCntr)("ExposureMgn"))
                        ' Expiry is set only when the column exists and holds a date; otherwise
                        ' the slot keeps the default it got from ReDim.
                        If dt.Rows(RowCntr).Table.Columns.IndexOf("Expiry") <> -1 AndAlso IsDate(dt.Rows(RowCntr)("Expiry")) Then
                            .Expiry = D2N(CDate(dt.Rows(RowCntr)("Expiry")))
                        End If

                        .StrikePrice = getNumDataIFColExists(dt.Rows(RowCntr), "StrikePrice")

                        .LiqValue = CSng(dt.Rows(RowCntr)("LiqValue"))
                        .AHCValue = CSng(dt.Rows(RowCntr)("AHCValue"))
                        .HairCut = CSng(dt.Rows(RowCntr)("HairCut"))
                        .Booked = CSng(dt.Rows(RowCntr)("Booked"))
                        .MTM = CSng(dt.Rows(RowCntr)("MTM"))

                        ' AZCat is read from the Category column when that column exists. Without
                        ' the column it gets an empty string instead of an error.
                        If dt.Columns.IndexOf("Category") <> -1 Then
                            .AZCat = CStr(dt.Rows(RowCntr)("Category"))
                        Else
                            .AZCat = ""
                        End If

                        .MktLot = CLng(dt.Rows(RowCntr)("MKTLOT"))
                        ' PND is filled from the column named "PDE".
                        .PND = CSng(dt.Rows(RowCntr)("PDE"))
                        .GND = CSng(dt.Rows(RowCntr)("GND"))


                        ' Filling slot 149 completes a packet. It is sent here unless this is the
                        ' last row, in which case the send after the loop delivers it with 0.
                        ' Example: exactly 300 rows starts at 2, sends once marked 1 after row
                        ' 149, and leaves rows 150 to 299 to the final send.
                        If (RowCntr + 1) Mod 150 = 0 Then

                            If RowCntr <> dt.Rows.Count - 1 Then
                                ostRespData.Pktcount = ostRespData.Pktcount - 1
                                SendData2Clients(ostRespData, MessageCodes.MSGCD_CLIENTPOSITIONDATASEGMENTS, SocketID)
                                ReDim ostRespData.stClPosnData(149)
                            End If
                        End If
                    End With

                Next

                ' One packet marked 0 always closes the stream, even with zero rows, where it
                ' holds 150 default slots.
                ostRespData.Pktcount = 0
                SendData2Clients(ostRespData, MessageCodes.MSGCD_CLIENTPOSITIONDATASEGMENTS, SocketID)

            Else
                SendErrorMsg(SocketID, oRetStruct.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' This reports whatever Msg oRetStruct held when the exception happened: the business
            ' layer's message if the call had returned, otherwise the Msg of a freshly created
            ' FuncResponse.
            SendErrorMsg(SocketID, oRetStruct.Msg, MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' Uses the same 150-row countdown stream as the all-segments handler, but the data comes from
    ''' GetClientPositionSLBM, goes out under MSGCD_CLIENTPOSITIONDATASEGMENTSSLBM and uses its own
    ''' column map.
    ''' </summary>
    Public Sub ProcessClientPositionSLBMRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oRetStruct As New ClassLibrary.mdlStructure.FuncResponse
        Dim strSegment As String
        Dim oRequest As ClientPositionDataRequest

        Try
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())
            strSegment = ""
            strSegment = oRequest.Segment.Trim()
            oRetStruct = g_oBusLogic.GetClientPositionSLBM(oRequest)
            oRequest.Segment = strSegment.Trim()


            If oRetStruct.bStatus = True Then
                Dim dt As DataTable
                Dim ostRespData As stClientPositionDataResponse
                dt = oRetStruct.oRetObject

                ostRespData = New stClientPositionDataResponse
                ReDim ostRespData.stClPosnData(149)
                If oRequest.IsBod = 1 Then
                    ' This runs before any data packet is sent, handing g_slClientsForSummary, the
                    ' client code, the socket and MsgCd to AddSocket2Coll.
                    Call AddSocket2Coll(g_slClientsForSummary, oRequest.ClientCode, SocketID, MsgCd)
                End If
                ostRespData.Pktcount = Ceiling(dt.Rows.Count / 150)
                For RowCntr = 0 To dt.Rows.Count - 1
                    Dim IDx As Integer
                    IDx = RowCntr Mod 150
                    With ostRespData.stClPosnData(IDx)
                        .BranchCode = CStr(dt.Rows(RowCntr)("BranchID"))
                        .ClientCode = CStr(dt.Rows(RowCntr)("ClientCode"))
                        .Category = CStr(dt.Rows(RowCntr)("Category"))
                        ' In this map, ScripCode feeds BSEScripCode, Exchange goes to .Exchange
                        ' rather than .Exchange1, and TokenNo is always 0.
                        .BSEScripCode = CStr(dt.Rows(RowCntr)("ScripCode"))
                        .AZCat = CStr(dt.Rows(RowCntr)("AZCat"))
                        .TokenNo = 0
                        .NSEScripCode = CStr(dt.Rows(RowCntr)("ScripCodeNSE"))
                        .Exchange = getStrDataIFColExists(dt.Rows(RowCntr), "Exchange")
                        .SymbolSeries = CStr(dt.Rows(RowCntr)("SymbolSeries"))
                        ' Series is optional here; a missing column leaves the field at its
                        ' default.
                        If dt.Columns.IndexOf("Series") <> -1 Then
                            .Series = CStr(dt.Rows(RowCntr)("Series"))
                        End If
                        .BOD = CInt(dt.Rows(RowCntr)("BOD"))
                        .Rate = CSng(dt.Rows(RowCntr)("Rate"))
                        .BODValue = CSng(dt.Rows(RowCntr)("BODValue"))
                        .BuyQty = CLng(dt.Rows(RowCntr)("BuyQty"))
                        .BuyAvgRate = CSng(dt.Rows(RowCntr)("BuyAvgRate"))
                        .BuyValue = CSng(dt.Rows(RowCntr)("BuyValue"))
                        .SellQty = CLng(dt.Rows(RowCntr)("SellQty"))
                        .SellAvgRate = CSng(dt.Rows(RowCntr)("SellAvgRate"))
                        .SellValue = CSng(dt.Rows(RowCntr)("SellValue"))
                        .LastRate = CSng(dt.Rows(RowCntr)("LastRate"))
                        .NetValue = CSng(dt.Rows(RowCntr)("NetValue"))
                        ' Margins, expiry, strike price and client name are filled only when the
                        ' SpanMgn column exists. Null margins become 0 instead of throwing.
                        If dt.Rows(RowCntr).Table.Columns.IndexOf("SpanMgn") <> -1 Then
                            If dt.Rows(RowCntr)("SPANMgn") Is DBNull.Value Then
                                .SPANMgn = 0
                            Else
                                .SPANMgn = CSng(dt.Rows(RowCntr)("SPANMgn"))
                            End If
                            If dt.Rows(RowCntr)("ExposureMgn") Is DBNull.Value Then
                                .ExposureMgn = 0
                            Else
                                .ExposureMgn = CSng(dt.Rows(RowCntr)("ExposureMgn"))
                            End If

                            If dt.Rows(RowCntr).Table.Columns.IndexOf("Expiry") <> -1 AndAlso IsDate(dt.Rows(RowCntr)("Expiry")) Then
                                .Expiry = D2N(CDate(dt.Rows(RowCntr)("Expiry")))
                            End If

                            ' The strike value from the row is divided by 100; for example, 250000
                            ' becomes 2500.
                            .StrikePrice = getNumDataIFColExistsDBL(dt.Rows(RowCntr), "StrikePrice") / 100
                            If dt.Rows(RowCntr).Table.Columns.IndexOf("ClientName") <> -1 Then
                                .ClientName = CStr(dt.Rows(RowCntr)("ClientName"))
                            End If
                        End If
                        ' This uses the same flush rule as the all-segments handler: a full packet
                        ' is sent here unless its last slot holds the final row.
                        If (RowCntr + 1) Mod 150 = 0 Then

                            If RowCntr <> dt.Rows.Count - 1 Then
                                ostRespData.Pktcount = ostRespData.Pktcount - 1
                                SendData2Clients(ostRespData, MessageCodes.MSGCD_CLIENTPOSITIONDATASEGMENTSSLBM, SocketID)
                                ReDim ostRespData.stClPosnData(149)
                            End If
                        End If
                    End With

                Next

                ' The closing packet is always marked 0, even when the table is empty.
                ostRespData.Pktcount = 0
                SendData2Clients(ostRespData, MessageCodes.MSGCD_CLIENTPOSITIONDATASEGMENTSSLBM, SocketID)

            Else
                SendErrorMsg(SocketID, oRetStruct.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oRetStruct.Msg, MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' On success, a fixed confirmation text goes out through SendErrorMsg under MSGCD_INSTCOMM
    ''' rather than the request's MsgCd. On failure, the business message goes out under MsgCd.
    ''' </summary>
    Public Sub ProcessUpdateRemarks(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oRetStruct As New ClassLibrary.mdlStructure.FuncResponse
        Dim oUpdateRemarksRequest As stUpdateRemarksRequest
        Try
            oUpdateRemarksRequest = Bytes2Struct(Bytes2Process, oUpdateRemarksRequest.GetType())

            oRetStruct = g_oBusLogic.UpdateRemarks(oUpdateRemarksRequest)
            If oRetStruct.bStatus = True Then
                oRetStruct.Msg = "Data Updated Successfully"

                SendErrorMsg(SocketID, oRetStruct.Msg, MessageCodes.MSGCD_INSTCOMM)

            Else
                SendErrorMsg(SocketID, oRetStruct.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Update Remarks Request", MsgCd)
        End Try
    End Sub


    ''' <summary>
    ''' Streams bill detail rows in packets of 100 under MSGCD_GETBILLDETAILS_RESPONSE.
    ''' </summary>
    Public Sub ProcessGetBillDetails(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oRetStruct As New ClassLibrary.mdlStructure.FuncResponse
        Dim oRequest As New ClientPosnRequest
        Try
            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType)
            oRetStruct = g_oBusLogic.GetBillDetails(oRequest)

            If oRetStruct.bStatus = True Then
                Dim odtbill As DataTable
                odtbill = oRetStruct.oRetObject
                Dim ostbillDetailres As New stBillDetailsResponse
                Dim pktcnt As Integer

                ' pktcnt is decremented before every send, including the last one, and the
                ' struct's Pktcount is only set just before a send. Example: 250 rows gives 3, and
                ' packets go out marked 2, 1 and 0. With zero rows, the single packet goes out
                ' marked -1.
                pktcnt = Ceiling(odtbill.Rows.Count / 100)
                ReDim ostbillDetailres.OStdtBillDetails(99)

                For RowCntr = 0 To odtbill.Rows.Count - 1
                    Dim Idx As Integer
                    Idx = RowCntr Mod 100

                    With ostbillDetailres.OStdtBillDetails(Idx)


                        ' Several fields come from differently named columns: Marker from
                        ' "Marker1", Marker1 from "Marker2", DrAmount from "DebitAmount" and
                        ' Quantity1 from "Qantity1". Every column is read by direct conversion, so
                        ' a null throws.
                        .CrAmount = CDbl(odtbill.Rows(RowCntr)("CrAmount"))
                        .Quantity = CDbl(odtbill.Rows(RowCntr)("Quantity"))
                        .Rate = CDbl(odtbill.Rows(RowCntr)("Rate"))
                        .Datadt = CStr(odtbill.Rows(RowCntr)("Date"))
                        .Marker = CStr(odtbill.Rows(RowCntr)("Marker1"))
                        .ScripCode = CStr(odtbill.Rows(RowCntr)("ScripCode"))
                        .SecurityName = CStr(odtbill.Rows(RowCntr)("SecurityDetails"))
                        .Marker1 = CStr(odtbill.Rows(RowCntr)("Marker2"))
                        .DrAmount = CDbl(odtbill.Rows(RowCntr)("DebitAmount"))
                        .Quantity1 = CDbl(odtbill.Rows(RowCntr)("Qantity1"))
                        .Rate1 = CDbl(odtbill.Rows(RowCntr)("Rate1"))
                        .Datadt1 = CStr(odtbill.Rows(RowCntr)("Date1"))


                        ' A packet is sent mid-loop only when slot 99 is filled and more rows
                        ' follow. Otherwise the send after the loop delivers it.
                        If (RowCntr + 1) Mod 100 = 0 Then
                            If RowCntr <> odtbill.Rows.Count - 1 Then
                                pktcnt = pktcnt - 1
                                ostbillDetailres.Pktcount = pktcnt
                                SendData2Clients(ostbillDetailres, MessageCodes.MSGCD_GETBILLDETAILS_RESPONSE, SocketID)
                                ReDim ostbillDetailres.OStdtBillDetails(99)
                            End If
                        End If
                    End With
                Next
                pktcnt = pktcnt - 1
                ostbillDetailres.Pktcount = pktcnt
                SendData2Clients(ostbillDetailres, MessageCodes.MSGCD_GETBILLDETAILS_RESPONSE, SocketID)
            Else
                SendErrorMsg(SocketID, oRetStruct.Msg, MsgCd)

            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oRetStruct.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams ageing rows in packets of 100. MSGCD_AGEINGREQ, the request code, is also used for
    ''' the data packets.
    ''' </summary>
    Public Sub ProcessAgeingReport(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oRetStruc As New ClassLibrary.mdlStructure.FuncResponse
        Dim oRequest As New stAgeingRequest
        Try

            oRequest = Bytes2Struct(Bytes2Process, oRequest.GetType())


            oRetStruc = g_oBusLogic.GetAgeingReportData(oRequest)

            If oRetStruc.bStatus = True Then
                Dim ageingData As New DataTable
                ageingData = oRetStruc.oRetObject
                Dim stdataResp As New stAgeingResponse

                ReDim stdataResp.stBaseData(99)
                ' This is the same countdown as the position handlers: packets sent mid-stream
                ' carry the decremented total, and the final send is forced to 0.
                stdataResp.Pktcount = Ceiling(ageingData.Rows.Count / 100)
                For RowCntr = 0 To ageingData.Rows.Count - 1
                    Dim Idx As Integer
                    Idx = RowCntr Mod 100

                    With stdataResp.stBaseData(Idx)
                        .ClientCode = CStr(ageingData.Rows(RowCntr)("ClientCode"))

                        ' LedBal and Datadt are optional columns. When one is absent, that field
                        ' keeps its default, and ClientCode is the only required column.
                        If ageingData.Columns.IndexOf("LedBal") <> -1 Then
                            .LedBal = CDbl(ageingData.Rows(RowCntr)("LedBal"))
                        End If
                        If ageingData.Columns.IndexOf("Datadt") <> -1 Then
                            .Datadt = CLng(ageingData.Rows(RowCntr)("Datadt"))
                        End If
                        ' A packet is sent here only after slot 99 is filled and more rows remain.
                        ' Otherwise the send below delivers it.
                        If (RowCntr + 1) Mod 100 = 0 Then
                            If RowCntr <> ageingData.Rows.Count - 1 Then
                                stdataResp.Pktcount = stdataResp.Pktcount - 1
                                SendData2Clients(stdataResp, MessageCodes.MSGCD_AGEINGREQ, SocketID)
                                ReDim stdataResp.stBaseData(99)
                            End If
                        End If
                    End With
                Next
                ' Exactly one closing packet marked 0 is always sent, even when the table is
                ' empty.
                stdataResp.Pktcount = 0
                SendData2Clients(stdataResp, MessageCodes.MSGCD_AGEINGREQ, SocketID)
            Else
                SendErrorMsg(SocketID, oRetStruc.Msg, MsgCd)

            End If
        Catch ex As Exception
            ' Exceptions are logged, and the client receives a fixed text under the request's
            ' message code.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Update Remarks Request", MsgCd)
        End Try

    End Sub

End Module
