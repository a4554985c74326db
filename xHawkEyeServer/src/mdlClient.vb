' Relays a front-end dealer's requests to a socket connection and turns the binary responses that
' come back into log entries, client notifications and updates to shared order and trade
' collections. Connect registers socket events for a dealer key. OnDataRecd hands each received
' chunk to ProcessBytes, which splits the stream into header-plus-body frames and keeps any
' incomplete tail per key in m_cfdBytes until more bytes arrive. ProcessBytesRecd routes each
' frame by RespType to a handler. An order report leads to a trade report request, and the trade
' report then squares off open positions or cancels pending orders. Login replies set the channel
' IDs, and trader-list replies set the ClientType, that SendMsg2Pointer later writes into outgoing
' request headers.
Imports System.Runtime.InteropServices
Imports ClientServer.mdlCommon
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures
Imports PointerStructures.mdlPointer

Public Module mdlClient
    ''' <summary>
    ''' Shared collection of socket clients, created with a fixed host and port and indexed by a
    ''' login or dealer code string; every handler below looks up its connection and ClientSocketID
    ''' through it.
    ''' </summary>
    Public g_oSocClients As New clsSocClients("127.0.0.1", 15001)
    ''' <summary>
    ''' Holds, per dealer key, the unconsumed bytes of a frame that has not fully arrived.
    ''' ProcessBytes puts them in front of the next chunk for that key. A concurrent dictionary
    ''' keeps TryRemove and the indexer assignment atomic when several connections raise events at
    ''' once.
    ''' </summary>
    Private m_cfdBytes As New System.Collections.Concurrent.ConcurrentDictionary(Of String, Byte())

    ''' <summary>
    ''' Guards the fixed-size record loops in the report handlers. The product is taken in Long so a
    ''' large count times size cannot overflow Integer. Example: RespCnt 3 and RespRecSize 40 need
    ''' 120 bytes, so a 100-byte payload throws. A zero count always passes, and a positive count
    ''' with a size of zero or less throws. The exception reaches the caller's Catch and is logged.
    ''' </summary>
    Private Sub CheckRecords(ByVal Bytes2Proc() As Byte, ByVal stRespHdr As RespHeader)
        If stRespHdr.RespCnt > 0 AndAlso (stRespHdr.RespRecSize <= 0 OrElse CLng(stRespHdr.RespCnt) * CLng(stRespHdr.RespRecSize) > Bytes2Proc.Length) Then
            Throw New ArgumentOutOfRangeException("stRespHdr", "Record count and size exceed the payload length.")
        End If
    End Sub

    ''' <summary>
    ''' Builds a ReqHeader, appends the payload and sends it on the socket client keyed by sLoginID.
    ''' Any failure, including an unknown key, is caught and logged.
    ''' </summary>
    Public Function SendMsg2Pointer(ByVal DataPayLoad() As Byte, ByVal MsgCd As PointerMsgCds, Optional ByVal sClCd As String = "", Optional ByVal sLoginID As String = "") As Boolean
        Try
            ' VB string equality treats Nothing as equal to "", so this turns a Nothing argument
            ' into "" before .Length is read below.
            If sLoginID = vbNullString Then sLoginID = ""

            Dim stReqHdr As New ReqHeader
            ' Nothing compares equal to String.Empty here as well. Without a client code only the
            ' front-end user fields are filled. With one, the login ID and the ClientType set by
            ' ProcessVerifyTrader are added too.
            If sClCd = String.Empty Then
                stReqHdr.FELen = sLoginID.Length
                stReqHdr.FEUserID = sLoginID
            Else
                stReqHdr.IDLen = sClCd.Length
                stReqHdr.LoginID = sClCd
                stReqHdr.FELen = sLoginID.Length
                stReqHdr.FEUserID = sLoginID
                stReqHdr.ClientType = gblvarPointer.ClientType
            End If
            stReqHdr.ReqType = MsgCd
            ' CUShort throws OverflowException for payloads over 65535 bytes, so such a request is
            ' logged and never sent.
            stReqHdr.ReqLen = CUShort(DataPayLoad.Length)
            ' The channel IDs come from the socket client, where OnLoginSuccess stores them after
            ' a successful logon. Requests sent before that carry whatever values the client held
            ' at that point.
            stReqHdr.ChannelID_NC = g_oSocClients(sLoginID).ChannelID_NC
            stReqHdr.ChannelID_ND = g_oSocClients(sLoginID).ChannelID_ND
            stReqHdr.ChannelID_BC = g_oSocClients(sLoginID).ChannelID_BC

            Dim ReqBytes() As Byte
            ' The header bytes go first; ReqLen tells the receiver how many payload bytes follow.
            ReqBytes = AddUp(Struct2Bytes(stReqHdr), DataPayLoad)

            g_oSocClients(sLoginID).SendData(ReqBytes)

            g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Sent request with MsgCd " & CByte(MsgCd) & " for Client " & sClCd)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Reassembles frames from a byte stream that may arrive split or merged. A frame is a
    ''' RespHeader, then MsgLen body bytes, then a fixed-size ErrorMessage block when ErrorCode is
    ''' nonzero.
    ''' </summary>
    Private Sub ProcessBytes(ByVal BytesRecd() As Byte, sDlrCode As String)
        Dim SendBytes() As Byte
        ' ConcurrentDictionary rejects a Nothing key, so a missing dealer code is stored under the
        ' empty string.
        Dim sKey As String = If(sDlrCode, String.Empty)
        Try
            SendBytes = BytesRecd
            Dim cfdBytes() As Byte = Nothing
            ' A leftover tail from the previous call is prefixed. Example: 10 stashed bytes plus a
            ' 50-byte chunk give 60 bytes for the loop to parse.
            If m_cfdBytes.TryRemove(sKey, cfdBytes) AndAlso cfdBytes IsNot Nothing AndAlso cfdBytes.Length > 0 Then
                BytesRecd = AddUp(cfdBytes, BytesRecd)
            End If
            ' Each pass consumes one complete frame; the loop ends when nothing is left or the
            ' rest is incomplete.
            While BytesRecd.Length > 0
                Dim stRespHdr As New RespHeader
                Dim iHdrSize As Integer = Marshal.SizeOf(stRespHdr)
                ' Too few bytes to read even the header, so they are stashed under the key and
                ' parsing waits for the next chunk.
                If BytesRecd.Length < iHdrSize Then
                    m_cfdBytes(sKey) = BytesRecd
                    BytesRecd = {}
                    Exit While
                End If
                stRespHdr = Bytes2Struct(BytesRecd, stRespHdr.GetType)
                ' The whole frame must be present before anything is consumed. Example: with
                ' header size H and MsgLen 100, H+100 bytes are needed when ErrorCode is 0, and
                ' H+100 plus the ErrorMessage size otherwise. If fewer are present, the buffer is
                ' stashed unchanged.
                If BytesRecd.Length < stRespHdr.MsgLen + iHdrSize + If(stRespHdr.ErrorCode <> 0, Marshal.SizeOf(New PointerStructures.mdlPointer.ErrorMessage), 0) Then
                    m_cfdBytes(sKey) = BytesRecd
                    BytesRecd = {}
                    Exit While
                Else
                    ' A MsgLen of 0 declares a zero-length array, so an empty body is still
                    ' dispatched.
                    Dim BytesRecd2Proc(stRespHdr.MsgLen - 1) As Byte
                    Array.Copy(BytesRecd, iHdrSize, BytesRecd2Proc, 0, BytesRecd2Proc.Length)
                    ' After this, BytesRecd starts at the byte following the body, which is why
                    ' the error block below is copied from offset 0.
                    BytesRecd = ChopOff(BytesRecd, iHdrSize + stRespHdr.MsgLen)
                    ProcessBytesRecd(sDlrCode, BytesRecd2Proc, stRespHdr)

                    ' An error frame causes two dispatches with the same header: first the body,
                    ' then the trailing ErrorMessage block.
                    If stRespHdr.ErrorCode <> 0 Then
                        Dim iSize As Integer = Marshal.SizeOf(New PointerStructures.mdlPointer.ErrorMessage)
                        ReDim BytesRecd2Proc(iSize - 1)
                        Array.Copy(BytesRecd, 0, BytesRecd2Proc, 0, BytesRecd2Proc.Length)
                        BytesRecd = ChopOff(BytesRecd, iSize)
                        ProcessBytesRecd(sDlrCode, BytesRecd2Proc, stRespHdr)
                    End If
                End If
            End While
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Routes a single frame body to its handler by RespType; response types not listed are
    ''' ignored.
    ''' </summary>
    Private Sub ProcessBytesRecd(ByVal sDlrCode As String, ByVal Bytes2Proc() As Byte, ByVal stRespHdr As RespHeader)
        Try
            Select Case stRespHdr.RespType
                Case PointerMsgCds.ResponseLogon
                    ' On success the channel IDs are stored first and then the raw body is
                    ' forwarded to the dealer's client socket.
                    If stRespHdr.ErrorCode = 0 Then
                        Dim stLoginResp As New LoginResp()
                        stLoginResp = Bytes2Struct(Bytes2Proc, stLoginResp.GetType)
                        OnLoginSuccess(stLoginResp, stRespHdr)
                        SendMsg2Client(g_oSocClients(sDlrCode).ClientSocketID, Bytes2Proc, MessageCodes.PointerRespLogon)
                    Else
                        ' When ErrorCode is nonzero this branch runs for both parts that
                        ' ProcessBytes dispatches. Only a non-empty message is sent to the client
                        ' and ends the connection keyed by the header's FEUserID.
                        Dim stErrorMsg As New PointerStructures.mdlPointer.ErrorMessage
                        stErrorMsg = Bytes2Struct(Bytes2Proc, stErrorMsg.GetType)
                        If stErrorMsg.ErrorMessage <> String.Empty Then
                            SendErrorMsg(g_oSocClients(sDlrCode).ClientSocketID, stErrorMsg.ErrorMessage, MessageCodes.ErrorInLogin)
                            g_oSocClients(stRespHdr.FEUserID).Disconnect()
                        End If
                    End If
                Case PointerMsgCds.ResponseChgPwd
                    Dim stChgPwdResp As New PointerStructures.mdlPointer.ChgPwdResp
                    ' The reply is unmarshalled, but the client receives the original bytes.
                    stChgPwdResp = Bytes2Struct(Bytes2Proc, stChgPwdResp.GetType)
                    SendMsg2Client(g_oSocClients(sDlrCode).ClientSocketID, Bytes2Proc, MessageCodes.PointerRespChgPwd)
                Case PointerMsgCds.ResponseTraderList
                    ProcessVerifyTrader(sDlrCode, Bytes2Proc, stRespHdr)
                Case PointerMsgCds.OrderRep
                    ProcessOrdRep(sDlrCode, Bytes2Proc, stRespHdr)
                Case PointerMsgCds.TradeRep
                    ProcessTrdRep(sDlrCode, Bytes2Proc, stRespHdr)
                Case PointerMsgCds.ResponseOrderConfirmationCM
                    ProcessOrdConfCM(sDlrCode, Bytes2Proc, stRespHdr)
                Case PointerMsgCds.ResponseCancelOrderCM
                    ProcessCancConfCM(sDlrCode, Bytes2Proc, stRespHdr)
                Case PointerMsgCds.ResponseExchangeOrderConfirmationCM
                    ProcessExchOrdConfCM(sDlrCode, Bytes2Proc, stRespHdr)
                Case PointerMsgCds.ResponseExchangeCancelOrderConfirmationCM
                    ProcessExchCancConfCM(sDlrCode, Bytes2Proc, stRespHdr)
                Case PointerMsgCds.ResponseTradeConfirmationCM
                    ProcessTrdConfCM(sDlrCode, Bytes2Proc, stRespHdr)
                Case PointerMsgCds.ResponseOrderConfirmationFO
                    ProcessOrdConfFO(sDlrCode, Bytes2Proc, stRespHdr)
                Case PointerMsgCds.ResponseCancelOrderFO
                    ProcessCancConfFO(sDlrCode, Bytes2Proc, stRespHdr)
                Case PointerMsgCds.ResponseExchangeOrderConfirmationFO
                    ProcessExchOrdConfFO(sDlrCode, Bytes2Proc, stRespHdr)
                Case PointerMsgCds.ResponseExchangeCancelOrderConfirmationFO
                    ProcessExchCancConfFO(sDlrCode, Bytes2Proc, stRespHdr)
                Case PointerMsgCds.ResponseTradeConfirmationFO
                    ProcessTrdConfFO(sDlrCode, Bytes2Proc, stRespHdr)
                Case Else
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the trader-list reply, reports it to the client and records the account type. The
    ''' type is set before OnTraderListReply runs, so any request made from there with a client code
    ''' would carry it in its header.
    ''' </summary>
    Private Sub ProcessVerifyTrader(ByVal sDlrCode As String, ByVal Bytes2Proc() As Byte, ByVal stRespHdr As RespHeader)
        Try
            Dim stTraderListReply As New ITSTraderListReply
            stTraderListReply = Bytes2Struct(Bytes2Proc, stTraderListReply.GetType)
            g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Received Verify Trader response," & stTraderListReply.ToString)
            SendPointerMsg(g_oSocClients(sDlrCode).ClientSocketID, " Received Verify Trader Response", MessageCodes.PointerResp)
            gblvarPointer.ClientType = stTraderListReply.AcctType
            g_oMaalPhodo.OnTraderListReply(stTraderListReply.TraderID, sDlrCode)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Splits the body into RespCnt fixed-size records and adds each one to g_oClOrders under the
    ''' header's LoginID and FEUserID, creating the client entry first when needed. It then asks for
    ''' the same day's trade report, which ProcessTrdRep handles.
    ''' </summary>
    Private Sub ProcessOrdRep(ByVal sDlrCode As String, ByVal Bytes2Proc() As Byte, ByVal stRespHdr As RespHeader)
        Try
            g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Received Order Report")
            SendPointerMsg(g_oSocClients(sDlrCode).ClientSocketID, "Received Order Report", MessageCodes.PointerResp)
            Dim BytesRecd() As Byte

            CheckRecords(Bytes2Proc, stRespHdr)
            For i As Integer = 0 To stRespHdr.RespCnt - 1 Step 1
                ReDim BytesRecd(stRespHdr.RespRecSize - 1)
                ' Record i starts at i * RespRecSize. Example: with 64-byte records, record 2 is
                ' copied from offset 128.
                Array.Copy(Bytes2Proc, i * stRespHdr.RespRecSize, BytesRecd, 0, BytesRecd.Length)

                Dim stOrdRep As New OrderRep
                stOrdRep = Bytes2Struct(BytesRecd, stOrdRep.GetType)
                g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & "," & stOrdRep.ToString)
                If Not g_oClOrders.Contains(stRespHdr.LoginID) Then
                    g_oClOrders.AddClient(stRespHdr.LoginID, stRespHdr.FEUserID)
                End If
                g_oClOrders(stRespHdr.LoginID, stRespHdr.FEUserID).AddOrder(stOrdRep)
            Next
            Dim stTradeReq As New ReportsReq
            stTradeReq.StartTime = Now.Date
            ' Midnight plus one day minus one hour. For any time of day, the window runs from
            ' 00:00 to 23:00 of the current date.
            stTradeReq.EndTime = DateAdd(DateInterval.Hour, -1, DateAdd(DateInterval.Day, 1, Now.Date))
            SendPointerMsg(g_oSocClients(sDlrCode).ClientSocketID, "Sending Trade Report Request", MessageCodes.PointerResp)
            g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Sending Trade Report Request," & stTradeReq.ToString)
            ' LoginID goes out as the client code and FEUserID as the login ID, so the request is
            ' sent on the socket client keyed by FEUserID.
            SendMsg2Pointer(ClientServer.mdlCommon.Struct2Bytes(stTradeReq), PointerMsgCds.TradeReq, stRespHdr.LoginID, stRespHdr.FEUserID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Variant of ProcessTrdRep that builds the trade list from the report records only, without
    ''' adding net-position rows from g_oBusLogic.
    ''' </summary>
    Private Sub ProcessTrdRepOld(ByVal sDlrCode As String, ByVal Bytes2Proc() As Byte, ByVal stRespHdr As RespHeader)
        Try
            g_oClTrades.Clear()
            g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Received Trade Report")
            SendPointerMsg(g_oSocClients(sDlrCode).ClientSocketID, " Received Trade Report", MessageCodes.PointerResp)
            Dim BytesRecd() As Byte
            CheckRecords(Bytes2Proc, stRespHdr)
            For i As Integer = 0 To stRespHdr.RespCnt - 1 Step 1
                ReDim BytesRecd(stRespHdr.RespRecSize - 1)
                Array.Copy(Bytes2Proc, i * stRespHdr.RespRecSize, BytesRecd, 0, BytesRecd.Length)
                Dim stTradeRep As New TradeRep
                stTradeRep = Bytes2Struct(BytesRecd, stTradeRep.GetType)
                g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & "," & stTradeRep.ToString)

                If Not g_oClTrades.Contains(stRespHdr.LoginID) Then
                    g_oClTrades.AddClient(stRespHdr.LoginID, stRespHdr.FEUserID)
                End If
                g_oClTrades(stRespHdr.LoginID, stRespHdr.FEUserID).AddTrade(stTradeRep)
                g_oClOrders(stRespHdr.LoginID, stRespHdr.FEUserID).UpdOrder(stTradeRep)
            Next
            If g_oClOrders(stRespHdr.LoginID, stRespHdr.FEUserID) IsNot Nothing Then
                If g_oClOrders(stRespHdr.LoginID, stRespHdr.FEUserID).NoPendOrds Then
                    g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Initiating SqOff [CM]")
                    SendPointerMsg(g_oSocClients(sDlrCode).ClientSocketID, "Initiating SqOff [CM]", MessageCodes.PointerResp)
                    g_oClTrades(stRespHdr.LoginID, sDlrCode).SqOffOpenPosn(sDlrCode)
                Else
                    g_oClOrders(stRespHdr.LoginID, sDlrCode).CancelAllPend(sDlrCode)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the trade list from the trade report plus database net positions, then chooses the
    ''' closing step. With no pending orders it squares off open positions; otherwise it cancels all
    ''' pending orders. With no order entry for the client it squares off.
    ''' </summary>
    Private Sub ProcessTrdRep(ByVal sDlrCode As String, ByVal Bytes2Proc() As Byte, ByVal stRespHdr As RespHeader)
        Try
            ' Clear empties the whole collection, not just this client, so trades from earlier
            ' reports do not pile up with the new ones.
            g_oClTrades.Clear()
            g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Received Trade Report")
            SendPointerMsg(g_oSocClients(sDlrCode).ClientSocketID, " Received Trade Report", MessageCodes.PointerResp)
            Dim BytesRecd() As Byte
            CheckRecords(Bytes2Proc, stRespHdr)
            For i As Integer = 0 To stRespHdr.RespCnt - 1 Step 1
                ReDim BytesRecd(stRespHdr.RespRecSize - 1)
                Array.Copy(Bytes2Proc, i * stRespHdr.RespRecSize, BytesRecd, 0, BytesRecd.Length)
                Dim stTradeRep As New TradeRep
                stTradeRep = Bytes2Struct(BytesRecd, stTradeRep.GetType)
                g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & "," & stTradeRep.ToString)

                If Not g_oClTrades.Contains(stRespHdr.LoginID) Then
                    g_oClTrades.AddClient(stRespHdr.LoginID, stRespHdr.FEUserID)
                End If
                g_oClTrades(stRespHdr.LoginID, stRespHdr.FEUserID).AddTrade(stTradeRep)
                ' No order entry exists unless an order report was processed for this login, so
                ' the trade update is skipped instead of failing.
                If g_oClOrders(stRespHdr.LoginID, stRespHdr.FEUserID) IsNot Nothing Then
                    g_oClOrders(stRespHdr.LoginID, stRespHdr.FEUserID).UpdOrder(stTradeRep)
                End If
            Next
            Dim l_objResp As New ClassLibrary.mdlStructure.FuncResponse
            ' Net position is fetched by the ClientCode of the socket client keyed by the header's
            ' FEUserID. If bStatus is false, only the report's trades are used.
            l_objResp = g_oBusLogic.GetNetPosition(g_oSocClients(stRespHdr.FEUserID).ClientCode)
            If l_objResp.bStatus Then
                Dim l_DtTrades As New DataTable
                ' The returned object is assigned straight to a DataTable, so a different return
                ' type throws and ends the handler in Catch.
                l_DtTrades = l_objResp.oRetObject

                For i As Integer = 0 To l_DtTrades.Rows.Count - 1
                    Dim l_stTradeRep As New TradeRep
                    ' Each column is converted directly; a DBNull or unconvertible value throws
                    ' and stops the merge for every remaining row. CChar keeps only the first
                    ' character of a string.
                    l_stTradeRep.Exch = CChar(l_DtTrades.Rows(i)("Exch"))
                    l_stTradeRep.ExchType = CChar(l_DtTrades.Rows(i)("ExchType"))
                    l_stTradeRep.ScripCode = CInt(l_DtTrades.Rows(i)("ScripCode"))
                    l_stTradeRep.SNLen = CByte(l_DtTrades.Rows(i)("SNlen"))
                    l_stTradeRep.ScripName = l_DtTrades.Rows(i)("Symbolseries").ToString
                    l_stTradeRep.BuySell = CChar(l_DtTrades.Rows(i)("BuySell"))
                    l_stTradeRep.Qty = CInt(l_DtTrades.Rows(i)("Qty"))
                    l_stTradeRep.Rate = CInt(l_DtTrades.Rows(i)("Rate"))
                    l_stTradeRep.OrgQty = CInt(l_DtTrades.Rows(i)("OrgQty"))
                    l_stTradeRep.PendQty = CInt(l_DtTrades.Rows(i)("PendQty"))
                    l_stTradeRep.ExchOrdID = CLng(l_DtTrades.Rows(i)("ExchOrdID"))

                    g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & "," & l_stTradeRep.ToString)
                    If Not g_oClTrades.Contains(stRespHdr.LoginID) Then
                        g_oClTrades.AddClient(stRespHdr.LoginID, stRespHdr.FEUserID)
                    End If
                    g_oClTrades(stRespHdr.LoginID, stRespHdr.FEUserID).AddTrade(l_stTradeRep)
                    If g_oClOrders(stRespHdr.LoginID, stRespHdr.FEUserID) IsNot Nothing Then
                        g_oClOrders(stRespHdr.LoginID, stRespHdr.FEUserID).UpdOrder(l_stTradeRep)
                    End If
                Next
            End If
            ' Order and trade entries are added under FEUserID, but the close-out calls here index
            ' them by sDlrCode.
            If g_oClOrders(stRespHdr.LoginID, stRespHdr.FEUserID) IsNot Nothing Then
                If g_oClOrders(stRespHdr.LoginID, stRespHdr.FEUserID).NoPendOrds Then
                    g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Initiating SqOff [CM]")
                    SendPointerMsg(g_oSocClients(sDlrCode).ClientSocketID, "Initiating SqOff [CM]", MessageCodes.PointerResp)
                    g_oClTrades(stRespHdr.LoginID, sDlrCode).SqOffOpenPosn(sDlrCode)
                Else
                    g_oClOrders(stRespHdr.LoginID, sDlrCode).CancelAllPend(sDlrCode)
                End If
            Else
                If g_oClTrades IsNot Nothing Then
                    g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Initiating SqOff [CM]")
                    SendPointerMsg(g_oSocClients(sDlrCode).ClientSocketID, "Initiating SqOff [CM]", MessageCodes.PointerResp)
                    g_oClTrades(stRespHdr.LoginID, sDlrCode).SqOffOpenPosn(sDlrCode)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub ProcessOrdConfCM(ByVal sDlrCode As String, ByVal Bytes2Proc() As Byte, ByVal stRespHdr As RespHeader)
        Try
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub ProcessCancConfCM(ByVal sDlrCode As String, ByVal Bytes2Proc() As Byte, ByVal stRespHdr As RespHeader)
        Try
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub ProcessExchOrdConfCM(ByVal sDlrCode As String, ByVal Bytes2Proc() As Byte, ByVal stRespHdr As RespHeader)
        Try
            Dim stExchConf As New ExchConfCM
            stExchConf = Bytes2Struct(Bytes2Proc, stExchConf.GetType)
            g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Recd Place Order Conf from Exch," & stExchConf.ToString)
            SendPointerMsg(g_oSocClients(sDlrCode).ClientSocketID, "Recd Place Order Conf from Exch," & stExchConf.ToString, MessageCodes.PointerResp)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the place-order confirmation, a cancel confirmation is also passed to the client's
    ''' order entry through OnCancConf before the client is notified.
    ''' </summary>
    Private Sub ProcessExchCancConfCM(ByVal sDlrCode As String, ByVal Bytes2Proc() As Byte, ByVal stRespHdr As RespHeader)
        Try
            Dim stExchConf As New ExchConfCM
            stExchConf = Bytes2Struct(Bytes2Proc, stExchConf.GetType)
            g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Recd Cancel Conf from Exch," & stExchConf.ToString)
            g_oClOrders(stRespHdr.LoginID, sDlrCode).OnCancConf(stExchConf, sDlrCode)
            SendPointerMsg(g_oSocClients(sDlrCode).ClientSocketID, ",Recd Cancel Conf from Exch," & stExchConf.ToString, MessageCodes.PointerResp)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Trade confirmations are only logged and relayed; the trade collections are changed only by
    ''' ProcessTrdRep.
    ''' </summary>
    Private Sub ProcessTrdConfCM(ByVal sDlrCode As String, ByVal Bytes2Proc() As Byte, ByVal stRespHdr As RespHeader)

        Try
            Dim stTradeConfirmation As New TradeConfCM
            stTradeConfirmation = Bytes2Struct(Bytes2Proc, stTradeConfirmation.GetType)
            g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Recd Trade Conf from Exch," & stTradeConfirmation.ToString)
            SendPointerMsg(g_oSocClients(sDlrCode).ClientSocketID, ",Recd Trade Conf from Exch," & stTradeConfirmation.ToString, MessageCodes.PointerResp)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub ProcessOrdConfFO(ByVal sDlrCode As String, ByVal Bytes2Proc() As Byte, ByVal stRespHdr As RespHeader)
        Try
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub ProcessCancConfFO(ByVal sDlrCode As String, ByVal Bytes2Proc() As Byte, ByVal stRespHdr As RespHeader)
        Try
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub ProcessExchOrdConfFO(ByVal sDlrCode As String, ByVal Bytes2Proc() As Byte, ByVal stRespHdr As RespHeader)
        Try
            Dim stExchConf As New ExchConfFO
            stExchConf = Bytes2Struct(Bytes2Proc, stExchConf.GetType)
            g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Recd Place Order Conf from Exch," & stExchConf.ToString)
            SendPointerMsg(g_oSocClients(sDlrCode).ClientSocketID, ",Recd Place Order Conf from Exch," & stExchConf.ToString, MessageCodes.PointerResp)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' FO counterpart of ProcessExchCancConfCM, using the ExchConfFO layout.
    ''' </summary>
    Private Sub ProcessExchCancConfFO(ByVal sDlrCode As String, ByVal Bytes2Proc() As Byte, ByVal stRespHdr As RespHeader)
        Try
            Dim stExchConf As New ExchConfFO
            stExchConf = Bytes2Struct(Bytes2Proc, stExchConf.GetType)
            g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Recd Cancel Conf from Exch," & stExchConf.ToString)
            g_oClOrders(stRespHdr.LoginID, sDlrCode).OnCancConf(stExchConf, sDlrCode)
            SendPointerMsg(g_oSocClients(sDlrCode).ClientSocketID, ",Recd Cancel Conf from Exch," & stExchConf.ToString, MessageCodes.PointerResp)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub ProcessTrdConfFO(ByVal sDlrCode As String, ByVal Bytes2Proc() As Byte, ByVal stRespHdr As RespHeader)
        Try
            Dim stTradeConfirmation As New TradeConfFO
            stTradeConfirmation = Bytes2Struct(Bytes2Proc, stTradeConfirmation.GetType)
            g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Recd Trade Conf from Exch," & stTradeConfirmation.ToString)
            SendPointerMsg(g_oSocClients(sDlrCode).ClientSocketID, ",Recd Trade Conf from Exch," & stTradeConfirmation.ToString, MessageCodes.PointerResp)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the three channel IDs onto the socket client for the header's FEUserID, and
    ''' SendMsg2Pointer puts them into every later request header. If no client exists under that
    ''' ID, nothing is stored.
    ''' </summary>
    Private Sub OnLoginSuccess(ByVal stLoginResp As LoginResp, ByVal stRespHdr As RespHeader)
        Try
            If g_oSocClients.Contains(stRespHdr.FEUserID) Then
                g_oSocClients(stRespHdr.FEUserID).ChannelID_NC = stLoginResp.ChannelID_NC
                g_oSocClients(stRespHdr.FEUserID).ChannelID_ND = stLoginResp.ChannelID_ND
                g_oSocClients(stRespHdr.FEUserID).ChannelID_BC = stLoginResp.ChannelID_BC
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Connects the socket client for the dealer key and records the front-end socket ID that the
    ''' handlers use to send status messages back. It then attaches the event handlers, so it must
    ''' run before any data for that key can be parsed.
    ''' </summary>
    Public Sub Connect(ByVal sDlrCode As String, ByVal SocketID As Integer)
        g_oSocClients.Connect(sDlrCode)
        g_oSocClients(sDlrCode).ClientSocketID = SocketID
        AddHandler g_oSocClients(sDlrCode).SocketConnected, AddressOf OnConnection
        AddHandler g_oSocClients(sDlrCode).SocketDisconnected, AddressOf OnDisconnection
        AddHandler g_oSocClients(sDlrCode).DataReceived, AddressOf OnDataRecd
        AddHandler g_oSocClients(sDlrCode).DataSent, AddressOf OnDataSent
    End Sub

    Private Sub OnConnection(ByVal sDlrCode As String)
    End Sub

    Private Sub OnDisconnection(ByVal sDlrCode As String)
    End Sub

    ''' <summary>
    ''' Entry point for raw socket data; a chunk may hold part of a frame or several frames, and
    ''' ProcessBytes sorts that out.
    ''' </summary>
    Private Sub OnDataRecd(ByVal sDlrCode As String, ByVal BytesRecd() As Byte)
        ProcessBytes(BytesRecd, sDlrCode)
    End Sub

    Private Sub OnDataSent(ByVal sDlrCode As String, ByVal BytesSent() As Byte)
    End Sub

End Module
