' Answers client requests for margin, debit, client-list and commodity RMS snapshot reports. The
' dispatcher picks a handler by message code. Each handler decodes the request bytes into a
' structure, asks g_oBusLogic for a DataTable, and streams the rows back to the same socket in
' fixed-size packets. Two packet schemes are used: SendComp/Recs handlers mark the final packet
' with SendComp and give its fill count in Recs, while Pktcount handlers send the number of
' packets still to come and mark the last packet with 0. Most amounts go over multiplied by 100.
' Only the client-list handler keeps state between calls: it gathers a socket's packets until the
' last one arrives, saves them, then replies with data built from them.
Imports ClassLibrary
Imports ClientServer

Public Module mdlReq_EvlaLia
    ''' <summary>
    ''' Routes one received message to its handler by code. Handlers catch and answer their own
    ''' errors, so the result only says whether the code had a case here. It is True even when
    ''' handling failed, including after the outer catch, and False only for a code with no case.
    ''' </summary>
    Public Function ProcessBytesResEvlaLia(ByVal BytesRes As Byte(), ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes) As Boolean
        Dim retFlag As Boolean = True
        Try
            Select Case Msgcd
                Case xHawkEyeStructures.mdlStructures.MessageCodes.ElmeVexMarginDataReq
                    Call ProcessElmeVexMarginDataRequest(BytesRes, SocketID, Msgcd)

                    'maal phodo 22/12/2015
                Case xHawkEyeStructures.mdlStructures.MessageCodes.VelveFenPhodoBrClDetRequest
                    Call ProcessVelveFenPhodoBrClDetails(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.VelveFenPhodoBrClT30DetRequest
                    Call ProcessVelveFenPhodoBrCl_T30_Details(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.VelveFenPhodoBrClT7DetRequest
                    Call ProcessVelveFenPhodoBrCl_T7_Details(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.MaalPhodoClientList
                    Call ProcessClCdDetails(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.stReqElmeVexCashFNOMgnCover
                    Call ProcessElmeVexCashFNOMgnCoverReportRequest(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.stReqElmeVexDebitDetails
                    Call ProcessElmeVexDebitDetailsRequest(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.stReqElmeVexDebitDetailsDt
                    Call ProcessElmeVexDebitDetailsDtRequest(BytesRes, SocketID, Msgcd)
                Case xHawkEyeStructures.mdlStructures.MessageCodes.stComRmsSnapShotReq
                    Call ProcessCommRMSSnapShotRequest(BytesRes, SocketID, Msgcd)
                Case Else
                    retFlag = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Failed to Process ", Msgcd)
        End Try
        Return retFlag
    End Function
    ''' <summary>
    ''' Maps one result row to a margin-data record, trimming every text column. T5, TotalStockAHC
    ''' and PercentStockAHC are read only when the table has those columns; otherwise their fields
    ''' keep their defaults. Failures are logged and rethrown, so one bad row aborts the rest of the
    ''' reply: the caller's catch answers with an exception error after any packets already sent.
    ''' </summary>
    Private Function PopulateStructfromDr_ElmeVexMarginData(ByVal dr As DataRow) As xHawkEyeStructures.mdlStructures.stElmeVexMarginData
        Dim retStruct As xHawkEyeStructures.mdlStructures.stElmeVexMarginData
        retStruct = New xHawkEyeStructures.mdlStructures.stElmeVexMarginData
        Try
            retStruct.ClientCode = dr("ClientCode").ToString.Trim
            retStruct.ClientName = dr("ClientName").ToString.Trim
            retStruct.FamilyCode = dr("FamilyCode").ToString.Trim
            retStruct.FamilyName = dr("FamilyName").ToString.Trim
            retStruct.MainBrCode = dr("MainBranchCode").ToString.Trim
            retStruct.BranchCode = dr("BranchCode").ToString.Trim
            retStruct.Introducer = dr("Introducer").ToString.Trim
            retStruct.Cat = dr("Cat").ToString.Trim
            retStruct.HandledBy = dr("Handle").ToString.Trim
            retStruct.GroupID = dr("GroupID").ToString.Trim
            retStruct.T2T = dr("TtoT").ToString.Trim
            ' Amounts are scaled by 100 to carry two decimals, so 1234.56 becomes 123456. CDbl
            ' throws on DBNull, and the catch below logs it and passes it on.
            retStruct.CurrentBalance = (CDbl(dr("CurrentBalance"))) * 100
            retStruct.SpanMargin = (CDbl(dr("SpanMargin"))) * 100
            retStruct.NetDr = (CDbl(dr("NetDr"))) * 100
            retStruct.T4 = (CDbl(dr("T4"))) * 100
            ' IndexOf returns -1 for a missing column, so tables without T5 pass this step and T5
            ' keeps its default value.
            If (dr.Table.Columns.IndexOf("T5") <> -1) Then
                retStruct.T5 = (CDbl(dr("T5"))) * 100
            End If
            retStruct.T7 = (CDbl(dr("T7"))) * 100
            retStruct.T15 = (CDbl(dr("T15"))) * 100
            retStruct.T30 = (CDbl(dr("T30"))) * 100
            retStruct.ActHold = (CDbl(dr("ActHold"))) * 100
            retStruct.POAHold = (CDbl(dr("POAHold"))) * 100
            retStruct.TotalStock = (CDbl(dr("TotalStock"))) * 100
            retStruct.StockPerc = (CDbl(dr("PercentStock"))) * 100
            retStruct.TZStockValue = (CDbl(dr("TZStockValue"))) * 100
            retStruct.XtoZStock = (CDbl(dr("XtoZStock"))) * 100
            retStruct.XtoZPerStock = (CDbl(dr("XtoZPerStock"))) * 100
            ' The buy, sell, short-sell and Zcat columns go into the generic Remarks fields as
            ' trimmed text, not as scaled numbers.
            retStruct.Remarks1 = dr("BuyAmt").ToString.Trim
            retStruct.Remarks2 = dr("SellAmt").ToString.Trim
            retStruct.Remarks3 = dr("ShortSell").ToString.Trim
            retStruct.Remarks4 = dr("Zcat").ToString.Trim
            If (dr.Table.Columns.IndexOf("TotalStockAHC") <> -1) Then
                retStruct.TotalStockAHC = (CDbl(dr("TotalStockAHC"))) * 100
            End If
            If (dr.Table.Columns.IndexOf("PercentStockAHC") <> -1) Then
                ' Multiplied by 1, so this percentage goes over unscaled, unlike PercentStock
                ' above.
                retStruct.StockPercAHC = (CDbl(dr("PercentStockAHC"))) * 1
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Throw
        End Try
        Return retStruct
    End Function
    ''' <summary>
    ''' Streams margin-data rows in packets of 50 using SendComp and Recs. Each packet is sent as
    ''' soon as it fills, with SendComp true only if its last slot holds the table's last row. A
    ''' partial tail goes out as one more packet, with Recs set to its count. Worked case: 120 rows
    ''' give packets of 50, 50 and 20, with SendComp false, false, true and Recs 50, 50, 20. With
    ''' 100 rows, two full packets go out, the second marked complete, and no tail follows.
    ''' </summary>
    Public Sub ProcessElmeVexMarginDataRequest(ByVal BytesRecd As Byte(), ByVal iSocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim ElmeVexMarginDataReq As xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest = New xHawkEyeStructures.mdlStructures.stEVNOBEXDataRequest()
            ElmeVexMarginDataReq = Bytes2Struct(BytesRecd, ElmeVexMarginDataReq.GetType)
            Dim retElmeVexMgnDt As FuncResponse = g_oBusLogic.ElmeVexMarginData(ElmeVexMarginDataReq)
            Dim dt As DataTable = retElmeVexMgnDt.oRetObject
            ' Slots per packet. Recs starts at this size, so every full packet reports 50 records.
            Const iPacketSize As Short = 50
            Dim ElmeVexMarginDt As xHawkEyeStructures.mdlStructures.stElmeVexMarginDtResponse
            ElmeVexMarginDt = New xHawkEyeStructures.mdlStructures.stElmeVexMarginDtResponse
            ReDim ElmeVexMarginDt.Data(iPacketSize - 1)
            ElmeVexMarginDt.SendComp = False
            ElmeVexMarginDt.Recs = iPacketSize
            If retElmeVexMgnDt.bStatus Then
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim recsProcessed As Integer = 0
                    Dim dr As DataRow
                    For iRow As Integer = 0 To dt.Rows.Count - 1
                        dr = dt.Rows(iRow)
                        ElmeVexMarginDt.Data(recsProcessed) = PopulateStructfromDr_ElmeVexMarginData(dr)
                        recsProcessed = recsProcessed + 1
                        If recsProcessed = iPacketSize Then
                            ' True only when a packet fills exactly on the table's last row. In
                            ' that case recsProcessed drops to 0 and the tail block below sends
                            ' nothing more.
                            ElmeVexMarginDt.SendComp = (dt.Rows.Count = iRow + 1)
                            SendMsg2Client(iSocketID, Struct2Bytes(ElmeVexMarginDt), MsgCd)
                            recsProcessed = 0
                            ' A fresh array for the next packet, so a shorter tail packet carries
                            ' no rows left over from the previous one.
                            ReDim ElmeVexMarginDt.Data(iPacketSize - 1)
                        End If
                    Next
                    ' The partial last packet. Recs tells the client how many leading slots are
                    ' real, since the rest hold default values.
                    If recsProcessed > 0 Then
                        ElmeVexMarginDt.SendComp = True
                        ElmeVexMarginDt.Recs = recsProcessed
                        SendMsg2Client(iSocketID, Struct2Bytes(ElmeVexMarginDt), MsgCd)
                    End If
                Else
                    ' No rows, or no table: one packet with a blank first client code and SendComp
                    ' true, so the client still gets its end marker. Recs stays at 50 here.
                    ElmeVexMarginDt.Data(0).ClientCode = ""
                    ElmeVexMarginDt.SendComp = True
                    SendMsg2Client(iSocketID, Struct2Bytes(ElmeVexMarginDt), MsgCd)
                End If
            Else
                ' bStatus false means the business call itself failed, as opposed to finding no
                ' rows, and the client gets a database error instead of packets.
                SendDBError(MsgCd, iSocketID)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendExcepError(MsgCd, iSocketID)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the client code and branch name from a row. Errors are logged but not rethrown, so a
    ''' bad row still yields a record, holding whatever fields were set before the failure.
    ''' </summary>
    Private Function PopulateStructfromDr_VelveFenPhodoBrCl(ByVal dr As DataRow) As xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodoData
        Dim retStruct As xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodoData
        retStruct = New xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodoData
        Try
            With retStruct
                .ClientCode = dr("ClientCode").ToString.Trim
                .BranchName = dr("BranchName").ToString.Trim
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return retStruct
    End Function
    ''' <summary>
    ''' Uses the same 50-per-packet SendComp/Recs streaming as ProcessElmeVexMarginDataRequest, for
    ''' branch and client rows. Only ClientCode and BranchName are filled for each record.
    ''' </summary>
    Public Sub ProcessVelveFenPhodoBrClDetails(ByVal BytesRecd As Byte(), ByVal iSocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim RepMaalPhodoDataReq As xHawkEyeStructures.mdlStructures.MiretorClientDetReqMaalPhodo = New xHawkEyeStructures.mdlStructures.MiretorClientDetReqMaalPhodo()
            RepMaalPhodoDataReq = Bytes2Struct(BytesRecd, RepMaalPhodoDataReq.GetType)
            ' The request's iTo is passed before iFrom, the order the business method takes them
            ' in.
            Dim retMiretorClientDetRep As FuncResponse = g_oBusLogic.VelveFenPhodoBrClDetails(RepMaalPhodoDataReq.iTo, RepMaalPhodoDataReq.iFrom)
            Dim dt As DataTable = retMiretorClientDetRep.oRetObject
            Const iPacketSize As Short = 50
            Dim MiretorClientDetRep As xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodo
            MiretorClientDetRep = New xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodo
            ReDim MiretorClientDetRep.Data(iPacketSize - 1)
            MiretorClientDetRep.SendComp = False
            MiretorClientDetRep.Recs = iPacketSize
            If retMiretorClientDetRep.bStatus Then
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim recsProcessed As Integer = 0
                    Dim dr As DataRow
                    For iRow As Integer = 0 To dt.Rows.Count - 1
                        dr = dt.Rows(iRow)
                        MiretorClientDetRep.Data(recsProcessed) = PopulateStructfromDr_VelveFenPhodoBrCl(dr)
                        recsProcessed = recsProcessed + 1
                        If recsProcessed = iPacketSize Then
                            MiretorClientDetRep.SendComp = (dt.Rows.Count = iRow + 1)
                            SendMsg2Client(iSocketID, Struct2Bytes(MiretorClientDetRep), MsgCd)
                            recsProcessed = 0
                            ReDim MiretorClientDetRep.Data(iPacketSize - 1)
                        End If
                    Next
                    If recsProcessed > 0 Then
                        MiretorClientDetRep.SendComp = True
                        MiretorClientDetRep.Recs = recsProcessed
                        SendMsg2Client(iSocketID, Struct2Bytes(MiretorClientDetRep), MsgCd)
                    End If
                Else
                    ' An empty result still gets one completed packet with a blank first client
                    ' code.
                    MiretorClientDetRep.Data(0).ClientCode = ""
                    MiretorClientDetRep.SendComp = True
                    SendMsg2Client(iSocketID, Struct2Bytes(MiretorClientDetRep), MsgCd)
                End If
            Else
                SendDBError(MsgCd, iSocketID)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendExcepError(MsgCd, iSocketID)
        End Try
    End Sub
    ''' <summary>
    ''' Handles a client list that arrives over several packets and returns with no reply until the
    ''' last one. On the final packet, the gathered client codes are saved through the delete
    ''' procedure and a bulk copy into MaalPhodoClients. The segment and that table then go to
    ''' VelveFenPhodoFileData, and its rows come back in packets of 50 with the Pktcount countdown.
    ''' The reply always uses MaalPhodoClientList as its message code.
    ''' </summary>
    Private Sub ProcessClCdDetails(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            ' Static, so these lists outlive the call. Each socket has its own list, which gathers
            ' client-list packets until one arrives with SendComplete = 1.
            Static oMaalPhodoClLists As New Dictionary(Of Integer, ArrayList)
            ' One lock over the shared dictionary for the whole method. Packets from every socket
            ' are handled one at a time, including the database work and the reply sent on a final
            ' packet.
            SyncLock oMaalPhodoClLists
            Dim oMaalPhodoClList As ArrayList = Nothing
            ' A socket's first packet creates its list; later packets from the same socket find
            ' the list by socket ID.
            If Not oMaalPhodoClLists.TryGetValue(SocketID, oMaalPhodoClList) Then
                oMaalPhodoClList = New ArrayList
                oMaalPhodoClLists(SocketID) = oMaalPhodoClList
            End If
            Dim oMiretorClientDetRep As xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodo = New xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodo()
            oMiretorClientDetRep = Bytes2Struct(Bytes2Process, oMiretorClientDetRep.GetType)
            ' The packet is stored whole, with all its Data slots. Blank client codes are dropped
            ' later, in GetDataTableMaalPhotoClients.
            oMaalPhodoClList.Add(oMiretorClientDetRep)
            ' Any other value means more packets follow, so the method returns without replying.
            If oMiretorClientDetRep.SendComplete = 1 Then

                Dim dt As DataTable
                Dim objclsADO As New clsADO
                dt = New DataTable
                ' Flattens every packet gathered for this socket into one table of Type,
                ' ClientCode and TypeOfRequest rows, replacing the empty DataTable created just
                ' before.
                dt = GetDataTableMaalPhotoClients(oMaalPhodoClList)

                ' Both save steps run before any reply is built. If either throws, the catch
                ' answers with an error and the list below is not cleared, so the socket's next
                ' packets add to the ones already held.
                objclsADO.BuildNewSQLCommand("PROC_DeleteMaalPhodoClients")
                objclsADO.ExecuteStoredProcedure(g_sConnStr)
                objclsADO.BulkCopy(dt, "MaalPhodoClients", g_sConnStr, 300, 500)
                ' Cleared only after a successful save, so the socket's next batch starts empty.
                ' The socket's entry itself stays in the dictionary.
                oMaalPhodoClList.Clear()

                Dim obj As xHawkEyeStructures.mdlStructures.VelveFenPhodoFile
                ' The segment comes from the final packet, and the table just saved is passed
                ' along as input for the reply data.
                Dim retResPnl_Data As FuncResponse = g_oBusLogic.VelveFenPhodoFileData(oMiretorClientDetRep.Segment, dt)
                If retResPnl_Data.bStatus Then
                    dt = New DataTable
                    dt = retResPnl_Data.oRetObject
                    obj = New xHawkEyeStructures.mdlStructures.VelveFenPhodoFile
                    ' The number of packets to send, counting the current one. Worked case: 120
                    ' rows give Math.Ceiling(2.4) = 3; full packets go out at rows 49 and 99 with
                    ' Pktcount 2 and 1, and the last 20 rows go with Pktcount 0.
                    obj.Pktcount = Math.Ceiling(dt.Rows.Count / 50)
                    obj.eSegmentType = oMiretorClientDetRep.Segment
                    ReDim obj.Data(49)
                    For lCnt As Integer = 0 To dt.Rows.Count - 1
                        ' The slot within the current 50-row packet: row 73 lands in slot 23 of
                        ' the second packet.
                        Dim m As Integer = lCnt Mod 50
                        With obj.Data(m)
                            .ClientCode = dt.Rows(lCnt)("ClientCode").ToString.Trim
                            .AZCat = dt.Rows(lCnt)("AZCat").ToString.Trim
                            .CatCode = dt.Rows(lCnt)("CatCode").ToString.Trim
                            .EachLot = dt.Rows(lCnt)("EachLot").ToString.Trim
                            .InstrumentType = dt.Rows(lCnt)("InstrumentType").ToString.Trim
                            .NSEScripCode = dt.Rows(lCnt)("ScripCodeNSE").ToString.Trim
                            .ScripCode = dt.Rows(lCnt)("ScripCode").ToString.Trim
                            .Status = dt.Rows(lCnt)("Status").ToString.Trim
                            .StrikePrice = dt.Rows(lCnt)("StrikePrice").ToString.Trim
                            .SymbolSeries = dt.Rows(lCnt)("SymbolSeries").ToString.Trim
                            .Series = dt.Rows(lCnt)("Series").ToString.Trim
                            .NewSeries = dt.Rows(lCnt)("NewSeries").ToString.Trim
                            ' CShort, CLng and CInt throw on DBNull or on values out of their
                            ' range, which ends the reply through the catch.
                            .Priority = CShort(dt.Rows(lCnt)("Priority"))
                            ' Expiry passes through CDate before D2N; a DBNull expiry throws in
                            ' CDate.
                            .DataDt = D2N(CDate(dt.Rows(lCnt)("Expiry")))
                            .FutRate = CLng(dt.Rows(lCnt)("FutRate"))
                            .iIdentifier = CShort(dt.Rows(lCnt)("Identifier"))
                            .LastRate = CLng(dt.Rows(lCnt)("LastRate"))
                            .Mgn = CLng(dt.Rows(lCnt)("Mgn"))
                            .MktLot = CInt(dt.Rows(lCnt)("MktLot"))
                            .NetPosition = CLng(dt.Rows(lCnt)("NetPosition"))
                            .LedBal = CLng(dt.Rows(lCnt)("LedBal"))
                            ' Read through getStrDataIFColExists, unlike the other columns, which
                            ' are read directly and throw if missing.
                            .GroupID = getStrDataIFColExists(dt.Rows(lCnt), "GroupID")
                            .Participant = dt.Rows(lCnt)("Participant").ToString.Trim
                        End With
                        If (lCnt + 1) Mod 50 = 0 Then
                            ' A packet that fills on the table's last row is held back here and
                            ' sent below with Pktcount 0, so the final packet is always marked 0.
                            ' With 100 rows, one packet goes out with Pktcount 1, then the second
                            ' with 0.
                            If lCnt <> dt.Rows.Count - 1 Then
                                obj.Pktcount = obj.Pktcount - 1
                                SendData2Clients(obj, xHawkEyeStructures.mdlStructures.MessageCodes.MaalPhodoClientList, SocketID)
                                ' A fresh array, so a shorter last packet carries blank slots
                                ' rather than rows from the previous packet.
                                ReDim obj.Data(49)
                            End If
                        End If
                    Next
                    ' The last packet always carries Pktcount 0. For an empty table the loop never
                    ' runs, and one packet with all slots blank is sent.
                    obj.Pktcount = 0
                    SendData2Clients(obj, xHawkEyeStructures.mdlStructures.MessageCodes.MaalPhodoClientList, SocketID)
                Else
                    ' Business failure: the client gets a no-data message for this request's code
                    ' instead of packets.
                    SendErrorMsg(SocketID, " NO Data Found For Maal Phodo File ", Msgcd)
                End If
            End If
            End SyncLock
        Catch ex As Exception
            ' Logged and answered with an error. A failed conversion in a row, such as DBNull or a
            ' value out of range for CShort, CInt or CLng, or a failed save, ends the reply after
            ' any packets already sent.
            ErrorLog(ex)
            SendExcepError(Msgcd, SocketID)
        End Try
    End Sub
    ''' <summary>
    ''' Same mapping as PopulateStructfromDr_VelveFenPhodoBrCl.
    ''' </summary>
    Private Function PopulateStructfromDr_VelveFenPhodoBrCl_T30(ByVal dr As DataRow) As xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodoData
        Dim retStruct As xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodoData
        retStruct = New xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodoData
        Try
            With retStruct
                .ClientCode = dr("ClientCode").ToString.Trim
                .BranchName = dr("BranchName").ToString.Trim
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return retStruct
    End Function
    ''' <summary>
    ''' Uses the same 50-per-packet SendComp/Recs streaming as ProcessElmeVexMarginDataRequest,
    ''' including the single blank completed packet for an empty result. The business call here
    ''' takes no arguments.
    ''' </summary>
    Public Sub ProcessVelveFenPhodoBrCl_T30_Details(ByVal BytesRecd As Byte(), ByVal iSocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim RepMaalPhodoDataReq As xHawkEyeStructures.mdlStructures.MiretorClientDetReqMaalPhodo = New xHawkEyeStructures.mdlStructures.MiretorClientDetReqMaalPhodo()
            RepMaalPhodoDataReq = Bytes2Struct(BytesRecd, RepMaalPhodoDataReq.GetType)
            Dim retMiretorClientDetRep As FuncResponse = g_oBusLogic.VelveFenPhodoBrCl_T30_Details()
            Dim dt As DataTable = retMiretorClientDetRep.oRetObject
            Const iPacketSize As Short = 50
            Dim MiretorClientDetRep As xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodo
            MiretorClientDetRep = New xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodo
            ReDim MiretorClientDetRep.Data(iPacketSize - 1)
            MiretorClientDetRep.SendComp = False
            MiretorClientDetRep.Recs = iPacketSize
            If retMiretorClientDetRep.bStatus Then
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim recsProcessed As Integer = 0
                    Dim dr As DataRow
                    For iRow As Integer = 0 To dt.Rows.Count - 1
                        dr = dt.Rows(iRow)
                        MiretorClientDetRep.Data(recsProcessed) = PopulateStructfromDr_VelveFenPhodoBrCl_T30(dr)
                        recsProcessed = recsProcessed + 1
                        If recsProcessed = iPacketSize Then
                            MiretorClientDetRep.SendComp = (dt.Rows.Count = iRow + 1)
                            SendMsg2Client(iSocketID, Struct2Bytes(MiretorClientDetRep), MsgCd)
                            recsProcessed = 0
                            ReDim MiretorClientDetRep.Data(iPacketSize - 1)
                        End If
                    Next
                    If recsProcessed > 0 Then
                        MiretorClientDetRep.SendComp = True
                        MiretorClientDetRep.Recs = recsProcessed
                        SendMsg2Client(iSocketID, Struct2Bytes(MiretorClientDetRep), MsgCd)
                    End If
                Else
                    MiretorClientDetRep.Data(0).ClientCode = ""
                    MiretorClientDetRep.SendComp = True
                    SendMsg2Client(iSocketID, Struct2Bytes(MiretorClientDetRep), MsgCd)
                End If
            Else
                ' The business call failed, so the client gets a database error rather than an
                ' empty result.
                SendDBError(MsgCd, iSocketID)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendExcepError(MsgCd, iSocketID)
        End Try
    End Sub
    ''' <summary>
    ''' Same mapping as PopulateStructfromDr_VelveFenPhodoBrCl.
    ''' </summary>
    Private Function PopulateStructfromDr_VelveFenPhodoBrCl_T7(ByVal dr As DataRow) As xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodoData
        Dim retStruct As xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodoData
        retStruct = New xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodoData
        Try
            With retStruct
                .ClientCode = dr("ClientCode").ToString.Trim
                .BranchName = dr("BranchName").ToString.Trim
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return retStruct
    End Function
    ''' <summary>
    ''' Uses the same 50-per-packet SendComp/Recs streaming as ProcessElmeVexMarginDataRequest, with
    ''' rows mapped through PopulateStructfromDr_VelveFenPhodoBrCl_T7. The business call takes no
    ''' arguments.
    ''' </summary>
    Public Sub ProcessVelveFenPhodoBrCl_T7_Details(ByVal BytesRecd As Byte(), ByVal iSocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim RepMaalPhodoDataReq As xHawkEyeStructures.mdlStructures.MiretorClientDetReqMaalPhodo = New xHawkEyeStructures.mdlStructures.MiretorClientDetReqMaalPhodo()
            RepMaalPhodoDataReq = Bytes2Struct(BytesRecd, RepMaalPhodoDataReq.GetType)
            Dim retMiretorClientDetRep As FuncResponse = g_oBusLogic.VelveFenPhodoBrCl_T7_Details()
            Dim dt As DataTable = retMiretorClientDetRep.oRetObject
            Const iPacketSize As Short = 50
            Dim MiretorClientDetRep As xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodo
            MiretorClientDetRep = New xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodo
            ReDim MiretorClientDetRep.Data(iPacketSize - 1)
            MiretorClientDetRep.SendComp = False
            MiretorClientDetRep.Recs = iPacketSize
            If retMiretorClientDetRep.bStatus Then
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim recsProcessed As Integer = 0
                    Dim dr As DataRow
                    For iRow As Integer = 0 To dt.Rows.Count - 1
                        dr = dt.Rows(iRow)
                        MiretorClientDetRep.Data(recsProcessed) = PopulateStructfromDr_VelveFenPhodoBrCl_T7(dr)
                        recsProcessed = recsProcessed + 1
                        If recsProcessed = iPacketSize Then
                            MiretorClientDetRep.SendComp = (dt.Rows.Count = iRow + 1)
                            SendMsg2Client(iSocketID, Struct2Bytes(MiretorClientDetRep), MsgCd)
                            recsProcessed = 0
                            ReDim MiretorClientDetRep.Data(iPacketSize - 1)
                        End If
                    Next
                    If recsProcessed > 0 Then
                        MiretorClientDetRep.SendComp = True
                        MiretorClientDetRep.Recs = recsProcessed
                        SendMsg2Client(iSocketID, Struct2Bytes(MiretorClientDetRep), MsgCd)
                    End If
                Else
                    MiretorClientDetRep.Data(0).ClientCode = ""
                    MiretorClientDetRep.SendComp = True
                    SendMsg2Client(iSocketID, Struct2Bytes(MiretorClientDetRep), MsgCd)
                End If
            Else
                ' The business call failed, so the client gets a database error rather than an
                ' empty result.
                SendDBError(MsgCd, iSocketID)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendExcepError(MsgCd, iSocketID)
        End Try
    End Sub
    ''' <summary>
    ''' Turns the gathered client-list packets into one DataTable for the bulk copy. Each non-blank
    ''' client code becomes a row tagged with its packet's Segment as Type and MaalPhodoType as
    ''' TypeOfRequest. Blank codes, such as unused fixed-array slots, are skipped. Two packets with
    ''' 50 and 12 non-blank codes give 62 rows, in packet order. On any error it logs and returns
    ''' Nothing rather than a partial table.
    ''' </summary>
    Private Function GetDataTableMaalPhotoClients(ByVal alData As ArrayList) As DataTable
        Dim dt As New DataTable
        Try
            dt.Columns.Add("Type", GetType(Int16))
            dt.Columns.Add("ClientCode", GetType(String))
            dt.Columns.Add("TypeOfRequest", GetType(Integer))

            Dim oData As xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodo
            oData = New xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodo()

            For iCnt As Integer = 0 To alData.Count - 1
                oData = CType(alData.Item(iCnt), xHawkEyeStructures.mdlStructures.MiretorClientDetRepMaalPhodo)
                For jCnt As Integer = 0 To oData.Data.GetUpperBound(0)
                    ' Only codes that are not empty strings are kept; the code is trimmed only
                    ' after this check, when it is stored.
                    If oData.Data(jCnt).ClientCode <> "" Then
                        Dim dr As DataRow
                        dr = dt.Rows.Add
                        dr("Type") = oData.Segment
                        dr("ClientCode") = oData.Data(jCnt).ClientCode.Trim.ToString
                        dr("TypeOfRequest") = oData.MaalPhodoType
                    End If
                Next
            Next
            ' Marks the added rows as unchanged; the rows remain in the table.
            dt.AcceptChanges()
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
        Return dt
    End Function


    ''' <summary>
    ''' Streams cash and F&amp;O margin-cover rows in packets of 100, using the Pktcount countdown
    ''' described in ProcessClCdDetails. The response holder is declared before the Try, so the
    ''' catch can still send its Msg. That Msg is whatever the business call returned, or a new
    ''' FuncResponse's Msg if the failure came before the call.
    ''' </summary>
    Public Sub ProcessElmeVexCashFNOMgnCoverReportRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim retResElmeVexCashFNOMgnCover As FuncResponse = New FuncResponse()
        Try
            Dim ReqElmeVexCashFNOMgnCover As New xHawkEyeStructures.mdlStructures.ClientPosnRequest()
            ReqElmeVexCashFNOMgnCover = Bytes2Struct(Bytes2Process, ReqElmeVexCashFNOMgnCover.GetType)
            retResElmeVexCashFNOMgnCover = g_oBusLogic.GetElmeVexCashFNOMgnCoverData(ReqElmeVexCashFNOMgnCover)
            If retResElmeVexCashFNOMgnCover.bStatus Then
                Dim dt As DataTable = New DataTable()
                dt = retResElmeVexCashFNOMgnCover.oRetObject
                Dim ResElmeVexCashFNOMgnCover As xHawkEyeStructures.mdlStructures.stElmeVexCashFNOMgnCoverResponse
                ResElmeVexCashFNOMgnCover = New xHawkEyeStructures.mdlStructures.stElmeVexCashFNOMgnCoverResponse()
                ReDim ResElmeVexCashFNOMgnCover.stElmeVexCashFNOMgnCover(100 - 1)
                ' Worked case: 250 rows give Math.Ceiling(2.5) = 3. Full packets go out at rows 99
                ' and 199 with PktCount 2 and 1, and the last 50 rows go with 0.
                ResElmeVexCashFNOMgnCover.PktCount = Math.Ceiling(dt.Rows.Count / 100)
                For iRow As Integer = 0 To dt.Rows.Count - 1
                    Dim m As Integer = iRow Mod 100
                    With ResElmeVexCashFNOMgnCover.stElmeVexCashFNOMgnCover(m)
                        ' These three text columns are assigned without ToString or Trim, so a
                        ' DBNull here fails the conversion and ends in the catch.
                        .BranchID = dt.Rows(iRow)("BranchID")
                        .ClientCode = dt.Rows(iRow)("ClientCode")
                        .ClientName = dt.Rows(iRow)("ClientName")
                        ' Amounts follow the same scaling by 100 as the margin data, so a cover of
                        ' 45.5 goes over as 4550.
                        .CashCoverPerc = CDbl(dt.Rows(iRow)("CashCoverPerc")) * 100
                        .CashFNOMarginCover = CDbl(dt.Rows(iRow)("CashFNOMarginCover")) * 100
                        .FNOM2MPerc = CDbl(dt.Rows(iRow)("FNOM2MPerc")) * 100
                        .OptProfitLoss = CDbl(dt.Rows(iRow)("OptProfitLoss")) * 100
                        .BODOptBuyVal = CDbl(dt.Rows(iRow)("BODOptBuyVal")) * 100
                        .BODOptSellVal = CDbl(dt.Rows(iRow)("BODOptSellVal")) * 100
                    End With
                    'Send Packet of 100
                    If (iRow + 1) Mod 100 = 0 Then
                        ' A packet that fills on the table's last row is not sent here; the final
                        ' send below carries it with PktCount 0.
                        If iRow <> dt.Rows.Count - 1 Then
                            ResElmeVexCashFNOMgnCover.PktCount = ResElmeVexCashFNOMgnCover.PktCount - 1
                            SendData2Clients(ResElmeVexCashFNOMgnCover, xHawkEyeStructures.mdlStructures.MessageCodes.stReqElmeVexCashFNOMgnCover, SocketID)
                            ReDim ResElmeVexCashFNOMgnCover.stElmeVexCashFNOMgnCover(100 - 1)
                        End If
                    End If
                Next
                'FINALLY SEND DATA (LAST PACKET) :
                ResElmeVexCashFNOMgnCover.PktCount = 0
                SendData2Clients(ResElmeVexCashFNOMgnCover, xHawkEyeStructures.mdlStructures.MessageCodes.stReqElmeVexCashFNOMgnCover, SocketID)
            Else
                ' The business layer's own message is passed through to the client.
                SendErrorMsg(SocketID, retResElmeVexCashFNOMgnCover.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, retResElmeVexCashFNOMgnCover.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams debit details in packets of 50 with the Pktcount countdown, reusing the margin-data
    ''' response type and its Data records. Column names differ from the margin data, such as
    ''' CurrBal and SPAN, and only branch, family, balance, holding, stock and T-bucket fields are
    ''' filled. HandledBy and GroupId go through ToString, which turns DBNull into empty text.
    ''' BranchCode and FamilyCode are assigned directly, so a DBNull in either fails and the catch
    ''' replies with an error.
    ''' </summary>
    Public Sub ProcessElmeVexDebitDetailsRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim retRes As FuncResponse = New FuncResponse()
        Try
            Dim ReqElmeVexDebitDetails As New xHawkEyeStructures.mdlStructures.ClientPosnRequest()
            ReqElmeVexDebitDetails = Bytes2Struct(Bytes2Process, ReqElmeVexDebitDetails.GetType)
            retRes = g_oBusLogic.GetElmeVexDebitDetailsData(ReqElmeVexDebitDetails)
            If retRes.bStatus Then
                Dim dt As DataTable = New DataTable()
                dt = retRes.oRetObject
                Dim ResElmeVexDebitDetails As xHawkEyeStructures.mdlStructures.stElmeVexMarginDtResponse
                ResElmeVexDebitDetails = New xHawkEyeStructures.mdlStructures.stElmeVexMarginDtResponse()
                ReDim ResElmeVexDebitDetails.Data(50 - 1)
                ' Worked case: 130 rows give 3. Full packets go out after rows 49 and 99 with
                ' Pktcount 2 and 1, and the last 30 rows go with 0.
                ResElmeVexDebitDetails.Pktcount = Math.Ceiling(dt.Rows.Count / 50)
                For iRow As Integer = 0 To dt.Rows.Count - 1
                    Dim m As Integer = iRow Mod 50
                    With ResElmeVexDebitDetails.Data(m)
                        .BranchCode = dt.Rows(iRow)("BranchCode")
                        .FamilyCode = dt.Rows(iRow)("FamilyCode")
                        .CurrentBalance = CDbl(dt.Rows(iRow)("CurrBal")) * 100
                        .SpanMargin = CDbl(dt.Rows(iRow)("SPAN")) * 100
                        .NetDr = CDbl(dt.Rows(iRow)("NetDr")) * 100
                        .ActHold = CDbl(dt.Rows(iRow)("ActHold")) * 100
                        .POAHold = CDbl(dt.Rows(iRow)("POAHold")) * 100
                        .TotalStock = CDbl(dt.Rows(iRow)("TotalStock")) * 100
                        .HandledBy = dt.Rows(iRow)("HandledBy").ToString
                        .GroupID = dt.Rows(iRow)("GroupId").ToString
                        .T4 = CDbl(dt.Rows(iRow)("T4")) * 100
                        .T7 = CDbl(dt.Rows(iRow)("T7")) * 100
                        .T15 = CDbl(dt.Rows(iRow)("T15")) * 100
                        .T30 = CDbl(dt.Rows(iRow)("T30")) * 100
                    End With
                    'Send Packet of 50
                    If (iRow + 1) Mod 50 = 0 Then
                        ' A packet that fills on the table's last row is held back and sent below
                        ' with Pktcount 0.
                        If iRow <> dt.Rows.Count - 1 Then
                            ResElmeVexDebitDetails.Pktcount = ResElmeVexDebitDetails.Pktcount - 1
                            SendData2Clients(ResElmeVexDebitDetails, xHawkEyeStructures.mdlStructures.MessageCodes.stReqElmeVexDebitDetails, SocketID)
                            ReDim ResElmeVexDebitDetails.Data(50 - 1)
                        End If
                    End If
                Next
                'FINALLY SEND DATA (LAST PACKET) :
                ResElmeVexDebitDetails.Pktcount = 0
                SendData2Clients(ResElmeVexDebitDetails, xHawkEyeStructures.mdlStructures.MessageCodes.stReqElmeVexDebitDetails, SocketID)
            Else
                SendErrorMsg(SocketID, retRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, retRes.Msg, Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' The client-level variant of ProcessElmeVexDebitDetailsRequest, with the same 50-row packets
    ''' and Pktcount countdown. It reads another set of column names (CurBal, NetDebit, ActHld,
    ''' POAHld, TotalStk, NakedDr) and also fills PctStock, NakedDebit, Total and Cat. Text columns
    ''' other than HandledBy and GroupId are assigned directly, so a DBNull in them ends in the
    ''' catch.
    ''' </summary>
    Public Sub ProcessElmeVexDebitDetailsDtRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Dim retRes As FuncResponse = New FuncResponse()
        Try
            Dim ReqElmeVexDebitDetails As New xHawkEyeStructures.mdlStructures.ClientPosnRequest()
            ReqElmeVexDebitDetails = Bytes2Struct(Bytes2Process, ReqElmeVexDebitDetails.GetType)
            retRes = g_oBusLogic.GetElmeVexDebitDetailsDtData(ReqElmeVexDebitDetails)
            If retRes.bStatus Then
                Dim dt As DataTable = New DataTable()
                dt = retRes.oRetObject
                Dim ResElmeVexDebitDetailsDt As xHawkEyeStructures.mdlStructures.stElmeVexMarginDtResponse
                ResElmeVexDebitDetailsDt = New xHawkEyeStructures.mdlStructures.stElmeVexMarginDtResponse()
                ReDim ResElmeVexDebitDetailsDt.Data(50 - 1)
                ResElmeVexDebitDetailsDt.Pktcount = Math.Ceiling(dt.Rows.Count / 50)
                For iRow As Integer = 0 To dt.Rows.Count - 1
                    Dim m As Integer = iRow Mod 50
                    With ResElmeVexDebitDetailsDt.Data(m)
                        .ClientCode = dt.Rows(iRow)("ClientCode")
                        .ClientName = dt.Rows(iRow)("ClientName")
                        .FamilyCode = dt.Rows(iRow)("FamilyCode")
                        .FamilyName = dt.Rows(iRow)("FamilyName")
                        .BranchCode = dt.Rows(iRow)("BranchCode")
                        .CurrentBalance = CDbl(dt.Rows(iRow)("CurBal")) * 100
                        .SpanMargin = CDbl(dt.Rows(iRow)("SPAN")) * 100
                        .NetDr = CDbl(dt.Rows(iRow)("NetDebit")) * 100
                        .ActHold = CDbl(dt.Rows(iRow)("ActHld")) * 100
                        .POAHold = CDbl(dt.Rows(iRow)("POAHld")) * 100
                        ' The percentage is scaled by 100 like the amounts, so 12.5 goes over as
                        ' 1250.
                        .PctStock = CDbl(dt.Rows(iRow)("PctStock")) * 100
                        .TotalStock = CDbl(dt.Rows(iRow)("TotalStk")) * 100
                        .NakedDebit = CDbl(dt.Rows(iRow)("NakedDr")) * 100
                        .Cat = dt.Rows(iRow)("CAT")
                        .HandledBy = dt.Rows(iRow)("HandledBy").ToString
                        .GroupID = dt.Rows(iRow)("GroupId").ToString
                        .Total = CDbl(dt.Rows(iRow)("Total")) * 100
                        .T4 = CDbl(dt.Rows(iRow)("T4")) * 100
                        .T7 = CDbl(dt.Rows(iRow)("T7")) * 100
                        .T15 = CDbl(dt.Rows(iRow)("T15")) * 100
                        .T30 = CDbl(dt.Rows(iRow)("T30")) * 100
                    End With
                    'Send Packet of 50
                    If (iRow + 1) Mod 50 = 0 Then
                        ' A packet that fills on the table's last row is held back and sent below
                        ' with Pktcount 0.
                        If iRow <> dt.Rows.Count - 1 Then
                            ResElmeVexDebitDetailsDt.Pktcount = ResElmeVexDebitDetailsDt.Pktcount - 1
                            SendData2Clients(ResElmeVexDebitDetailsDt, xHawkEyeStructures.mdlStructures.MessageCodes.stReqElmeVexDebitDetailsDt, SocketID)
                            ReDim ResElmeVexDebitDetailsDt.Data(50 - 1)
                        End If
                    End If
                Next
                'FINALLY SEND DATA (LAST PACKET) :
                ResElmeVexDebitDetailsDt.Pktcount = 0
                SendData2Clients(ResElmeVexDebitDetailsDt, xHawkEyeStructures.mdlStructures.MessageCodes.stReqElmeVexDebitDetailsDt, SocketID)
            Else
                SendErrorMsg(SocketID, retRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, retRes.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Streams commodity RMS snapshot rows in packets of 200, with the same Pktcount countdown as
    ''' the other Pktcount handlers. Values are multiplied by 100. Columns that every result must
    ''' have are read directly and throw if missing; the columns guarded by IndexOf are filled only
    ''' when present and otherwise keep their defaults. Worked case: 450 rows give Pktcount 3, with
    ''' packets after rows 199 and 399 carrying 2 and 1, and the last 50 rows carrying 0.
    ''' </summary>
    Public Sub ProcessCommRMSSnapShotRequest(ByVal Bytes2Process As Byte(), ByVal SocketID As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim ReqClientPosn As xHawkEyeStructures.mdlStructures.ClientPosnRequest = New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            ReqClientPosn = Bytes2Struct(Bytes2Process, ReqClientPosn.GetType)
            Dim retResClientPosn As FuncResponse = g_oBusLogic.GetCommRMSSnapShotData(ReqClientPosn)
            If retResClientPosn.bStatus Then
                Dim dt As New DataTable
                dt = retResClientPosn.oRetObject
                Dim ResCommRMSSnapShot As xHawkEyeStructures.mdlStructures.stKNARMSSnapShotResponse = New xHawkEyeStructures.mdlStructures.stKNARMSSnapShotResponse()
                ReDim ResCommRMSSnapShot.Data(200 - 1)
                ResCommRMSSnapShot.Pktcount = Math.Ceiling(dt.Rows.Count / 200)
                For iRow As Integer = 0 To dt.Rows.Count - 1
                    Dim m As Integer = iRow Mod 200
                    With ResCommRMSSnapShot.Data(m)
                        .ClientCode = dt.Rows(iRow)("ClientCode").ToString.Trim
                        .BranchID = dt.Rows(iRow)("BranchID").ToString.Trim
                        .ClientName = dt.Rows(iRow)("ClientName").ToString.Trim
                        .BODLiqValue = CDbl(dt.Rows(iRow)("BODLiqValue")) * 100
                        .LTPLiqValue = CDbl(dt.Rows(iRow)("LTPLiqValue")) * 100
                        .ChangeInLiqVal = CDbl(dt.Rows(iRow)("ChangeInLiqVal")) * 100
                        .LiqValPerc = CDbl(dt.Rows(iRow)("LiqValPerc")) * 100
                        ' The extreme-case liquid value, SPAN, exposure, agri and non-agri margins
                        ' and Category are optional columns in this result.
                        If dt.Columns.IndexOf("LTPLiqValxtrem") <> -1 Then
                            .LTPLiqValxtrem = CDbl(dt.Rows(iRow)("LTPLiqValxtrem")) * 100
                        End If
                        .MTM = CDbl(dt.Rows(iRow)("MTM")) * 100
                        If dt.Columns.IndexOf("SpanMgn") <> -1 Then
                            .SpanMgn = CDbl(dt.Rows(iRow)("SpanMgn")) * 100
                        End If
                        If dt.Columns.IndexOf("ExpMgn") <> -1 Then
                            .ExpMgn = CDbl(dt.Rows(iRow)("ExpMgn")) * 100
                        End If
                        If dt.Columns.IndexOf("AgriMgn") <> -1 Then
                            .AgriMgn = CDbl(dt.Rows(iRow)("AgriMgn")) * 100
                        End If
                        If dt.Columns.IndexOf("NonAgriMgn") <> -1 Then
                            .NonAgriMgn = CDbl(dt.Rows(iRow)("NonAgriMgn")) * 100
                        End If
                        .TotMgnPerc = CDbl(dt.Rows(iRow)("TotMgnPerc")) * 100
                        If dt.Columns.IndexOf("Category") <> -1 Then
                            .Category = dt.Rows(iRow)("Category").ToString.Trim
                        End If
                    End With
                    'Send Packet of 200
                    If (iRow + 1) Mod 200 = 0 Then
                        ' A packet that fills on the table's last row is held back and sent below
                        ' with Pktcount 0.
                        If iRow <> dt.Rows.Count - 1 Then
                            ResCommRMSSnapShot.Pktcount = ResCommRMSSnapShot.Pktcount - 1
                            SendData2Clients(ResCommRMSSnapShot, xHawkEyeStructures.mdlStructures.MessageCodes.stComRmsSnapShotReq, SocketID)
                            ReDim ResCommRMSSnapShot.Data(200 - 1)
                        End If
                    End If
                Next
                ' Always 0 on the last packet; an empty table sends one packet with every slot
                ' blank.
                ResCommRMSSnapShot.Pktcount = 0
                SendData2Clients(ResCommRMSSnapShot, xHawkEyeStructures.mdlStructures.MessageCodes.stComRmsSnapShotReq, SocketID)
            Else
                SendErrorMsg(SocketID, retResClientPosn.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' A fixed message, because the business response is declared inside the Try and is out
            ' of scope here.
            SendErrorMsg(SocketID, "Unable to Process Commodity RMS Snap Shot Data Request", MsgCd)
        End Try
    End Sub
End Module
