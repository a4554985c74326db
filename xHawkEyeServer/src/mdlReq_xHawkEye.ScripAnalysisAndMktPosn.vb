' Answers client position and scrip analysis requests from a socket: each handler decodes the raw
' request bytes into a request structure, asks g_oBusLogic for the data, and streams the returned
' rows back to the same SocketID in fixed-size packets through SendData2Clients. Depending on the
' handler a packet holds 30, 150 or 200 rows, and its Pktcount tells the receiver how many packets
' still follow, so the last packet of a non-empty result carries 0. A failed business call or any
' exception sends an error message under the incoming message code instead. Option Strict Off lets
' the Double from Math.Ceiling and the Object column values be assigned to typed fields without
' explicit casts.
Option Strict Off
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Net.Sockets
Imports ClientServer.NetFwTypeLib
Imports ClientServer.mdlStructures
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlConstants
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures
Imports ClientServer
Imports xHawkEyeDataLayer
Imports System.Threading.Thread

Partial Module mdlReq_xHawkEye

    ''' <summary>
    ''' Streams scrip analysis detail rows 30 per packet. Example: 65 rows give PktCount 3, so
    ''' packets go out with Pktcount 2 (rows 0-29), 1 (rows 30-59) and 0 (rows 60-64). With no rows
    ''' nothing is sent.
    ''' </summary>
    Public Sub ProcessScripAnalysisDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal pSegment As String, ByVal MsgCd As MessageCodes)
        ' Created before the Try so the Catch block always has an object to read Msg from, even
        ' when decoding fails before the business call returns.
        Dim oResponse As FuncResponse
        oResponse = New FuncResponse
        Try
            Dim sqlString As String
            Dim oClPosnRequest As New ClientPosnRequest
            oClPosnRequest = Bytes2Struct(Bytes2Process, oClPosnRequest.GetType)
            sqlString = String.Empty
            oResponse = g_oBusLogic.GetScripAnalysisDetail(oClPosnRequest)
            If oResponse.bStatus Then
                Dim oStClDtls As stClientDetails
                oStClDtls = oResponse.oRetObject

                Dim bFlag As Boolean = False
                Dim oStClPosition As New stClientPositionResponse
                ' Math.Ceiling returns a Double that is already whole, so the implicit conversion
                ' to Integer does not change it.
                Dim PktCount As Integer = Math.Ceiling(oStClDtls.dtClientData.Rows.Count / 30)
                Dim Counter As Integer

                oStClPosition.Pktcount = PktCount
                ReDim oStClPosition.stClientPosnRespData(29)

                Dim dtClientData As DataTable
                dtClientData = oStClDtls.dtClientData
                Counter = 0
                ' Counter is the slot in the current packet. Slots 0-28 are filled in the Else
                ' branch, and the row that lands in slot 29 completes the packet and triggers the
                ' send.
                For i As Integer = 0 To dtClientData.Rows.Count - 1
                    ' bFlag is cleared here because the packet has just been sent. If the last row
                    ' lands here, the trailing send below is skipped, so exactly 60 rows produce
                    ' two packets with Pktcount 1 and 0.
                    If Counter = 29 Then
                        bFlag = False
                        PktCount = PktCount - 1
                        oStClPosition.Pktcount = PktCount
                        ConvertDtSttoStru(oStClPosition, dtClientData.Rows(i), Counter, 0)
                        ' Both segments send the same message code.
                        If pSegment = "C" Then
                            SendData2Clients(oStClPosition, MessageCodes.SCRIPANALYSIS_DETAILS_RESPONSE, SocketID)
                        ElseIf (pSegment = "F") Then
                            SendData2Clients(oStClPosition, MessageCodes.SCRIPANALYSIS_DETAILS_RESPONSE, SocketID)
                        End If
                        ' A fresh array replaces the sent one, so the next packet does not carry
                        ' rows left over from the previous one.
                        ReDim oStClPosition.stClientPosnRespData(29)
                        Counter = 0
                    Else
                        bFlag = True
                        ConvertDtSttoStru(oStClPosition, dtClientData.Rows(i), Counter, 0)
                        Counter += 1
                    End If

                Next
                ' True only when rows were added after the last full packet, so that partial
                ' packet still has to be sent.
                If bFlag Then
                    PktCount = PktCount - 1
                    oStClPosition.Pktcount = PktCount
                    SendData2Clients(oStClPosition, MessageCodes.SCRIPANALYSIS_DETAILS_RESPONSE, SocketID)
                End If
            Else
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams combined cash scrip quantities 30 per packet. Monetary columns are sent as Long
    ''' values scaled by 100 (for example, a Rate of 123.45 becomes 12345). CLng rounds any
    ''' remaining fraction to the nearest integer.
    ''' </summary>
    Public Sub ProcessCombinedScripCashRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal pSegment As String, ByVal MsgCd As MessageCodes)
        Dim oResponse As FuncResponse
        oResponse = New FuncResponse
        Try
            Dim oClPosnRequest As New ClientPosnRequest
            oClPosnRequest = Bytes2Struct(Bytes2Process, oClPosnRequest.GetType)
            oResponse = g_oBusLogic.GetCashScripQty(oClPosnRequest)
            If oResponse.bStatus Then
                Dim dtScripCash As DataTable
                Dim oStScripCash As stClientPositionResponse
                dtScripCash = oResponse.oRetObject
                oStScripCash = New stClientPositionResponse

                Dim PktCount As Integer = Math.Ceiling(dtScripCash.Rows.Count / 30)

                ReDim oStScripCash.stClientPosnRespData(29)
                For iCtr As Integer = 0 To dtScripCash.Rows.Count - 1
                    ' The slot index wraps every 30 rows, so rows 30-59 reuse slots 0-29 of the
                    ' array that is re-dimensioned after each send.
                    Dim index As Integer = iCtr Mod 30
                    With oStScripCash.stClientPosnRespData(index)
                        .BSEScripCode = dtScripCash.Rows(iCtr)("ScripCodeBSE")
                        .NSEScripCode = dtScripCash.Rows(iCtr)("ScripCodeNSE")
                        .Exchange = dtScripCash.Rows(iCtr)("Inst")
                        .SymbolSeries = dtScripCash.Rows(iCtr)("SymbolSeries")
                        .BOD = dtScripCash.Rows(iCtr)("BOD")
                        .Rate = CLng(CDbl(dtScripCash.Rows(iCtr)("Rate")) * 100)
                        .BuyQty = dtScripCash.Rows(iCtr)("BuyQty")
                        .BuyAvgRate = CLng(CDbl(dtScripCash.Rows(iCtr)("BuyAvgRate")) * 100)
                        .SellQty = dtScripCash.Rows(iCtr)("SellQty")
                        .SellAvgRate = CLng(CDbl(dtScripCash.Rows(iCtr)("SellAvgRate")) * 100)
                        ' The optional columns are read only when the result table contains them.
                        ' Otherwise the field keeps its default from the freshly dimensioned
                        ' array.
                        If dtScripCash.Rows(iCtr).Table.Columns.IndexOf("LastRate") <> -1 Then
                            .LastRate = CLng(CDbl(dtScripCash.Rows(iCtr)("LastRate")) * 100)
                        End If
                        If dtScripCash.Rows(iCtr).Table.Columns.IndexOf("NSEVAR") <> -1 Then
                            ' The NSEVAR value is carried in TokenNo and BSEVAR in NetQty, both
                            ' scaled by 100.
                            .TokenNo = CLng(CDbl(dtScripCash.Rows(iCtr)("NSEVAR")) * 100)
                        End If
                        If dtScripCash.Rows(iCtr).Table.Columns.IndexOf("BSEVAR") <> -1 Then
                            .NetQty = CDbl(dtScripCash.Rows(iCtr)("BSEVAR")) * 100
                        End If
                        If dtScripCash.Rows(iCtr).Table.Columns.IndexOf("BKDPL") <> -1 Then
                            .Bkd = CLng(CDbl(dtScripCash.Rows(iCtr)("BKDPL")) * 100)
                        End If
                        If dtScripCash.Rows(iCtr).Table.Columns.IndexOf("M2M") <> -1 Then
                            .M2M = CLng(CDbl(dtScripCash.Rows(iCtr)("M2M")) * 100)
                        End If
                        If dtScripCash.Rows(iCtr).Table.Columns.IndexOf("BkdM2M") <> -1 Then
                            .BkdM2M = CLng(CDbl(dtScripCash.Rows(iCtr)("BkdM2M")) * 100)
                        End If
                        If dtScripCash.Rows(iCtr).Table.Columns.IndexOf("NoOfClients") <> -1 Then
                            .NoofClient = dtScripCash.Rows(iCtr)("NoOfClients")
                        End If
                        ' Sends a full packet after every 30th row unless that row is the last
                        ' one, in which case the send after the loop handles it, so exactly 60
                        ' rows produce Pktcount 1 and then 0.
                        If (iCtr + 1) Mod 30 = 0 Then
                            If iCtr <> dtScripCash.Rows.Count - 1 Then
                                PktCount = PktCount - 1
                                oStScripCash.Pktcount = PktCount
                                SendData2Clients(oStScripCash, MessageCodes.SCRIPCASH_RESPONSE, SocketID)
                                ReDim oStScripCash.stClientPosnRespData(29)
                            End If
                        End If

                    End With

                Next

                ' Always sends the final packet, even when it is empty. With no rows PktCount
                ' starts at 0, so that single packet carries Pktcount -1.
                PktCount = PktCount - 1
                oStScripCash.Pktcount = PktCount
                SendData2Clients(oStScripCash, MessageCodes.SCRIPCASH_RESPONSE, SocketID)

            Else
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try

    End Sub

    ''' <summary>
    ''' Streams F&amp;O scrip-wise market positions 200 per packet under STMKTPOSNDATA_RESPONSE,
    ''' using the same send-before-last rule as the cash handler.
    ''' </summary>
    Public Sub ProcessFNOScripWiseMktPosnRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oResponse As FuncResponse
        oResponse = New FuncResponse
        Try
            Dim oClPosnRequest As New ClientPosnRequest
            oClPosnRequest = Bytes2Struct(Bytes2Process, oClPosnRequest.GetType)
            oResponse = g_oBusLogic.GetFNOScripMktPosn(oClPosnRequest)
            If oResponse.bStatus Then
                Dim dtScripCash As DataTable
                Dim oStMktPosnResponse As stFNOScripMktPosnResponse
                dtScripCash = oResponse.oRetObject
                oStMktPosnResponse = New stFNOScripMktPosnResponse

                Dim PktCount As Integer = Math.Ceiling(dtScripCash.Rows.Count / 200)

                ReDim oStMktPosnResponse.stMktPosnData(199)
                For iCtr As Integer = 0 To dtScripCash.Rows.Count - 1
                    Dim index As Integer = iCtr Mod 200
                    ' Sets the current remaining count on every row. The value that matters is the
                    ' one set just before each send.
                    oStMktPosnResponse.Pktcount = PktCount
                    With oStMktPosnResponse.stMktPosnData(index)
                        .ScripName = dtScripCash.Rows(iCtr)("ScripName")
                        .ExchQty = dtScripCash.Rows(iCtr)("ExchQty")
                        .OurQty = dtScripCash.Rows(iCtr)("OurQty")
                        ' The percentage is scaled by 100 and converted implicitly to the field
                        ' type, so 12.34 is sent as 1234.
                        .QtyPerC = CDbl(dtScripCash.Rows(iCtr)("QtyPerC")) * 100
                        .NoOfClients = dtScripCash.Rows(iCtr)("NoOfClients")
                        ' A full packet is sent after every 200th row except the last row.
                        ' Example: 450 rows give PktCount 3, and the packets go out with Pktcount
                        ' 2, 1 and 0.
                        If (iCtr + 1) Mod 200 = 0 Then
                            If iCtr <> dtScripCash.Rows.Count - 1 Then
                                PktCount = PktCount - 1
                                oStMktPosnResponse.Pktcount = PktCount
                                SendData2Clients(oStMktPosnResponse, MessageCodes.STMKTPOSNDATA_RESPONSE, SocketID)
                                ReDim oStMktPosnResponse.stMktPosnData(199)
                            End If
                        End If

                    End With

                Next

                PktCount = PktCount - 1
                oStMktPosnResponse.Pktcount = PktCount
                SendData2Clients(oStMktPosnResponse, MessageCodes.STMKTPOSNDATA_RESPONSE, SocketID)

            Else
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams client-level F&amp;O position details for a scrip, 150 rows per packet, as
    ''' CLIENTDETAILS_RESPONSE. Unlike the cash handler, the rate columns are copied without
    ''' scaling.
    ''' </summary>
    Public Sub ProcessFNOScripWiseMktPosnDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim oResponse As FuncResponse
        oResponse = New FuncResponse
        Try
            Dim oClPosnRequest As New ClientPosnRequest
            oClPosnRequest = Bytes2Struct(Bytes2Process, oClPosnRequest.GetType)
            oResponse = g_oBusLogic.GetFNOScripMktPosnDetails(oClPosnRequest)
            If oResponse.bStatus Then
                Dim oDtbl As DataTable = oResponse.oRetObject
                Dim oPosnDataResponse As stClientPositionDataResponse
                oPosnDataResponse = New stClientPositionDataResponse
                With oPosnDataResponse
                    ReDim .stClPosnData(149)
                    ' Starts at the total number of packets and is decremented before each
                    ' intermediate send. Example: 320 rows give 3, then the packets are sent with
                    ' 2, 1 and a final 0.
                    .Pktcount = Math.Ceiling(oDtbl.Rows.Count / 150)
                    For i As Integer = 0 To oDtbl.Rows.Count - 1
                        Dim index As Integer = i Mod 150
                        With .stClPosnData(index)
                            .ClientCode = oDtbl.Rows(i)("ClientCode")
                            .NSEScripCode = oDtbl.Rows(i)("ScripCodeNSE")
                            .SymbolSeries = oDtbl.Rows(i)("SymbolSeries")
                            .BOD = oDtbl.Rows(i)("BOD")
                            .Rate = oDtbl.Rows(i)("Rate")
                            .BuyQty = oDtbl.Rows(i)("BuyQty")
                            .BuyAvgRate = oDtbl.Rows(i)("BuyAvgRate")
                            .SellQty = oDtbl.Rows(i)("SellQty")
                            .SellAvgRate = oDtbl.Rows(i)("SellAvgRate")
                            .LastRate = oDtbl.Rows(i)("LastRate")
                            ' The branch name, when present, is carried in the ClientName field.
                            If oDtbl.Rows(i).Table.Columns.IndexOf("BranchName") <> -1 Then .ClientName = oDtbl.Rows(i)("BranchName")
                            ' The presence of the SpanMgn column is taken to mean that ExposureMgn
                            ' is also present. A DBNull in either margin is sent as 0.
                            If oDtbl.Rows(i).Table.Columns.IndexOf("SpanMgn") <> -1 Then
                                If oDtbl.Rows(i)("SPANMgn") Is System.DBNull.Value Then
                                    .SPANMgn = 0
                                Else
                                    .SPANMgn = oDtbl.Rows(i)("SPANMgn")
                                End If
                                If oDtbl.Rows(i)("ExposureMgn") Is System.DBNull.Value Then
                                    .ExposureMgn = 0
                                Else
                                    .ExposureMgn = oDtbl.Rows(i)("ExposureMgn")
                                End If
                            End If
                            ' Sends after every 150th row unless that row is the last, leaving the
                            ' final block to the send below.
                            If ((i + 1) Mod 150 = 0) Then
                                If (i <> oDtbl.Rows.Count - 1) Then
                                    oPosnDataResponse.Pktcount = oPosnDataResponse.Pktcount - 1
                                    SendData2Clients(oPosnDataResponse, MessageCodes.CLIENTDETAILS_RESPONSE, SocketID)
                                    ReDim oPosnDataResponse.stClPosnData(149)
                                End If
                            End If
                        End With
                    Next
                    ' The closing packet always carries Pktcount 0. It is sent even for an empty
                    ' result, and then it has only default entries.
                    .Pktcount = 0
                    SendData2Clients(oPosnDataResponse, MessageCodes.CLIENTDETAILS_RESPONSE, SocketID)
                End With
            Else
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams a dealer's intra-day client positions 30 per packet, with the message code chosen by
    ''' Segment ("C", "F" or "CF"). The packet boundaries follow the same Counter and bFlag scheme
    ''' as the scrip analysis handler.
    ''' </summary>
    Public Sub ProcessClIntraDealerRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Segment As String, ByVal MsgCd As MessageCodes)
        Dim oResponse As FuncResponse
        oResponse = New FuncResponse
        Try
            Dim oDtrequest As New stDealerIDRequest
            oDtrequest = Bytes2Struct(Bytes2Process, oDtrequest.GetType)

            ' Segment is passed on to the business layer as well as being used to pick the
            ' response code.
            oResponse = g_oBusLogic.GetClIntraTerminalPosn(oDtrequest, Segment)

            If oResponse.bStatus Then
                Dim oStClDtls As stClientDetails
                oStClDtls = oResponse.oRetObject

                Dim bFlag As Boolean = False
                Dim oStClPosition As New stClientPositionResponse
                Dim PktCount As Integer = Math.Ceiling(oStClDtls.dtClientData.Rows.Count / 30)
                Dim Counter As Integer

                oStClPosition.Pktcount = PktCount
                ReDim oStClPosition.stClientPosnRespData(29)

                ' Set once before the loop. Re-dimensioning replaces only the row array, so every
                ' packet carries the same ledger balance.
                oStClPosition.LedgerBalance = oStClDtls.LedgerBal
                Dim dtClientData As DataTable
                dtClientData = oStClDtls.dtClientData
                Counter = 0
                For i As Integer = 0 To dtClientData.Rows.Count - 1
                    If Counter = 29 Then
                        bFlag = False
                        PktCount = PktCount - 1
                        oStClPosition.Pktcount = PktCount
                        ConvertDtSttoStru(oStClPosition, dtClientData.Rows(i), Counter, 0)
                        ' A segment value other than these three sends no full packets.
                        If Segment = "C" Then
                            SendData2Clients(oStClPosition, MessageCodes.DEALER_INTRA_POSN_RESPONSE, SocketID)
                        ElseIf (Segment = "F") Then
                            SendData2Clients(oStClPosition, MessageCodes.DEALER_INTRA_POSN_RESPONSE_F, SocketID)
                        ElseIf (Segment = "CF") Then
                            SendData2Clients(oStClPosition, MessageCodes.DEALER_INTRA_POSN_RESPONSE_C_F, SocketID)
                        End If
                        ReDim oStClPosition.stClientPosnRespData(29)
                        Counter = 0
                    Else
                        bFlag = True
                        ConvertDtSttoStru(oStClPosition, dtClientData.Rows(i), Counter, 0)
                        Counter += 1
                    End If

                Next
                ' The trailing partial packet uses the same segment-to-message-code mapping as the
                ' full packets.
                If bFlag Then
                    PktCount = PktCount - 1
                    oStClPosition.Pktcount = PktCount
                    If Segment = "C" Then
                        SendData2Clients(oStClPosition, MessageCodes.DEALER_INTRA_POSN_RESPONSE, SocketID)
                    ElseIf (Segment = "F") Then
                        SendData2Clients(oStClPosition, MessageCodes.DEALER_INTRA_POSN_RESPONSE_F, SocketID)
                    ElseIf (Segment = "CF") Then
                        SendData2Clients(oStClPosition, MessageCodes.DEALER_INTRA_POSN_RESPONSE_C_F, SocketID)
                    End If
                End If
            Else
                SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, oResponse.Msg, MsgCd)
        End Try

    End Sub

End Module
