' Answers client-position and scrip-wise quantity requests that arrive on a socket. Each handler
' decodes the request bytes into a ClientPosnRequest, asks g_oBusLogic for the rows, and streams
' them back to the same SocketID in packets of up to 30 stClientPosnData slots. For a non-empty
' table, each packet's Pktcount counts down and reaches 0 on the last one, which tells the
' receiver the stream is complete. A failed business call or a caught exception becomes one error
' message sent with the request's own message code. Most handlers leave row conversion to
' ConvertDtSttoStru, while ProcessVenClientPosn maps the columns itself.
Partial Module mdlReq_ClientPosition

  ''' <summary>
  ''' Fetches all client positions for the given segment through getAllClientPositionCFUni, passing
  ''' the trimmed client code from the request. Segment "C" replies use
  ''' PA_ClientPositionResponseCFUni, and every other segment value uses
  ''' PA_ClientPositionResponseFNOUni.
  ''' </summary>
  Public Sub ProcessAllClScripWiseQtyRequestUni(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
    Dim udtResponse As New FuncResponse
    Try
      Dim udtRequest As New ClientPosnRequest
      udtRequest = Bytes2Struct(Bytes2Process, udtRequest.GetType)

      udtResponse = g_oBusLogic.getAllClientPositionCFUni(segment, False, udtRequest.ClientCode.Trim)

      If udtResponse.bStatus = True Then
        Dim oStClientData As New stClientDetails
        oStClientData = udtResponse.oRetObject
        Dim bDataAvailable As Boolean = False
        Dim oPosngResp As New stClientPositionResponse
        ' The Integer division yields a Double, and Math.Ceiling turns it into the packet count,
        ' for example 65 rows gives 3. The count is decremented before each send, so the packets
        ' go out numbered 2, 1 and 0.
        Dim iPktCount As Integer = Math.Ceiling(oStClientData.dtClientData.Rows.Count / 30)
        oPosngResp.Pktcount = iPktCount

        Dim dtData As DataTable = oStClientData.dtClientData
        Dim iIndex As Integer = 0
        ' Slots 0 to 29 hold one packet. A fresh array is allocated after every send, so the next
        ' packet starts from default slots instead of the previous packet's rows.
        oPosngResp.stClientPosnRespData = New stClientPosnData(29) {}
        For i As Integer = 0 To dtData.Rows.Count - 1
          ' Slot 29 takes the 30th row, and the full packet is sent at once. For 60 rows, rows 29
          ' and 59 trigger sends with Pktcount 1 and 0, and bDataAvailable is then False, so no
          ' extra packet follows.
          If iIndex = 29 Then
            bDataAvailable = False
            iPktCount -= 1

            oPosngResp.Pktcount = iPktCount
            ' The triggering row is converted before the send, so each full packet carries exactly
            ' 30 rows.
            ConvertDtSttoStru(oPosngResp, dtData.Rows(i), iIndex, False)

            ' Only "C" selects the cash Uni code; any other value, not just an F&O one, falls
            ' through to the FNO Uni code.
            If segment = "C" Then
              SendData2Clients(oPosngResp, MessageCodes.PA_ClientPositionResponseCFUni, SocketID)
            Else
              SendData2Clients(oPosngResp, MessageCodes.PA_ClientPositionResponseFNOUni, SocketID)
            End If
            oPosngResp.stClientPosnRespData = New stClientPosnData(29) {}
            iIndex = 0
          Else
            bDataAvailable = True
            ConvertDtSttoStru(oPosngResp, dtData.Rows(i), iIndex, False)
            iIndex += 1
          End If
        Next

        ' bDataAvailable is True only when rows were added after the last full packet. A tail of 1
        ' to 29 rows is sent here with Pktcount 0, and an empty table sends nothing at all.
        If bDataAvailable = True Then
          iPktCount -= 1
          oPosngResp.Pktcount = iPktCount
          If segment = "C" Then
            SendData2Clients(oPosngResp, MessageCodes.PA_ClientPositionResponseCFUni, SocketID)
          Else
            SendData2Clients(oPosngResp, MessageCodes.PA_ClientPositionResponseFNOUni, SocketID)
          End If
        End If
      Else
        ' The business layer's message is relayed under the caller's message code rather than a
        ' position response code.
        SendErrorMsg(SocketID, udtResponse.Msg, MsgCd)
      End If
    Catch ex As Exception
      ErrorLog(ex)
      ' An exception while decoding, fetching or sending ends the stream, so the client may
      ' already hold some packets before this fixed error text arrives.
      SendErrorMsg(SocketID, "Unable to process All Client Scrip Wise Cash Qty Request", MsgCd)
    End Try
  End Sub

  ''' <summary>
  ''' Uses the same 30-slot countdown paging, but the whole decoded request goes to
  ''' GetAllClScripWiseQtyData, and every packet uses PA_AllClientCashCompositeQtyResponse whatever
  ''' the segment.
  ''' </summary>
  Public Sub ProcessAllClScripWiseQtyRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
    Dim udtResponse As New FuncResponse
    Try
      Dim udtRequest As New ClientPosnRequest
      udtRequest = Bytes2Struct(Bytes2Process, udtRequest.GetType)
      udtResponse = g_oBusLogic.GetAllClScripWiseQtyData(udtRequest)
      If udtResponse.bStatus = True Then
        Dim oStClientData As New stClientDetails
        oStClientData = udtResponse.oRetObject
        Dim bDataAvailable As Boolean = False
        Dim oPosngResp As New stClientPositionResponse
        ' For exactly 30 rows this is 1: row 29 fills the last slot and is sent with Pktcount 0,
        ' and the tail send below is skipped.
        Dim iPktCount As Integer = Math.Ceiling(oStClientData.dtClientData.Rows.Count / 30)
        oPosngResp.Pktcount = iPktCount
        Dim dtData As DataTable = oStClientData.dtClientData
        Dim iIndex As Integer = 0
        oPosngResp.stClientPosnRespData = New stClientPosnData(29) {}
        For i As Integer = 0 To dtData.Rows.Count - 1
          If iIndex = 29 Then
            bDataAvailable = False
            iPktCount -= 1
            oPosngResp.Pktcount = iPktCount
            ConvertDtSttoStru(oPosngResp, dtData.Rows(i), iIndex, False)
            SendData2Clients(oPosngResp, MessageCodes.PA_AllClientCashCompositeQtyResponse, SocketID)
            oPosngResp.stClientPosnRespData = New stClientPosnData(29) {}
            iIndex = 0
          Else
            bDataAvailable = True
            ConvertDtSttoStru(oPosngResp, dtData.Rows(i), iIndex, False)
            iIndex += 1
          End If
        Next

        ' Sends the partial last packet only if rows are pending; unused slots stay at their
        ' defaults.
        If bDataAvailable = True Then
          iPktCount -= 1
          oPosngResp.Pktcount = iPktCount
          SendData2Clients(oPosngResp, MessageCodes.PA_AllClientCashCompositeQtyResponse, SocketID)
        End If
      Else
        SendErrorMsg(SocketID, udtResponse.Msg, MsgCd)
      End If
    Catch ex As Exception
      ErrorLog(ex)
      SendErrorMsg(SocketID, "Unable to process All Client Scrip Wise Cash Qty Request", MsgCd)
    End Try
  End Sub

  ''' <summary>
  ''' Streams the F&amp;O scrip-wise quantities from getScripWiseFNOQty under
  ''' PA_AllClientScripWiseFNOQtyResponse, with the same paging as the handlers above.
  ''' </summary>
  Public Sub ProcessScripWiseFNOQtyRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
    ' Declared without New because only the business call assigns it; the Catch below sends a
    ' fixed text and does not read it.
    Dim udtResponse As FuncResponse

    Try
      Dim udtRequest As New ClientPosnRequest
      udtRequest = Bytes2Struct(Bytes2Process, udtRequest.GetType)
      udtResponse = g_oBusLogic.getScripWiseFNOQty(udtRequest)
      If udtResponse.bStatus = True Then
        Dim oStClientData As New stClientDetails
        oStClientData = udtResponse.oRetObject
        Dim bDataAvailable As Boolean = False
        Dim oPosngResp As New stClientPositionResponse
        Dim iPktCount As Integer = Math.Ceiling(oStClientData.dtClientData.Rows.Count / 30)
        oPosngResp.Pktcount = iPktCount
        Dim dtData As DataTable = oStClientData.dtClientData
        Dim iIndex As Integer = 0
        oPosngResp.stClientPosnRespData = New stClientPosnData(29) {}
        For i As Integer = 0 To dtData.Rows.Count - 1
          If iIndex = 29 Then
            bDataAvailable = False
            iPktCount -= 1
            oPosngResp.Pktcount = iPktCount
            ConvertDtSttoStru(oPosngResp, dtData.Rows(i), iIndex, False)
            SendData2Clients(oPosngResp, MessageCodes.PA_AllClientScripWiseFNOQtyResponse, SocketID)
            oPosngResp.stClientPosnRespData = New stClientPosnData(29) {}
            iIndex = 0
          Else
            bDataAvailable = True
            ConvertDtSttoStru(oPosngResp, dtData.Rows(i), iIndex, False)
            iIndex += 1
          End If
        Next

        ' With 31 rows the loop sends rows 0 to 29 with Pktcount 1, and row 30 alone goes out here
        ' with Pktcount 0.
        If bDataAvailable = True Then
          iPktCount -= 1
          oPosngResp.Pktcount = iPktCount
          SendData2Clients(oPosngResp, MessageCodes.PA_AllClientScripWiseFNOQtyResponse, SocketID)
        End If
      Else
        SendErrorMsg(SocketID, udtResponse.Msg, Msgcd)
      End If
    Catch ex As Exception
      ErrorLog(ex)
      SendErrorMsg(SocketID, "Unable to process All Client Scrip Wise FNO Qty Request", Msgcd)
    End Try
  End Sub

  ''' <summary>
  ''' The business call returns a bare DataTable here rather than stClientDetails, and the columns
  ''' are copied into each slot inline.
  ''' </summary>
  Public Sub ProcessVenClientPosn(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
    Dim udtResponse As New FuncResponse
    Try
      Dim udtRequest As New ClientPosnRequest

      udtRequest = Bytes2Struct(Bytes2Process, udtRequest.GetType)
      udtResponse = g_oBusLogic.GetVenClientPosnData(udtRequest)

      If udtResponse.bStatus = True Then
        Dim dtMain As DataTable
        dtMain = udtResponse.oRetObject

        Dim oPosngResp As New stClientPositionResponse
        ' Pktcount is assigned just before each send, for example 45 rows gives 2, so rows 0 to 29
        ' carry 1 and rows 30 to 44 carry 0.
        Dim iPktCount As Integer = Math.Ceiling(dtMain.Rows.Count / 30)

        Dim Rowcnt As Integer
        oPosngResp.stClientPosnRespData = New stClientPosnData(29) {}

        For iRowIndex As Integer = 0 To dtMain.Rows.Count - 1

          ' The slot is the row index modulo 30, so row 31 lands in slot 1 of the second packet,
          ' and no separate counter has to be reset.
          Rowcnt = iRowIndex Mod 30

          ' These five columns are read unconditionally, so a table without one of them throws and
          ' ends in the Catch. The columns below are read only when present.
          With oPosngResp.stClientPosnRespData(Rowcnt)
            .ClientCode = dtMain.Rows(iRowIndex).Item("ClientCode")
            .BSEScripCode = dtMain.Rows(iRowIndex).Item("BSECode")
            .NSESymbol = dtMain.Rows(iRowIndex).Item("NSESymbol")
            .NSEScripCode = dtMain.Rows(iRowIndex).Item("NSEScripCode")
            .ISINno = Conv2Str(dtMain.Rows(iRowIndex).Item("ISIN"))


            ' IndexOf returns -1 for an absent column, and the field then keeps the default of the
            ' freshly allocated slot.
            If dtMain.Columns.IndexOf("DP") <> -1 Then
              .Dp = dtMain.Rows(iRowIndex).Item("DP")
            End If

            If dtMain.Columns.IndexOf("VB") <> -1 Then
              .VB = dtMain.Rows(iRowIndex).Item("VB")
            End If

            If dtMain.Columns.IndexOf("SR") <> -1 Then
              .SR = dtMain.Rows(iRowIndex).Item("SR")
            End If

            If dtMain.Columns.IndexOf("Funded") <> -1 Then
              .Funded = dtMain.Rows(iRowIndex).Item("Funded")
            End If

            If dtMain.Columns.IndexOf("Collateral") <> -1 Then
              .Coll = dtMain.Rows(iRowIndex).Item("Collateral")
            End If

            If dtMain.Columns.IndexOf("Rate") <> -1 Then
              .Rate = dtMain.Rows(iRowIndex).Item("Rate")
            End If

            If dtMain.Columns.IndexOf("BODValue") <> -1 Then
              ' Sent as Single scaled by 100, for example 123.45 becomes about 12345.
              .BODValue = CSng(dtMain.Rows(iRowIndex).Item("BODValue")) * 100
            End If

            If dtMain.Columns.IndexOf("LTP") <> -1 Then
              .LastRate = CSng(dtMain.Rows(iRowIndex).Item("LTP")) * 100
            End If

          End With

          ' Sends after every 30th row unless that row is the table's last. For exactly 60 rows,
          ' row 29 sends Pktcount 1, and rows 30 to 59 wait for the send after the loop, which
          ' carries 0.
          If (iRowIndex + 1) Mod 30 = 0 Then
            If (iRowIndex = (dtMain.Rows.Count - 1)) = False Then
              iPktCount -= 1
              oPosngResp.Pktcount = iPktCount
              SendData2Clients(oPosngResp, MessageCodes.PA_VenClientPosnResponse, SocketID)
              oPosngResp.stClientPosnRespData = New stClientPosnData(29) {}
            End If
          End If
        Next

        ' This send runs even on an empty table: iPktCount goes from 0 to -1, and one packet of
        ' default slots still goes out.
        iPktCount -= 1
        oPosngResp.Pktcount = iPktCount
        SendData2Clients(oPosngResp, MessageCodes.PA_VenClientPosnResponse, SocketID)

      Else
        SendErrorMsg(SocketID, udtResponse.Msg, MsgCd)
      End If
    Catch ex As Exception
      ErrorLog(ex)
      ' If the exception happens before the business call returns, this text comes from the New
      ' FuncResponse created at the top.
      SendErrorMsg(SocketID, udtResponse.Msg, MsgCd)
    End Try
  End Sub

  ''' <summary>
  ''' Handles a per-client request by passing the trimmed client code, login ID, segment and scrip
  ''' name to getClientFNOQTYPosition. It replies with PA_ClientPositionResponse regardless of
  ''' segment.
  ''' </summary>
  Public Sub ProcessClientWsFNOQTYRequestUni(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
    Dim udtResponse As New FuncResponse
    Try
      Dim udtRequest As New ClientPosnRequest
      udtRequest = Bytes2Struct(Bytes2Process, udtRequest.GetType)
      udtResponse = g_oBusLogic.getClientFNOQTYPosition(udtRequest.ClientCode.Trim, udtRequest.LoginID.Trim, segment, _
                                                        udtRequest.ScripName.Trim)
      ' Runs before the status check, so the grid also records failed lookups. An exception in the
      ' business call or in Trim skips it.
      UpdateGrid(SocketID, "Cash FNO Posn Req For " & udtRequest.ClientCode.Trim, "", "", "")
      If udtResponse.bStatus = True Then
        Dim oStClientData As New stClientDetails
        oStClientData = udtResponse.oRetObject

        Dim bDataAvailable As Boolean = False
        Dim oPosngResp As New stClientPositionResponse
        Dim iPktCount As Integer = Math.Ceiling(oStClientData.dtClientData.Rows.Count / 30)
        oPosngResp.Pktcount = iPktCount

        oPosngResp.stClientPosnRespData = New stClientPosnData(29) {}
        ' Set once; only the slot array is replaced between sends, so every packet of this reply
        ' repeats the same ledger balance.
        oPosngResp.LedgerBalance = oStClientData.LedgerBal
        Dim dtData As DataTable = oStClientData.dtClientData
        Dim iIndex As Integer = 0
        For i As Integer = 0 To dtData.Rows.Count - 1
          If iIndex = 29 Then
            bDataAvailable = False
            iPktCount -= 1

            oPosngResp.Pktcount = iPktCount
            ConvertDtSttoStru(oPosngResp, dtData.Rows(i), iIndex, False)

            SendData2Clients(oPosngResp, MessageCodes.PA_ClientPositionResponse, SocketID)

            oPosngResp.stClientPosnRespData = New stClientPosnData(29) {}
            iIndex = 0
          Else
            bDataAvailable = True
            ConvertDtSttoStru(oPosngResp, dtData.Rows(i), iIndex, False)
            iIndex += 1
          End If
        Next

        If bDataAvailable = True Then
          iPktCount -= 1
          oPosngResp.Pktcount = iPktCount
          SendData2Clients(oPosngResp, MessageCodes.PA_ClientPositionResponse, SocketID)
        End If
      Else
        SendErrorMsg(SocketID, udtResponse.Msg, MsgCd)
      End If

    Catch ex As Exception
      ErrorLog(ex)
      ' The Catch reports udtResponse.Msg, which is still the initial FuncResponse's message if
      ' the failure came before the business call returned.
      SendErrorMsg(SocketID, udtResponse.Msg, MsgCd)
    End Try
  End Sub

  ''' <summary>
  ''' Works like ProcessClientWsFNOQTYRequestUni, except that getClientMCXSXFNOQTYPosition supplies
  ''' the rows and no scrip name is passed. The grid text and response code are the same.
  ''' </summary>
  Public Sub ProcessClientWsMCXSXFNOQTYRequestUni(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal segment As String, ByVal MsgCd As MessageCodes)
    Dim udtResponse As New FuncResponse
    Try
      Dim udtRequest As New ClientPosnRequest
      udtRequest = Bytes2Struct(Bytes2Process, udtRequest.GetType)
      udtResponse = g_oBusLogic.getClientMCXSXFNOQTYPosition(udtRequest.ClientCode.Trim, udtRequest.LoginID.Trim, _
                                                        segment)
      UpdateGrid(SocketID, "Cash FNO Posn Req For " & udtRequest.ClientCode.Trim, "", "", "")
      If udtResponse.bStatus = True Then
        Dim oStClientData As New stClientDetails
        oStClientData = udtResponse.oRetObject

        Dim bDataAvailable As Boolean = False
        Dim oPosngResp As New stClientPositionResponse
        Dim iPktCount As Integer = Math.Ceiling(oStClientData.dtClientData.Rows.Count / 30)
        oPosngResp.Pktcount = iPktCount

        oPosngResp.stClientPosnRespData = New stClientPosnData(29) {}
        ' As in the other per-client handlers, the ledger balance rides on every packet of the
        ' reply.
        oPosngResp.LedgerBalance = oStClientData.LedgerBal
        Dim dtData As DataTable = oStClientData.dtClientData
        Dim iIndex As Integer = 0
        For i As Integer = 0 To dtData.Rows.Count - 1
          If iIndex = 29 Then
            bDataAvailable = False
            iPktCount -= 1

            oPosngResp.Pktcount = iPktCount
            ConvertDtSttoStru(oPosngResp, dtData.Rows(i), iIndex, False)

            SendData2Clients(oPosngResp, MessageCodes.PA_ClientPositionResponse, SocketID)

            oPosngResp.stClientPosnRespData = New stClientPosnData(29) {}
            iIndex = 0
          Else
            bDataAvailable = True
            ConvertDtSttoStru(oPosngResp, dtData.Rows(i), iIndex, False)
            iIndex += 1
          End If
        Next

        If bDataAvailable = True Then
          iPktCount -= 1
          oPosngResp.Pktcount = iPktCount
          SendData2Clients(oPosngResp, MessageCodes.PA_ClientPositionResponse, SocketID)
        End If
      Else
        SendErrorMsg(SocketID, udtResponse.Msg, MsgCd)
      End If

    Catch ex As Exception
      ErrorLog(ex)
      SendErrorMsg(SocketID, udtResponse.Msg, MsgCd)
    End Try
  End Sub

  ''' <summary>
  ''' Segment "C" replies with PA_ClientPositionResponseCF and "F" with
  ''' PA_ClientPositionResponseFNO; no other value is mapped.
  ''' </summary>
  Public Sub ProcessClientWsFNOQTYRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Segment As String, ByVal MsgCd As MessageCodes)
    Dim udtResponse As New FuncResponse
    Try
      Dim udtRequest As New ClientPosnRequest
      udtRequest = Bytes2Struct(Bytes2Process, udtRequest.GetType)
      udtResponse = g_oBusLogic.getClientFNOQTYPosition(udtRequest.ClientCode.Trim, udtRequest.LoginID.Trim, Segment, udtRequest.ScripName.Trim)
      UpdateGrid(SocketID, "Cash FNO Posn Req For " & udtRequest.ClientCode.Trim, "", "", "")
      If udtResponse.bStatus = True Then
        Dim oStClientData As New stClientDetails
        oStClientData = udtResponse.oRetObject

        Dim bDataAvailable As Boolean = False
        Dim oPosngResp As New stClientPositionResponse
        Dim iPktCount As Integer = Math.Ceiling(oStClientData.dtClientData.Rows.Count / 30)
        oPosngResp.Pktcount = iPktCount

        oPosngResp.stClientPosnRespData = New stClientPosnData(29) {}
        oPosngResp.LedgerBalance = oStClientData.LedgerBal
        Dim dtData As DataTable = oStClientData.dtClientData
        Dim iIndex As Integer = 0
        For i As Integer = 0 To dtData.Rows.Count - 1
          If iIndex = 29 Then
            bDataAvailable = False
            iPktCount -= 1

            oPosngResp.Pktcount = iPktCount
            ConvertDtSttoStru(oPosngResp, dtData.Rows(i), iIndex, False)

            ' A segment other than "C" or "F" matches neither branch, so rows are converted and
            ' counted but no packet or error reaches the client.
            If Segment = "C" Then
              SendData2Clients(oPosngResp, MessageCodes.PA_ClientPositionResponseCF, SocketID)
            ElseIf Segment = "F" Then
              SendData2Clients(oPosngResp, MessageCodes.PA_ClientPositionResponseFNO, SocketID)
            End If
            oPosngResp.stClientPosnRespData = New stClientPosnData(29) {}
            iIndex = 0
          Else
            bDataAvailable = True
            ConvertDtSttoStru(oPosngResp, dtData.Rows(i), iIndex, False)
            iIndex += 1
          End If
        Next

        If bDataAvailable = True Then
          iPktCount -= 1
          oPosngResp.Pktcount = iPktCount
          ' Uses the same segment mapping for the partial tail packet, so the whole stream shares
          ' one response code.
          If Segment = "C" Then
            SendData2Clients(oPosngResp, MessageCodes.PA_ClientPositionResponseCF, SocketID)
          ElseIf Segment = "F" Then
            SendData2Clients(oPosngResp, MessageCodes.PA_ClientPositionResponseFNO, SocketID)
          End If
        End If
      Else
        SendErrorMsg(SocketID, udtResponse.Msg, MsgCd)
      End If
    Catch ex As Exception
      ErrorLog(ex)
      ' Any exception, including one thrown while building packets, is logged and answered with
      ' udtResponse.Msg under the request's code.
      SendErrorMsg(SocketID, udtResponse.Msg, MsgCd)
    End Try
  End Sub

End Module
