''' <summary>
''' Answers a client's master-data download request by reading instrument master rows for an
''' exchange segment from a stored procedure and streaming them back over the client's socket in
''' fixed-size batches. A caller first sets the raw request bytes and the socket id through the
''' write-only properties, then runs one of the two entry points; neither reads its State argument.
''' The full request handles one segment or, for segment -2, segments 0 to 18. The incremental
''' request handles only the permitted segments and passes its from-date as the last-updated filter.
''' ProcessMasterDwnldReq fetches rows through GetMasterData and picks the sender that matches the
''' segment's record layout and message codes, and every method logs and swallows its own
''' exceptions, so a failing segment stops only its own remaining sends.
''' </summary>
Public Class clsMastReq

    ''' <summary>
    ''' Raw bytes of the client's request. Both entry points deserialize from this field, so it must
    ''' be set before either of them runs.
    ''' </summary>
    Dim m_BytesRecd() As Byte
    ''' <summary>
    ''' Identifies the client connection. Every reply goes to this id, and the server's Exists check
    ''' uses it to detect a client that has dropped.
    ''' </summary>
    Dim m_iSocketID As Integer

    ''' <summary>
    ''' Write-only: the request is loaded from outside and is read only by the entry points of this
    ''' class.
    ''' </summary>
    WriteOnly Property BytesRecd() As Byte()
        Set(ByVal value As Byte())
            m_BytesRecd = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set together with BytesRecd before an entry point runs. It is read for every send
    ''' and every connection check.
    ''' </summary>
    WriteOnly Property SocketID() As Integer
        Set(ByVal value As Integer)
            m_iSocketID = value
        End Set
    End Property

    ''' <summary>
    ''' Entry point for a full master download. The request comes from m_BytesRecd, not from State.
    ''' Segment -2 means every segment from 0 to 18; any other value is passed straight on. Both
    ''' paths leave the last-updated filter at 0, which asks for a full download.
    ''' </summary>
    Sub ProcessMasterDownloadRequest(ByVal State As Object)
        Try

            'Get the Incoming message 
            Dim oMasterDwnldReq As New xHawkEyeStructures.Custom.MasterDownloadRequest
            ' The empty instance only supplies the target type; Bytes2Struct builds the request
            ' from the received bytes. If the conversion throws, the Catch logs it and no reply is
            ' sent.
            oMasterDwnldReq = ClientServer.mdlCommon.Bytes2Struct(m_BytesRecd, oMasterDwnldReq.GetType)

            'Process For ALL segments
            If oMasterDwnldReq.Segment = -2 Then
                'Loop for all exchanges
                For xx As Short = 0 To 18
                    'If the Partipant is still connected
                    If mdlServer.g_oServer.Exists(m_iSocketID) Then
                        ' Exists is checked before each segment, so the loop stops once the client
                        ' disconnects and later segments are not queried for a socket that is
                        ' gone. The Short counter is passed where an ExchSegment is expected, so
                        ' each number from 0 to 18 is taken as a segment value.
                        ProcessMasterDwnldReq(xx, m_iSocketID, 0)
                    Else
                        Exit For
                    End If
                Next
            Else
                'Process For Requested Segment only
                ProcessMasterDwnldReq(oMasterDwnldReq.Segment, m_iSocketID)
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the segment's rows and hands them to the sender that knows the segment's record
    ''' layout and message code. An iLastUpdatedOn of 0 becomes bFull True for the sender and any
    ''' other value becomes False, so the client can tell a full reload from an update. A segment
    ''' that matches no Case gets no reply at all.
    ''' </summary>
    Private Sub ProcessMasterDwnldReq(ByVal Segment As xHawkEyeStructures.Custom.ExchSegment, ByVal iSocketID As Integer, Optional ByVal iLastUpdatedOn As Integer = 0)
        Try
            ' GetMasterData returns Nothing after logging a database error. Every sender checks
            ' for Nothing, so a failed query is handled like a segment with no rows.
            Dim dt As DataTable = GetMasterData(Segment, iLastUpdatedOn)

            Select Case Segment
                Case xHawkEyeStructures.Custom.ExchSegment.NSEFUT, xHawkEyeStructures.Custom.ExchSegment.BSEFUT, xHawkEyeStructures.Custom.ExchSegment.MCXFUT, xHawkEyeStructures.Custom.ExchSegment.NSECurFUT
                    ' The futures sender splits the data into summary and detail streams, and
                    ' GetMsgCode picks their message codes per segment.
                    ProcessFNOMasterDwnldReq(dt, Segment, iSocketID, (iLastUpdatedOn = 0))
                Case xHawkEyeStructures.Custom.ExchSegment.NSE, xHawkEyeStructures.Custom.ExchSegment.BSE
                    ProcessCashMasterDwnldReq(dt, Segment, iSocketID, (iLastUpdatedOn = 0))
                Case xHawkEyeStructures.Custom.ExchSegment.ICEX
                    ProcessICEXMasterDwnldReq(dt, Segment, iSocketID, (iLastUpdatedOn = 0))
                Case xHawkEyeStructures.Custom.ExchSegment.NCDEX
                    ProcessNCDEXMasterDwnldReq(dt, Segment, iSocketID, (iLastUpdatedOn = 0))
                Case xHawkEyeStructures.Custom.ExchSegment.MCX, xHawkEyeStructures.Custom.ExchSegment.NSECurFUT
                    ProcessMCXCOMMMasterDwnldReq(dt, Segment, iSocketID, (iLastUpdatedOn = 0))
                Case xHawkEyeStructures.Custom.ExchSegment.MCXCOMM, xHawkEyeStructures.Custom.ExchSegment.MCXCOMMFUT
                    ProcessCOMMMasterDwnldReq(dt, Segment, iSocketID, (iLastUpdatedOn = 0))
            End Select

        Catch ex As Exception
            ' Errors here are only logged, so in the all-segments loop the caller simply moves on
            ' to the next segment.
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the cash-market master in batches of up to 150 records. Each batch is a
    ''' MasterDownloadResponse whose DownloadComplete flag tells the client whether more batches
    ''' follow. When rows exist, the client first gets a size message. With no rows or a failed
    ''' query, it gets one empty batch already marked complete, so the segment still ends for the
    ''' client.
    ''' </summary>
    Private Sub ProcessCashMasterDwnldReq(ByVal dt As DataTable, ByVal Segment As xHawkEyeStructures.Custom.ExchSegment, ByVal iSocketID As Integer, _
                   Optional ByVal bFull As Boolean = True)
        Try
            Dim row As DataRow
            Dim iRecCount As Integer
            Dim smdr As New xHawkEyeStructures.Custom.MasterDownloadResponse
            smdr.Segment = Segment
            smdr.DownloadComplete = False
            ' A bound of 149 gives 150 slots, which matches the batch limit checked in the loop
            ' below.
            smdr.scripDetails = New xHawkEyeStructures.Custom.MasterDnldScripDetails(149) {}

            If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                'First Send a Message of MessageCode 10054 
                'to specify to the Client total number of records it is 
                'going to receive

                'Message Structure
                '========================================
                'Bytes(4) - Segment
                'Bytes(4) - Total Records
                '========================================
                Dim sMsg As New xHawkEyeStructures.Custom.MasterDownloadResponseSize
                sMsg.Segment = Segment
                ' RecdSize is the row count minus one; for example, 320 rows gives 319.
                sMsg.RecdSize = dt.Rows.Count - 1
                SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(sMsg), xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_SIZE_RESPONSE)

                ' Full is set only when there are rows, and it is carried on every batch sent
                ' below.
                smdr.Full = bFull

                For iLoopCnt = 0 To dt.Rows.Count - 1
                    row = dt.Rows(iLoopCnt)

                    With row
                        'Fill in Scrip Information
                        smdr.scripDetails(iRecCount).ScripCode = ClassLibrary.mdlCommon.Conv2UInt(.Item("ScripCode"))
                        smdr.scripDetails(iRecCount).MktLot = ClassLibrary.mdlCommon.Conv2UInt(.Item("MktLot"))
                        smdr.scripDetails(iRecCount).PreviousClose = ClassLibrary.mdlCommon.Conv2Sng(.Item("PreviousClose"))
                        smdr.scripDetails(iRecCount).TradeForTrade = .Item("TradeForTrade").ToString()
                        smdr.scripDetails(iRecCount).Series = .Item("Series").ToString()
                        smdr.scripDetails(iRecCount).Symbol = .Item("Name").ToString()
                        smdr.scripDetails(iRecCount).TickSize = ClassLibrary.mdlCommon.Conv2Sng(.Item("TickSize"))
                        smdr.scripDetails(iRecCount).FaceValue = ClassLibrary.mdlCommon.Conv2Sng(.Item("FaceValue"))
                        smdr.scripDetails(iRecCount).ISIN = .Item("ISIN").ToString()
                        smdr.scripDetails(iRecCount)._RecordDate = ClassLibrary.mdlCommon.Conv2Int(.Item("RecordDate"))
                        smdr.scripDetails(iRecCount)._ExDate = ClassLibrary.mdlCommon.Conv2Int(.Item("ExDate"))
                        smdr.scripDetails(iRecCount)._BCStartDt = ClassLibrary.mdlCommon.Conv2Int(.Item("BCStartDt"))
                        smdr.scripDetails(iRecCount)._BCEndDt = ClassLibrary.mdlCommon.Conv2Int(.Item("BCEndDt"))
                        smdr.scripDetails(iRecCount)._NDStartDt = ClassLibrary.mdlCommon.Conv2Int(.Item("NDStartDt"))
                        smdr.scripDetails(iRecCount)._NDEndDt = ClassLibrary.mdlCommon.Conv2Int(.Item("NDEndDt"))
                        smdr.scripDetails(iRecCount).Purpose = .Item("Purpose").ToString()
                        smdr.scripDetails(iRecCount).Category = .Item("Category")
                        ' Only an exact "Y" enables pre-open; "y", a blank or any other value
                        ' gives False.
                        If .Item("allowedinPreOpen").ToString = "Y" Then
                            smdr.scripDetails(iRecCount).AllowedInPreopen = True
                        Else
                            smdr.scripDetails(iRecCount).AllowedInPreopen = False
                        End If
                        smdr.scripDetails(iRecCount).RecordUpdatedOn = .Item("recordupdatedon")
                        smdr.scripDetails(iRecCount).Group = .Item("grpName").ToString()
                        smdr.scripDetails(iRecCount).HairCut = .Item("HairCut")
                    End With
                    'Increment the record count.
                    iRecCount += 1

                    'We have loaded max records possible in our 
                    'response array (150 records)
                    If iRecCount = 150 Then
                        'Check if Download Complete.
                        smdr.DownloadComplete = (dt.Rows.Count = (iLoopCnt + 1))

                        ' The flag set just above is true only when this full batch ends on the
                        ' last row. With 300 rows, the batch sent at row index 299 is marked
                        ' complete and nothing is left for the trailing send. With 310 rows, the
                        ' batches at 149 and 299 are not marked complete, and the last 10 records
                        ' go out below.
                        SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(smdr), xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_RESPONSE_CASH)
                        iRecCount = 0
                        ' A fresh array keeps the previous batch's records out of the next,
                        ' possibly partial, batch; its unused slots stay at default values.
                        smdr.scripDetails = New xHawkEyeStructures.Custom.MasterDnldScripDetails(149) {}
                    End If
                Next
                'Send the remaining records
                If iRecCount > 0 Then
                    ' A trailing partial batch always holds the end of the data, so it is marked
                    ' complete without a test.
                    smdr.DownloadComplete = True
                    SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(smdr), xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_RESPONSE_CASH)
                End If
            Else
                ' Empty or Nothing table: one batch with no filled records is sent, flagged
                ' complete. The size message is not sent in this case.
                smdr.DownloadComplete = True
                SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(smdr), xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_RESPONSE_CASH)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a futures segment and a message kind to its message code: flag 1 is the summary-batch
    ''' code, 2 the detail-batch code and 3 the download-complete code. Only NSEFUT, BSEFUT,
    ''' NSECurFUT and MCXFUT are mapped. Any other segment or flag leaves the result unassigned, so
    ''' the enum's default value is returned.
    ''' </summary>
    Private Function GetMsgCode(ByVal seg As xHawkEyeStructures.Custom.ExchSegment, ByVal flag As Integer) As xHawkEyeStructures.mdlStructures.MessageCodes
        Try
            If seg = xHawkEyeStructures.Custom.ExchSegment.NSEFUT Then
                'Message Code
                If flag = 1 Then
                    GetMsgCode = xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_RESPONSE_FUT
                ElseIf flag = 2 Then
                    GetMsgCode = xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_DETAILS_RESPONSE_FUT
                ElseIf flag = 3 Then
                    GetMsgCode = xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_DOWNLOAD_COMPLETE_RESPONSE_FUT
                End If
            ElseIf seg = xHawkEyeStructures.Custom.ExchSegment.BSEFUT Then
                'Message Code
                If flag = 1 Then
                    ' BSEFUT is answered with the codes whose names end in CDS.
                    GetMsgCode = xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_RESPONSE_CDS
                ElseIf flag = 2 Then
                    GetMsgCode = xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_DETAILS_RESPONSE_CDS
                ElseIf flag = 3 Then
                    GetMsgCode = xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_DOWNLOAD_COMPLETE_RESPONSE_CDS
                End If
            ElseIf seg = xHawkEyeStructures.Custom.ExchSegment.NSECurFUT Then
                If flag = 1 Then
                    GetMsgCode = xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_RESPONSE_CDX_FUT
                ElseIf flag = 2 Then
                    GetMsgCode = xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_DETAILS_RESPONSE_CDX_FUT
                ElseIf flag = 3 Then
                    GetMsgCode = xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_DOWNLOAD_COMPLETE_RESPONSE_CDX_FUT
                End If
            ElseIf seg = xHawkEyeStructures.Custom.ExchSegment.MCXFUT Then
                If flag = 1 Then
                    GetMsgCode = xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_RESPONSE_MCX_FUT
                ElseIf flag = 2 Then
                    GetMsgCode = xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_DETAILS_RESPONSE_MCX_FUT
                ElseIf flag = 3 Then
                    GetMsgCode = xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_DOWNLOAD_COMPLETE_RESPONSE_MCX_FUT
                End If
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Sends futures master data as two streams: one summary entry (symbol, lot, expiry) per
    ''' distinct ContractID and one detail entry per row. Each stream is buffered in a 500-slot
    ''' array and sent when the array fills. After the rows, the partial detail batch goes first,
    ''' then the partial summary batch, then an FNOMasterComplete carrying Full. The complete
    ''' message is also sent when there are no rows.
    ''' </summary>
    Private Sub ProcessFNOMasterDwnldReq(ByVal dt As DataTable, ByVal Segment As xHawkEyeStructures.Custom.ExchSegment, ByVal iSocketID As Integer, _
                                       Optional ByVal bFull As Boolean = True)
        Try
            Dim enMsgCode As xHawkEyeStructures.mdlStructures.MessageCodes
            If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                'First Send a Message of MessageCode 10054 
                'to specify to the Client total number of records it is 
                'going to receive

                ''Message Structure
                ''========================================
                ''Bytes(4) - Segment
                ''Bytes(4) - Total Records
                ''========================================
                Dim mdrs As New xHawkEyeStructures.Custom.MasterDownloadResponseSize
                mdrs.Segment = Segment
                mdrs.RecdSize = dt.Rows.Count - 1
                SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(mdrs), xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_SIZE_RESPONSE)

                'Declaration of Variables
                'Master Data Initialization of Variables
                Dim msg As New xHawkEyeStructures.Custom.FNOMasterSumm
                msg.Segment = Segment
                msg.Details = New xHawkEyeStructures.Custom.FNOMasterSummArray(499) {}
                Dim mdt As New xHawkEyeStructures.Custom.FNOMasterDet
                mdt.Details = New xHawkEyeStructures.Custom.FNOMasterDetArray(499) {}
                ' Holds the ContractID of the last summary written. Because it starts at 0, the
                ' first row always opens a summary unless its ContractID is itself 0.
                Dim usCode As UShort = 0
                'Initialize Counter 
                Dim iCountDetails As Integer = 0
                Dim iCountMSumm As Integer = 0

                For Each drow As DataRow In dt.Rows

                    ' A new summary is written only when ContractID differs from the previous
                    ' row's, so rows of one contract must be adjacent; for example, IDs 5,5,7,5
                    ' give summaries for 5, 7 and then 5 again. CUShort throws on values outside 0
                    ' to 65535, and that exception also skips the completion message.
                    If CUShort(drow.Item("ContractID")) <> usCode Then

                        'Last code is changed.. so reset the code.. 
                        'increment summary count.
                        usCode = drow.Item("ContractID")
                        ' The With block targets the array element itself, so the summary entry is
                        ' filled in place.
                        With msg.Details(iCountMSumm)
                            .Symbol = drow.Item("Name").ToString()
                            .MktLot = drow.Item("MktLot")
                            .Expiry = drow.Item("Expiry")
                            .ContractID = usCode
                        End With
                        iCountMSumm += 1
                        'We have loaded max records possible in our 
                        'response array (500 records)
                        If iCountMSumm = 500 Then
                            'Send a message to the client with Summary response array
                            enMsgCode = GetMsgCode(Segment, 1)
                            ' GetMsgCode with flag 1 gives the summary code. The result of this
                            ' send is not checked, unlike the detail send below.
                            SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(msg), enMsgCode)

                            iCountMSumm = 0
                            ' Summary and detail counters advance independently. For example, one
                            ' contract with 600 rows fills the detail array once, sent at its
                            ' 500th row, while the summary array holds just one entry.
                            msg.Details = New xHawkEyeStructures.Custom.FNOMasterSummArray(499) {}
                        End If
                    End If

                    'Details Response
                    With mdt.Details(iCountDetails)
                        ' Each detail carries the ContractID of its summary, so the client can
                        ' join the two streams.
                        .ContractID = usCode
                        .ScripCode = drow.Item("ScripCode")
                        ' A negative strike rate leaves StrikeRate at its default. CDbl of a
                        ' DBNull throws and ends the segment.
                        If CDbl(drow.Item("StrikeRate")) >= 0 Then .StrikeRate = drow.Item("StrikeRate")
                        .PreviousClose = drow.Item("PreviousClose")

                        .CPType = drow.Item("CPType").ToString()
                        .UnderlyingType = drow.Item("UnderlyingType").ToString()
                        ' TickSize is an indexed property that takes the segment as its argument.
                        .TickSize(Segment) = drow.Item("TickSize")
                        .RecordUpdatedOn = drow.Item("recordupdatedon")
                        ' The Multiplier column is optional in the result set. It is looked up on
                        ' every row, and when the column is absent the field keeps its default.
                        If dt.Columns.IndexOf("Multiplier") <> -1 Then
                            .Multiplier = drow.Item("Multiplier")
                        End If
                    End With

                    'Increment Counter
                    iCountDetails += 1

                    'We have loaded max records possible in our 
                    'response array (500 records)
                    If iCountDetails = 500 Then
                        'Send a message to the client with Details response array
                        enMsgCode = GetMsgCode(Segment, 2)
                        ' SendMsg2Client reports whether the send succeeded, and on failure the
                        ' batch is dropped either way. If the socket no longer exists, the method
                        ' ends at once without the trailing batches or the completion message.
                        If SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(mdt), enMsgCode) Then
                            iCountDetails = 0
                            mdt.Details = New xHawkEyeStructures.Custom.FNOMasterDetArray(499) {}
                        Else
                            If Not mdlServer.g_oServer.Exists(iSocketID) Then
                                Exit Sub
                            End If
                            iCountDetails = 0
                            mdt.Details = New xHawkEyeStructures.Custom.FNOMasterDetArray(499) {}
                        End If
                    End If
                Next

                'Send to all remaining records
                enMsgCode = GetMsgCode(Segment, 2)
                ' Remaining details go out before the remaining summaries, so a client may receive
                ' detail rows before the summary of their contract.
                If iCountDetails > 0 Then
                    SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(mdt), enMsgCode)
                End If

                enMsgCode = GetMsgCode(Segment, 1)
                If iCountMSumm > 0 Then
                    SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(msg), enMsgCode)
                End If

                'Send Complete Download message to the Client

                'Message Structure
                '========================================
                'Bytes(4) - Segment
                '========================================
                Dim mdc As New xHawkEyeStructures.Custom.FNOMasterComplete
                mdc.Segment = Segment
                ' Full tells the client whether this was a full reload (last-updated filter 0) or
                ' an incremental update.
                mdc.Full = bFull

                enMsgCode = GetMsgCode(Segment, 3)
                ' Flag 3 selects the completion code, which closes the segment for the client
                ' after both streams.
                SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(mdc), enMsgCode)
            Else
                'IMPORTANT: this message will be sent even if the master dt is nothing
                Dim mdc As New xHawkEyeStructures.Custom.FNOMasterComplete
                mdc.Segment = Segment
                mdc.Full = bFull

                enMsgCode = GetMsgCode(Segment, 3)
                SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(mdc), enMsgCode)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends ICEX master rows in batches of 100 using the ICEXMasterDnldResp layout and the NSX
    ''' response code. The batch that ends the data is flagged complete in the same way as in the
    ''' cash sender. As there, empty data yields one empty, completed batch and no size message.
    ''' </summary>
    Private Sub ProcessICEXMasterDwnldReq(ByVal dt As DataTable, ByVal Segment As xHawkEyeStructures.Custom.ExchSegment, ByVal iSocketID As Integer, _
                                       Optional ByVal bFull As Boolean = True)
        Try
            Dim row As DataRow
            Dim iRecCount As Integer
            Dim smdr As New xHawkEyeStructures.Custom.ICEXMasterDnldResp
            smdr.Segment = Segment
            ' A bound of 99 gives the 100 slots checked by the loop.
            smdr.Details = New xHawkEyeStructures.Custom.ICEXMasterDnldArray(99) {}

            If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                'First Send a Message of MessageCode 10054 
                'to specify to the Client total number of records it is 
                'going to receive

                'Message Structure
                '========================================
                'Bytes(4) - Segment
                'Bytes(4) - Total Records
                '========================================
                Dim sMsg As New xHawkEyeStructures.Custom.MasterDownloadResponseSize
                sMsg.Segment = Segment
                sMsg.RecdSize = dt.Rows.Count - 1
                SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(sMsg), xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_SIZE_RESPONSE)

                smdr.Full = bFull

                For iLoopCnt = 0 To dt.Rows.Count - 1
                    row = dt.Rows(iLoopCnt)
                    With row
                        ' These fields are assigned directly, relying on implicit conversion; a
                        ' DBNull in any of them throws and the outer Catch stops this segment.
                        smdr.Details(iRecCount).ScripCode = .Item("ScripCode")
                        smdr.Details(iRecCount).Symbol = .Item("Name").ToString()
                        smdr.Details(iRecCount).MktLot = .Item("MktLot")
                        smdr.Details(iRecCount).Expiry = .Item("Expiry")
                        smdr.Details(iRecCount).LastRate = .Item("Lastrate")
                        smdr.Details(iRecCount).PreviousClose = .Item("PreviousClose")
                        smdr.Details(iRecCount).TickSize = .Item("TickSize")
                        smdr.Details(iRecCount).RecordUpdatedOn = .Item("recordupdatedon")
                    End With
                    'Increment the record count.
                    iRecCount += 1

                    'We have loaded max records possible in our 
                    'response array (100 records)
                    If iRecCount = 100 Then
                        'Check if Download Complete.
                        smdr.DownloadComplete = (dt.Rows.Count = (iLoopCnt + 1))

                        ' Example: 250 rows send full batches at indexes 99 and 199, both flagged
                        ' not complete, and then the last 50 records below, flagged complete.
                        SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(smdr), xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_RESPONSE_NSX)
                        iRecCount = 0
                        smdr.Details = New xHawkEyeStructures.Custom.ICEXMasterDnldArray(99) {}
                    End If
                Next
                'Send the remaining records
                If iRecCount > 0 Then
                    smdr.DownloadComplete = True
                    SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(smdr), xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_RESPONSE_NSX)
                End If
            Else
                smdr.DownloadComplete = True
                SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(smdr), xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_RESPONSE_NSX)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends MCX commodity master rows in the shared 100-slot ICEX layout with the MCX response
    ''' code, and adds multiplier, price multiplier and underlying. Unlike the cash and ICEX
    ''' senders, an empty or Nothing table sends nothing for the segment.
    ''' </summary>
    Private Sub ProcessMCXCOMMMasterDwnldReq(ByVal dt As DataTable, ByVal Segment As xHawkEyeStructures.Custom.ExchSegment, ByVal iSocketID As Integer, _
                                       Optional ByVal bFull As Boolean = True)
        Try
            Dim row As DataRow
            Dim iRecCount As Integer
            Dim smdr As New xHawkEyeStructures.Custom.ICEXMasterDnldResp
            smdr.Segment = Segment
            smdr.Details = New xHawkEyeStructures.Custom.ICEXMasterDnldArray(99) {}

            If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                'First Send a Message of MessageCode 10054 
                'to specify to the Client total number of records it is 
                'going to receive

                'Message Structure
                '========================================
                'Bytes(4) - Segment
                'Bytes(4) - Total Records
                '========================================
                Dim sMsg As New xHawkEyeStructures.Custom.MasterDownloadResponseSize
                sMsg.Segment = Segment
                sMsg.RecdSize = dt.Rows.Count - 1
                SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(sMsg), xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_SIZE_RESPONSE)

                smdr.Full = bFull

                For iLoopCnt = 0 To dt.Rows.Count - 1
                    row = dt.Rows(iLoopCnt)
                    With row
                        smdr.Details(iRecCount).ScripCode = .Item("ScripCode")
                        smdr.Details(iRecCount).Symbol = .Item("Name").ToString()
                        smdr.Details(iRecCount).MktLot = .Item("MktLot")
                        smdr.Details(iRecCount).Expiry = .Item("Expiry")
                        smdr.Details(iRecCount).LastRate = .Item("Lastrate")
                        smdr.Details(iRecCount).PreviousClose = .Item("PreviousClose")
                        smdr.Details(iRecCount).TickSize = .Item("TickSize")
                        ' Only the two multipliers go through Conv2Int; the remaining fields are
                        ' assigned directly.
                        smdr.Details(iRecCount).Multiplier = ClassLibrary.mdlCommon.Conv2Int(.Item("Multiplier"))
                        smdr.Details(iRecCount).PriceMultiplier = ClassLibrary.mdlCommon.Conv2Int(.Item("PriceMultiplier"))
                        smdr.Details(iRecCount).RecordUpdatedOn = .Item("recordupdatedon")
                        smdr.Details(iRecCount).UnderLying = .Item("Underlying")

                    End With
                    'Increment the record count.
                    iRecCount += 1

                    'We have loaded max records possible in our 
                    'response array (100 records)
                    If iRecCount = 100 Then
                        'Check if Download Complete.
                        smdr.DownloadComplete = (dt.Rows.Count = (iLoopCnt + 1))

                        ' Batch completion follows the same row-index test as the other senders,
                        ' so 100 rows give a single batch already flagged complete.
                        SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(smdr), xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_RESPONSE_MCX)
                        iRecCount = 0
                        smdr.Details = New xHawkEyeStructures.Custom.ICEXMasterDnldArray(99) {}
                    End If
                Next
                'Send the remaining records
                If iRecCount > 0 Then
                    smdr.DownloadComplete = True
                    SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(smdr), xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_RESPONSE_MCX)
                End If
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' NCDEX variant with the same 100-record batching and layout. It adds CPType and converts
    ''' Expiry through Conv2UInt, and it carries no underlying. It also sends nothing when there are
    ''' no rows.
    ''' </summary>
    Private Sub ProcessNCDEXMasterDwnldReq(ByVal dt As DataTable, ByVal Segment As xHawkEyeStructures.Custom.ExchSegment, ByVal iSocketID As Integer, _
                                       Optional ByVal bFull As Boolean = True)
        Try
            Dim row As DataRow
            Dim iRecCount As Integer
            Dim smdr As New xHawkEyeStructures.Custom.ICEXMasterDnldResp
            smdr.Segment = Segment
            smdr.Details = New xHawkEyeStructures.Custom.ICEXMasterDnldArray(99) {}

            If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                'First Send a Message of MessageCode 10054 
                'to specify to the Client total number of records it is 
                'going to receive

                'Message Structure
                '========================================
                'Bytes(4) - Segment
                'Bytes(4) - Total Records
                '========================================
                Dim sMsg As New xHawkEyeStructures.Custom.MasterDownloadResponseSize
                sMsg.Segment = Segment
                sMsg.RecdSize = dt.Rows.Count - 1
                SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(sMsg), xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_SIZE_RESPONSE)

                smdr.Full = bFull

                For iLoopCnt = 0 To dt.Rows.Count - 1
                    row = dt.Rows(iLoopCnt)
                    With row
                        smdr.Details(iRecCount).ScripCode = .Item("ScripCode")
                        smdr.Details(iRecCount).Symbol = .Item("Name").ToString()
                        smdr.Details(iRecCount).MktLot = .Item("MktLot")
                        smdr.Details(iRecCount).Expiry = ClassLibrary.mdlCommon.Conv2UInt(.Item("Expiry"))
                        smdr.Details(iRecCount).CPType = .Item("CPType").ToString()
                        smdr.Details(iRecCount).LastRate = .Item("Lastrate")
                        smdr.Details(iRecCount).PreviousClose = .Item("PreviousClose")
                        smdr.Details(iRecCount).TickSize = .Item("TickSize")
                        smdr.Details(iRecCount).Multiplier = ClassLibrary.mdlCommon.Conv2Int(.Item("Multiplier"))
                        smdr.Details(iRecCount).PriceMultiplier = ClassLibrary.mdlCommon.Conv2Int(.Item("PriceMultiplier"))
                        smdr.Details(iRecCount).RecordUpdatedOn = .Item("recordupdatedon")
                    End With
                    'Increment the record count.
                    iRecCount += 1

                    'We have loaded max records possible in our 
                    'response array (100 records)
                    If iRecCount = 100 Then
                        'Check if Download Complete.
                        smdr.DownloadComplete = (dt.Rows.Count = (iLoopCnt + 1))

                        ' NCDEX batches use their own response code, which separates them from
                        ' other segments that share this record layout.
                        SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(smdr), xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_RESPONSE_NCDEX)
                        iRecCount = 0
                        smdr.Details = New xHawkEyeStructures.Custom.ICEXMasterDnldArray(99) {}
                    End If
                Next
                'Send the remaining records
                If iRecCount > 0 Then
                    smdr.DownloadComplete = True
                    SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(smdr), xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_RESPONSE_NCDEX)
                End If
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Variant for MCXCOMM and MCXCOMMFUT, like the MCX sender, except that each record also
    ''' carries its segment. All batches use the COMMBHAV response code. Nothing is sent for an
    ''' empty table.
    ''' </summary>
    Private Sub ProcessCOMMMasterDwnldReq(ByVal dt As DataTable, ByVal Segment As xHawkEyeStructures.Custom.ExchSegment, ByVal iSocketID As Integer, _
                                       Optional ByVal bFull As Boolean = True)
        Try
            Dim row As DataRow
            Dim iRecCount As Integer
            Dim smdr As New xHawkEyeStructures.Custom.ICEXMasterDnldResp
            smdr.Segment = Segment
            smdr.Details = New xHawkEyeStructures.Custom.ICEXMasterDnldArray(99) {}

            If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                'First Send a Message of MessageCode 10054 
                'to specify to the Client total number of records it is 
                'going to receive

                'Message Structure
                '========================================
                'Bytes(4) - Segment
                'Bytes(4) - Total Records
                '========================================
                Dim sMsg As New xHawkEyeStructures.Custom.MasterDownloadResponseSize
                sMsg.Segment = Segment
                sMsg.RecdSize = dt.Rows.Count - 1
                SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(sMsg), xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_FILE_SIZE_RESPONSE)

                smdr.Full = bFull

                For iLoopCnt = 0 To dt.Rows.Count - 1
                    row = dt.Rows(iLoopCnt)
                    With row
                        ' Both segments share one message code, so the segment stored in each
                        ' record is what distinguishes them.
                        smdr.Details(iRecCount).Seg = Segment
                        smdr.Details(iRecCount).ScripCode = .Item("ScripCode")
                        smdr.Details(iRecCount).Symbol = .Item("Name").ToString()
                        smdr.Details(iRecCount).MktLot = .Item("MktLot")
                        smdr.Details(iRecCount).Expiry = .Item("Expiry")
                        smdr.Details(iRecCount).LastRate = .Item("Lastrate")
                        smdr.Details(iRecCount).PreviousClose = .Item("PreviousClose")
                        smdr.Details(iRecCount).TickSize = .Item("TickSize")
                        smdr.Details(iRecCount).Multiplier = ClassLibrary.mdlCommon.Conv2Int(.Item("Multiplier"))
                        smdr.Details(iRecCount).PriceMultiplier = ClassLibrary.mdlCommon.Conv2Int(.Item("PriceMultiplier"))
                        smdr.Details(iRecCount).RecordUpdatedOn = .Item("recordupdatedon")
                        smdr.Details(iRecCount).UnderLying = .Item("Underlying")

                    End With
                    'Increment the record count.
                    iRecCount += 1

                    'We have loaded max records possible in our 
                    'response array (100 records)
                    If iRecCount = 100 Then
                        'Check if Download Complete.
                        smdr.DownloadComplete = (dt.Rows.Count = (iLoopCnt + 1))

                        ' As in the other senders, a batch of exactly 100 that ends on the last
                        ' row is flagged complete, and no trailing send follows.
                        SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(smdr), xHawkEyeStructures.mdlStructures.MessageCodes.COMMBHAV_MASTER_RESPONSE)

                        iRecCount = 0
                        smdr.Details = New xHawkEyeStructures.Custom.ICEXMasterDnldArray(99) {}
                    End If
                Next
                'Send the remaining records
                If iRecCount > 0 Then
                    smdr.DownloadComplete = True
                    SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(smdr), xHawkEyeStructures.mdlStructures.MessageCodes.COMMBHAV_MASTER_RESPONSE)
                End If
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Entry point for an incremental download. It reads the same stored request bytes and socket
    ''' id, walks segments 0 to 18, and runs the normal segment path for each segment flagged in
    ''' SegPermitted, with _FromDate as the last-updated filter. A _FromDate of 0 makes the senders
    ''' mark their output as full. After the loop, an empty MASTER_DOWNLOAD_COMPLETE message ends
    ''' the exchange, even when the loop stopped on a disconnect.
    ''' </summary>
    Sub ProcessIncrMasterDownloadRequest(ByVal State As Object)
        ' Declared only to supply the type to Bytes2Struct.
        Dim sIncrReq As New xHawkEyeStructures.Custom.IncrMasterDownloadRequest
        Try
            'Get the Incoming message 
            Dim oIncrReq As xHawkEyeStructures.Custom.IncrMasterDownloadRequest
            ' If deserialization throws, the Catch logs it and the final complete message is never
            ' sent.
            oIncrReq = ClientServer.mdlCommon.Bytes2Struct(m_BytesRecd, sIncrReq.GetType)

            'Process For ALL segments
            'Loop for all allowed exchanges
            For xx As Short = 0 To 18
                'If the segment is permitted, else check the Participant is still connected
                If oIncrReq.SegPermitted(xx) Then
                    ' The Exists check sits only in the Else branch, so a run of permitted
                    ' segments is processed without checking the connection between them.
                    ProcessMasterDwnldReq(xx, m_iSocketID, oIncrReq._FromDate)
                Else
                    ' A skipped segment is the only point in this loop where a disconnect ends it.
                    If Not mdlServer.g_oServer.Exists(m_iSocketID) Then Exit For
                End If
            Next

            'Send 0 bytes message with code as MASTER_DOWNLOAD_COMPLETE to say 
            'Master Download is now complete
            SendMsg2Client(m_iSocketID, New Byte() {}, xHawkEyeStructures.mdlStructures.MessageCodes.MASTER_DOWNLOAD_COMPLETE)

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the Proc_GetMasterData stored procedure with the segment number and the last-updated
    ''' filter; callers pass 0 for a full download. It returns the result as a DataTable named
    ''' MasterData. Any exception is logged and turns into Nothing, which the senders treat as no
    ''' rows; if GetDataTableFromSP returned Nothing, setting TableName would throw and take that
    ''' same path.
    ''' </summary>
    Function GetMasterData(ByVal Segment As xHawkEyeStructures.Custom.ExchSegment, Optional ByVal LastUpdatedOn As Integer = 0) As DataTable
        Dim dt As System.Data.DataTable
        Dim ado As ClassLibrary.clsADO
        Try
            ado = New ClassLibrary.clsADO
            With ado
                .BuildNewSQLCommand("Proc_GetMasterData")
                ' The enum is converted through Conv2Int to fill the integer @Seg parameter.
                .AddParameterToSQLCommand(SqlDbType.Int, "@Seg", ClassLibrary.mdlCommon.Conv2Int(Segment), ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.Int, "@LastUpdatedOn", LastUpdatedOn, ParameterDirection.Input)
            End With
            ' g_sConnStr is not declared in this class; it is read from the enclosing program's
            ' shared state.
            dt = ado.GetDataTableFromSP(g_sConnStr)
            dt.TableName = "MasterData"
            ado = Nothing
            GetMasterData = dt
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            GetMasterData = Nothing
        End Try
    End Function


End Class
