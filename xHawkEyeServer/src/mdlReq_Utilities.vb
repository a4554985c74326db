Option Explicit On
Imports xHawkEyeServer.mdlServer
Imports ClientServer.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.clsUtilityStructures
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.clsLimit

Public Module mdlReq_Utilities
    ''' <summary>
    ''' Holds payment requests that are still being put together, keyed by socket ID. Each value is
    ''' a boxed stClientData that ProcessSaveLimitRequest_UTIL reads, changes and writes back,
    ''' because a request's info and its cheque image chunks come in separate messages.
    ''' </summary>
    Private slClientData As New SortedList
    Private oStClientData As New stClientData
    ''' <summary>
    ''' Holds circular uploads that are still being put together, keyed by socket ID. It works like
    ''' slClientData but is used only by ProcessUtilCirUploadReq, with stCirData values holding the
    ''' circular info and its file chunks.
    ''' </summary>
    Private slCirData As New SortedList
    Private oStCirData As New stCirData
#Region "structures"

    ''' <summary>
    ''' One payment request being put together for a socket. The request info and the image chunks
    ''' may arrive in either order; each flag records which half has arrived, so the save runs only
    ''' once both halves are present.
    ''' </summary>
    Public Structure stClientData
        ''' <summary>
        ''' ChequeImage chunks kept in the order they arrived; the whole list is passed to
        ''' SavePaymentRequestwithChq.
        ''' </summary>
        Dim oAlImageData As ArrayList
        ''' <summary>
        ''' Set by the chunk whose SendComplete is 1; until then the image is treated as still
        ''' arriving.
        ''' </summary>
        Dim isImageDataComplete As Boolean
        Dim stPayUtilStruct As xHawkEyeStructures.clsUtilityStructures.PaymentUtility
        Dim isReqInfoDataComplete As Boolean
        ''' <summary>
        ''' Copied from the request's IsImageAdded. Only the value 1 makes the save wait for image
        ''' chunks; any other value saves the request info alone.
        ''' </summary>
        Dim isImageAdded As Byte
        Dim sBranchId As String
    End Structure
    ''' <summary>
    ''' Same assembly state as stClientData, but for a circular and its attached file chunks.
    ''' </summary>
    Public Structure stCirData
        Dim oAlFileData As ArrayList
        Dim isFileDataComplete As Boolean
        Dim stCirUtil As xHawkEyeStructures.clsUtilityStructures.CircularUtility
        Dim isReqInfoDataComplete As Boolean
        Dim isFileAdded As Byte
    End Structure
#End Region
#Region "Process Request"
    ''' <summary>
    ''' Entry point for every utilities message: routes the raw bytes by Msgcd to one handler, and
    ''' each handler decodes the bytes into the structure it expects and replies on the same
    ''' SocketID. The result is False only for a code this module does not handle, so the caller can
    ''' try other modules.
    ''' </summary>
    Public Function ProcessBytesResUtilities(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        ' Set first so that every handled code, including one whose handler throws into the Catch
        ' below, still reports True. Only the Case Else branch reports False.
        ProcessBytesResUtilities = True
        Try
            Select Case Msgcd
                Case MessageCodes.RET_LOGINDET
                    ProcessLoginIDDetailsReq(BytesRes, SocketID, Msgcd)
                Case MessageCodes.GetPendingPaymentRequest
                    ' The last argument tells the pending-list query which list to fetch: 0 for
                    ' the pending list and 1 for the cleared (head-office) list. The same argument
                    ' also picks the reply code.
                    ProcessUtilPendingReq(BytesRes, SocketID, 0, Msgcd)
                Case MessageCodes.GetClearedPayReqs
                    ProcessUtilPendingReq(BytesRes, SocketID, 1, Msgcd)
                Case MessageCodes.ClearPaymentReq
                    ProcessClearPaymentReq(BytesRes, SocketID, Msgcd)
                ' Both codes go to one handler, which tells the info message apart from a file
                ' chunk by Msgcd.
                Case MessageCodes.Utility_Cir_Upld_Req, MessageCodes.Utility_CiruploadwithFile
                    ProcessUtilCirUploadReq(BytesRes, SocketID, Msgcd)
                Case MessageCodes.utility_GetCirTypes
                    ProcessUtilGetCirTypes(BytesRes, SocketID, Msgcd)
                Case MessageCodes.RET_PENDINGJVS
                    ProcessUtilPendingJV(BytesRes, SocketID, 0, Msgcd)
                Case MessageCodes.RET_CAPPROVEDJVS
                    ProcessUtilPendingJV(BytesRes, SocketID, 1, Msgcd)
                Case MessageCodes.SAVE_JVENTRY
                    ProcessSaveJVEntry(BytesRes, SocketID, Msgcd)
                Case MessageCodes.ACC_REJ_JVENTRIES
                    ProcessAccRejJV(BytesRes, SocketID, Msgcd)
                Case MessageCodes.RET_PENDINGJOURNALS
                    ProcessUtilPendJournals(BytesRes, SocketID, 0, Msgcd)
                Case MessageCodes.RET_APPROVEDJOURNALS
                    ProcessUtilPendJournals(BytesRes, SocketID, 1, Msgcd)
                Case MessageCodes.SAVE_JOURNALENTRY
                    ProcessSaveJournalEntry(BytesRes, SocketID, Msgcd)
                Case MessageCodes.ACC_REJ_JOURNALENTRIES
                    ProcessAccRejJournal(BytesRes, SocketID, Msgcd)
                Case MessageCodes.RET_REASONS
                    ProcessReasonReq(BytesRes, SocketID, Msgcd)
                Case MessageCodes.RET_GROUPS
                    ProcessGroupReq(BytesRes, SocketID, Msgcd)

                Case MessageCodes.RET_CONDITIONS
                    ProcessConditionReq(BytesRes, SocketID, Msgcd)

                Case MessageCodes.RET_PENDINGASSETSREQ
                    ProcessPendingAssets(BytesRes, SocketID, Msgcd)

                Case MessageCodes.util_UpdateAsset
                    ProcessUtilSaveAsset(BytesRes, SocketID, Msgcd)

                Case MessageCodes.util_AccRej_Asset
                    ProcessUtilAccRejAsset(BytesRes, SocketID, Msgcd)

                ' Both codes go to one handler: the plain code carries the request info and the
                ' WITHCHQ code carries one cheque image chunk.
                Case MessageCodes.SUTIL_SAVEREQUEST, MessageCodes.SUTIL_SAVEREQUESTWITHCHQ
                    ProcessSaveLimitRequest_UTIL(BytesRes, SocketID, Msgcd)

                Case MessageCodes.Util_GetSearchData
                    ' The same bytes are decoded twice as a ReportReq: first the search results
                    ' are sent, and then the status list for the same report type is sent after
                    ' them.
                    ProcessSearchReq(BytesRes, SocketID, Msgcd)
                    ProcessStatusReq(BytesRes, SocketID, Msgcd)

                ' This code runs only the search, not the status list.
                Case MessageCodes.RET_CMSPAYREQ
                    ProcessSearchReq(BytesRes, SocketID, Msgcd)

                Case MessageCodes.Util_GetReqdFields
                    ProcessReqdFields(BytesRes, SocketID, Msgcd)

                Case MessageCodes.Util_GetchqImg
                    ProcessUtilChqImgReq(BytesRes, SocketID, Msgcd)
                Case MessageCodes.Utility_GetCMSReq
                    ProcessUtilCMSPendingReq(BytesRes, SocketID, Msgcd)
                Case MessageCodes.Utility_CMSReq
                    ProcessCMSSaveReq(BytesRes, SocketID, Msgcd)
                Case MessageCodes.Utility_AccRejCMS
                    ProcessAccRejCMS(BytesRes, SocketID, Msgcd)
                Case MessageCodes.utility_savevoucher
                    ProcessVchrSaveReq(BytesRes, SocketID, Msgcd)
                Case MessageCodes.utility_getNewVoucherNo
                    ProcessNextVchrReq(BytesRes, SocketID, Msgcd)
                Case MessageCodes.GetUnCheckedvouchers
                    ProcessGetUnCheckedVchrsReq(BytesRes, SocketID, Msgcd)
                Case MessageCodes.VoucherAccRej
                    ProcessAccRejVchr(BytesRes, SocketID, Msgcd)
                ' Unknown codes are not answered here; the False result leaves them to the caller.
                Case Else
                    ProcessBytesResUtilities = False
            End Select
        Catch ex As Exception
            ' This catches only failures that escape a handler. Most handlers catch their own
            ' errors, so this path is mostly for the dispatch itself.
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Error to Process 'ProcessBytesResUtilities'", Msgcd)
        End Try
    End Function
#Region "Process Payment Utilities"
    ''' <summary>
    ''' Processes Login id Detail Request
    ''' </summary>
    Private Sub ProcessLoginIDDetailsReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        ' Created before the Try so the Catch can still read Msg. If GetLoginIDDetails itself
        ' throws, this is still the freshly created value.
        Dim stFuncResponse As New FuncResponse
        Try
            stFuncResponse = g_oBusLogic.GetLoginIDDetails()
            If (stFuncResponse.bStatus) Then
                Dim dtLoginIdDetails As DataTable = CType(stFuncResponse.oRetObject, DataTable)
                ' The last row index. For an empty table this is -1, so the loop is skipped and
                ' only the final packet below is sent, holding 50 default entries.
                Dim oRowCount As Integer = dtLoginIdDetails.Rows.Count - 1
                Dim stUtilitiesDet As New PaymentUtilities
                ' Each packet holds a fixed 50 entries (indices 0 to 49). Rows fill these slots in
                ' turn before the packet is sent.
                ReDim stUtilitiesDet.PaymentUtilityDet(49)
                For R As Integer = 0 To oRowCount
                    ' Slot for row R in the current packet: rows 0, 50 and 100 all go to slot 0.
                    Dim tmpint = R Mod 50
                    stUtilitiesDet.PaymentUtilityDet(tmpint).iPUId = dtLoginIdDetails.Rows(R)("PUId")
                    stUtilitiesDet.PaymentUtilityDet(tmpint).PUType = dtLoginIdDetails.Rows(R)("PUType").ToString
                    ' Sends a packet after every 50th row. For 120 rows, packets go out at R = 49
                    ' and R = 99 with isLastPacket 0, and rows 100 to 119 are left in slots 0 to
                    ' 19 for the final packet.
                    If (R + 1) Mod 50 = 0 Then
                        stUtilitiesDet.isLastPacket = 0
                        SendData2Clients(stUtilitiesDet, MessageCodes.RET_LOGINDET, SocketID)
                        ' ReDim without Preserve resets every slot to its default, so a short
                        ' final packet carries default entries, not rows from the previous packet.
                        ReDim stUtilitiesDet.PaymentUtilityDet(49)
                    End If
                Next
                ' The closing packet is always sent, even when the row count is an exact multiple
                ' of 50. For 100 rows it carries no rows and only marks the end, which the client
                ' can rely on to know the list is complete.
                stUtilitiesDet.isLastPacket = 1
                SendData2Clients(stUtilitiesDet, MessageCodes.RET_LOGINDET, SocketID)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
        Catch ex As Exception
            ' Packets already sent stay sent; after an error partway through, the client gets this
            ' message and no closing packet.
            SendInfoMsg(SocketID, stFuncResponse.Msg)
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Processes Request to Save Payment Request
    ''' </summary>
    Private Sub ProcessSavePaymentReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        ' Saves a single PaymentUtility decoded from the bytes, then sends back the refreshed
        ' pending list for that branch.
        Dim stFuncResponse As New FuncResponse
        Try
            Dim iStruct As New PaymentUtility
            ' The bytes must match the layout of PaymentUtility; Bytes2Struct decides how a
            ' mismatch is handled.
            iStruct = CType(Bytes2Struct(Bytes2Process, iStruct.GetType), PaymentUtility)

            stFuncResponse = g_oBusLogic.SavePaymentReq(iStruct)

            ' bStatus picks the routine that carries Msg. True goes through SendErrorMsg with
            ' Msgcd and False through SendInfoMsg with Msgcd.
            If stFuncResponse.bStatus Then
                SendErrorMsg(SocketID, stFuncResponse.Msg, Msgcd)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg, Msgcd)
            End If
            ' Runs whatever the save's outcome, with isHO 0, so the client gets the branch pending
            ' list (RET_PENDINGPAYMENTREQ).
            GetPendingPaymentRequest(iStruct.BranchId, 0, SocketID, Msgcd)
        Catch ex As Exception
            SendInfoMsg(SocketID, "Failed to save Payment Request")
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Processes request for getting Payment Request
    ''' </summary>
    Private Sub ProcessUtilPendingReq(ByVal Bytes2Process() As Byte, ByVal SocketId As Integer, ByVal isHO As Byte, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            Dim i As New PaymentUtilReqStruct
            ' The LoginId in the request is passed to GetPendingPaymentRequest as its branch
            ' filter.
            i = CType(Bytes2Struct(Bytes2Process, i.GetType), PaymentUtilReqStruct)
            GetPendingPaymentRequest(i.LoginId, isHO, SocketId, Msgcd)
        Catch ex As Exception
            SendInfoMsg(SocketId, stFuncResponse.Msg)
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' get pending Payment requets for Login id
    ''' </summary>
    Private Sub GetPendingPaymentRequest(ByVal sBranchId As String, ByVal isHO As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            ' GetRequests returns a DataTable in oRetObject when bStatus is True. isHO 0 or 1
            ' selects which set of requests to return.
            stFuncResponse = g_oBusLogic.GetRequests(sBranchId, isHO)
            If (stFuncResponse.bStatus) Then
                Dim dtRequest As DataTable = CType(stFuncResponse.oRetObject, DataTable)
                Dim oRowCount As Integer = dtRequest.Rows.Count - 1
                Dim stUtilitiesDet As New PaymentUtilities
                ReDim stUtilitiesDet.PaymentUtilityDet(49)
                ' Cells read with ToString accept DBNull. Cells assigned directly, such as PUSrNo,
                ' DtOfPayment and PUAmount, go through implicit conversion, which throws on DBNull
                ' and lands in the Catch.
                For R As Integer = 0 To oRowCount
                    Dim tmpint = R Mod 50
                    stUtilitiesDet.PaymentUtilityDet(tmpint).iPUSrNo = dtRequest.Rows(R)("PUSrNo")
                    stUtilitiesDet.PaymentUtilityDet(tmpint).PUType = dtRequest.Rows(R)("PUType").ToString
                    stUtilitiesDet.PaymentUtilityDet(tmpint).PartyName = dtRequest.Rows(R)("PartyName").ToString
                    stUtilitiesDet.PaymentUtilityDet(tmpint).DtOfPayment = dtRequest.Rows(R)("DtOfPayment")
                    stUtilitiesDet.PaymentUtilityDet(tmpint).PUAmount = dtRequest.Rows(R)("PUAmount")
                    stUtilitiesDet.PaymentUtilityDet(tmpint).ReqBy = dtRequest.Rows(R)("ReqBy").ToString
                    If (R + 1) Mod 50 = 0 Then
                        stUtilitiesDet.isLastPacket = 0
                        ' The reply code follows isHO: 0 sends RET_PENDINGPAYMENTREQ and 1 sends
                        ' RET_PENDINGHOPAYMENTREQ. Any other value sends no packet, although the
                        ' rows are still read.
                        If (isHO = 0) Then
                            SendData2Clients(stUtilitiesDet, MessageCodes.RET_PENDINGPAYMENTREQ, SocketID)
                        ElseIf (isHO = 1) Then
                            SendData2Clients(stUtilitiesDet, MessageCodes.RET_PENDINGHOPAYMENTREQ, SocketID)
                        End If
                        ReDim stUtilitiesDet.PaymentUtilityDet(49)
                    End If
                Next
                ' Closing packet, sent under the same code as the packets before it so the client
                ' can put them together.
                stUtilitiesDet.isLastPacket = 1
                If (isHO = 0) Then
                    SendData2Clients(stUtilitiesDet, MessageCodes.RET_PENDINGPAYMENTREQ, SocketID)
                ElseIf (isHO = 1) Then
                    SendData2Clients(stUtilitiesDet, MessageCodes.RET_PENDINGHOPAYMENTREQ, SocketID)
                End If
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
        Catch ex As Exception
            SendInfoMsg(SocketID, stFuncResponse.Msg)
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Processes Request to Clear Payment Request
    ''' </summary>
    Private Sub ProcessClearPaymentReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            Dim iStruct As New PaymentUtility
            iStruct = CType(Bytes2Struct(Bytes2Process, iStruct.GetType), PaymentUtility)

            ' Clears the request described by the decoded PaymentUtility. bStatus then picks which
            ' message routine carries Msg.
            stFuncResponse = g_oBusLogic.ClearPaymentReq(iStruct)

            If stFuncResponse.bStatus Then
                SendErrorMsg(SocketID, stFuncResponse.Msg, Msgcd)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg, Msgcd)
            End If
            ' Refreshes with isHO 1, so the client gets the RET_PENDINGHOPAYMENTREQ list for the
            ' branch in the cleared request.
            GetPendingPaymentRequest(iStruct.BranchId, 1, SocketID, Msgcd)

        Catch ex As Exception
            SendInfoMsg(SocketID, "Failed to clear Payment Request")
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Puts together a payment request from messages that may come in either order, and saves it
    ''' once complete. The info message sets the request and IsImageAdded; each cheque message adds
    ''' one chunk. The save runs on whichever message completes the set: the info message alone when
    ''' no image is expected, or the info plus the chunk with SendComplete 1. After the save, the
    ''' socket's entry is cleared and the pending list is sent back.
    ''' </summary>
    Public Sub ProcessSaveLimitRequest_UTIL(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim stFuncResponse As FuncResponse
            Dim oStData As stClientData
            Select Case Msgcd
                ' One chunk of the cheque image. Chunks are added in arrival order, so the save
                ' depends on the client sending them in sequence.
                Case MessageCodes.SUTIL_SAVEREQUESTWITHCHQ
                    Dim oStImageData As New ChequeImage
                    oStImageData = CType(Bytes2Struct(Bytes2Process, oStImageData.GetType), ChequeImage)
                    ' The key can exist but hold Nothing after an earlier save. CType then yields
                    ' a default stClientData whose image list is Nothing, which the next check
                    ' replaces with a new list, so assembly starts fresh.
                    If slClientData.ContainsKey(SocketID) Then
                        oStData = CType(slClientData(SocketID), stClientData)
                        Dim oAlImageData As ArrayList = oStData.oAlImageData
                        If IsNothing(oAlImageData) Then
                            oAlImageData = New ArrayList
                        End If
                        oAlImageData.Add(oStImageData)
                        oStData.oAlImageData = oAlImageData
                        ' Only a chunk flagged SendComplete 1 marks the image as complete. Chunks
                        ' flagged 0 leave the flag as it was.
                        If oStImageData.SendComplete = 1 Then
                            oStData.isImageDataComplete = True
                        End If
                        ' stClientData is a structure, so the changed copy has to be written back
                        ' or the changes are lost.
                        slClientData(SocketID) = oStData
                    Else
                        ' The key is absent here, so the indexer returns Nothing and CType yields
                        ' a default stClientData. The entry starts with no request info and holds
                        ' only this chunk.
                        oStData = CType(slClientData(SocketID), stClientData)
                        Dim oAlImageData As New ArrayList
                        oAlImageData.Add(oStImageData)
                        oStData.oAlImageData = oAlImageData
                        ' A single-chunk image marked complete is finished at once. Its save still
                        ' waits for the info message.
                        oStData.isImageDataComplete = (oStImageData.SendComplete = 1)
                        slClientData.Add(SocketID, oStData)
                    End If
                Case MessageCodes.SUTIL_SAVEREQUEST
                    Dim oStUtilData As New PaymentUtility
                    oStUtilData = CType(Bytes2Struct(Bytes2Process, oStUtilData.GetType), PaymentUtility)
                    If slClientData.ContainsKey(SocketID) Then
                        oStData = CType(slClientData(SocketID), stClientData)
                        ' The info message can arrive after some chunks. The existing image list
                        ' is kept, and only the request fields are filled in.
                        oStData.isReqInfoDataComplete = True
                        oStData.isImageAdded = oStUtilData.IsImageAdded
                        oStData.sBranchId = oStUtilData.BranchId
                        oStData.stPayUtilStruct = oStUtilData
                        slClientData(SocketID) = oStData
                    Else
                        ' First message for this socket: the image fields stay at their defaults
                        ' until chunks arrive.
                        Dim stClntData As New stClientData
                        stClntData.isReqInfoDataComplete = True
                        stClntData.isImageAdded = oStUtilData.IsImageAdded
                        stClntData.sBranchId = oStUtilData.BranchId
                        stClntData.stPayUtilStruct = oStUtilData
                        slClientData.Add(SocketID, stClntData)
                    End If
            End Select
            ' Re-reads the entry after either branch, so one check below handles both arrival
            ' orders.
            oStData = CType(slClientData(SocketID), stClientData)
            If oStData.isReqInfoDataComplete Then
                ' Example: IsImageAdded 1 with the info first, then chunks flagged 0, 0, 1. The
                ' first two calls only store data, and the third one saves. With IsImageAdded 0,
                ' the info message saves at once and any later chunks start a new entry.
                If oStData.isImageAdded = 1 Then
                    If oStData.isImageDataComplete Then
                        stFuncResponse = g_oBusLogic.SavePaymentRequestwithChq(oStData.stPayUtilStruct, oStData.oAlImageData)
                        ' Setting the value to Nothing keeps the key but resets the state. The
                        ' next message for this socket reads a default stClientData and starts a
                        ' new request.
                        slClientData(SocketID) = Nothing
                        ' The save result is always sent through SendErrorMsg, whatever bStatus
                        ' is.
                        SendErrorMsg(SocketID, stFuncResponse.Msg, Msgcd)
                        ' Uses the branch ID stored from the info message; isHO 0 returns the
                        ' branch pending list.
                        GetPendingPaymentRequest(oStData.sBranchId, 0, SocketID, Msgcd)
                    End If
                Else
                    ' No image expected, so only the request info is saved, with the same reset
                    ' and refresh as the image path.
                    stFuncResponse = g_oBusLogic.SavePaymentReq(oStData.stPayUtilStruct)
                    slClientData(SocketID) = Nothing
                    SendErrorMsg(SocketID, stFuncResponse.Msg, Msgcd)
                    GetPendingPaymentRequest(oStData.sBranchId, 0, SocketID, Msgcd)
                End If
            End If
        Catch ex As Exception
            ' The socket's partial entry stays in slClientData after this error, so later messages
            ' on this socket keep adding to it.
            SendErrorMsg(SocketID, "Error registering request", Msgcd)
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' processes request to get Circular Types
    ''' </summary>
    Private Sub ProcessUtilGetCirTypes(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            stFuncResponse = g_oBusLogic.GetCircularTypes()
            If (stFuncResponse.bStatus) Then
                Dim dtCircularTypes As DataTable = CType(stFuncResponse.oRetObject, DataTable)
                Dim oRowCount As Integer = dtCircularTypes.Rows.Count - 1
                Dim stUtilitiesDet As New CircularUtilities
                ReDim stUtilitiesDet.CircularUtilityDet(49)
                For R As Integer = 0 To oRowCount
                    Dim tmpint = R Mod 50
                    ' Each circular type is stored as a CUId and CUType pair. Rows are sent in
                    ' packets of 50 under Ret_Cir_Types, with a closing packet marked isLastPacket
                    ' 1.
                    stUtilitiesDet.CircularUtilityDet(tmpint).iCUId = dtCircularTypes.Rows(R)("CUId").ToString
                    stUtilitiesDet.CircularUtilityDet(tmpint).CUType = dtCircularTypes.Rows(R)("CUType").ToString
                    If (R + 1) Mod 50 = 0 Then
                        stUtilitiesDet.isLastPacket = 0
                        SendData2Clients(stUtilitiesDet, MessageCodes.Ret_Cir_Types, SocketID)
                        ReDim stUtilitiesDet.CircularUtilityDet(49)
                    End If
                Next
                stUtilitiesDet.isLastPacket = 1
                SendData2Clients(stUtilitiesDet, MessageCodes.Ret_Cir_Types, SocketID)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
        Catch ex As Exception
            SendInfoMsg(SocketID, stFuncResponse.Msg)
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Processes Request to save Circular Upload
    ''' </summary>
    Public Sub ProcessUtilCirUploadReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim stFuncResponse As FuncResponse
            Dim oStData As stCirData
            ' Same two-message assembly as ProcessSaveLimitRequest_UTIL, kept per socket in
            ' slCirData. After the save it sends only the result message, with no refreshed list.
            Select Case Msgcd
                ' File chunks of the circular arrive in the ChequeImage layout, and the one with
                ' SendComplete 1 marks the file as complete.
                Case MessageCodes.Utility_CiruploadwithFile
                    Dim oStImageData As New ChequeImage
                    oStImageData = CType(Bytes2Struct(Bytes2Process, oStImageData.GetType), ChequeImage)
                    If slCirData.ContainsKey(SocketID) Then
                        oStData = CType(slCirData(SocketID), stCirData)
                        Dim oAlFileData As ArrayList = oStData.oAlFileData
                        If IsNothing(oAlFileData) Then
                            oAlFileData = New ArrayList
                        End If
                        oAlFileData.Add(oStImageData)
                        oStData.oAlFileData = oAlFileData
                        If oStImageData.SendComplete = 1 Then
                            oStData.isFileDataComplete = True
                        End If
                        slCirData(SocketID) = oStData
                    Else
                        ' Absent key: CType(Nothing) gives a default stCirData, so this chunk
                        ' starts the file list.
                        oStData = CType(slCirData(SocketID), stCirData)
                        Dim oAlImageData As New ArrayList
                        oAlImageData.Add(oStImageData)
                        oStData.oAlFileData = oAlImageData
                        oStData.isFileDataComplete = (oStImageData.SendComplete = 1)
                        slCirData.Add(SocketID, oStData)
                    End If
                ' The info half: IsFileAdded decides whether the save must wait for file chunks.
                Case MessageCodes.Utility_Cir_Upld_Req
                    Dim stCirUpload As New CircularUtility
                    stCirUpload = CType(Bytes2Struct(Bytes2Process, stCirUpload.GetType), CircularUtility)
                    If slCirData.ContainsKey(SocketID) Then
                        oStData = CType(slCirData(SocketID), stCirData)
                        oStData.isReqInfoDataComplete = True
                        ' Only IsFileAdded 1 makes the save wait for file chunks. Any other value
                        ' saves the circular info alone.
                        oStData.isFileAdded = stCirUpload.IsFileAdded
                        oStData.stCirUtil = stCirUpload
                        slCirData(SocketID) = oStData
                    Else
                        Dim stData As New stCirData
                        stData.isReqInfoDataComplete = True
                        stData.isFileAdded = stCirUpload.IsFileAdded
                        stData.stCirUtil = stCirUpload
                        slCirData.Add(SocketID, stData)
                    End If
            End Select
            ' Checked after every message, so the save happens on whichever message completes the
            ' set.
            oStData = CType(slCirData(SocketID), stCirData)
            If oStData.isReqInfoDataComplete Then
                If oStData.isFileAdded = 1 Then
                    If oStData.isFileDataComplete Then
                        ' The overload that takes the chunk list is used only when a file was
                        ' announced and fully received.
                        stFuncResponse = g_oBusLogic.SaveCircularUpload(oStData.stCirUtil, oStData.oAlFileData)
                        ' Keeps the key but resets its state, so the next upload on this socket
                        ' starts from defaults.
                        slCirData(SocketID) = Nothing
                        SendErrorMsg(SocketID, stFuncResponse.Msg, Msgcd)
                    End If
                Else
                    ' Info-only save through the single-argument overload, followed by the same
                    ' reset.
                    stFuncResponse = g_oBusLogic.SaveCircularUpload(oStData.stCirUtil)
                    slCirData(SocketID) = Nothing
                    SendErrorMsg(SocketID, stFuncResponse.Msg, Msgcd)
                End If
            End If
        Catch ex As Exception
            SendErrorMsg(SocketID, "Error registering request", Msgcd)
            ErrorLog(ex)
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' processes request to get Reasons
    ''' </summary>
    Private Sub ProcessReasonReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            ' Reason lists are not filtered by the request, so every caller gets the same set of
            ' rows.
            stFuncResponse = g_oBusLogic.GetReasons()
            If (stFuncResponse.bStatus) Then
                Dim dtReason As DataTable = CType(stFuncResponse.oRetObject, DataTable)
                Dim oRowCount As Integer = dtReason.Rows.Count - 1
                Dim stUtilitiesDet As New JVUtilities
                ReDim stUtilitiesDet.JVUtilityDet(49)
                For R As Integer = 0 To oRowCount
                    Dim tmpint = R Mod 50
                    ' Reasons are sent in JVUtility entries, with only ReasonId and ReasonDesc
                    ' filled in. They go in packets of 50 under RET_REASONS.
                    stUtilitiesDet.JVUtilityDet(tmpint).iReasonId = dtReason.Rows(R)("ReasonId")
                    stUtilitiesDet.JVUtilityDet(tmpint).Reason = dtReason.Rows(R)("ReasonDesc").ToString
                    If (R + 1) Mod 50 = 0 Then
                        stUtilitiesDet.isLastPacket = 0
                        SendData2Clients(stUtilitiesDet, MessageCodes.RET_REASONS, SocketID)
                        ReDim stUtilitiesDet.JVUtilityDet(49)
                    End If
                Next
                stUtilitiesDet.isLastPacket = 1
                SendData2Clients(stUtilitiesDet, MessageCodes.RET_REASONS, SocketID)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
        Catch ex As Exception
            SendInfoMsg(SocketID, stFuncResponse.Msg)
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Get pending JV/Approved/Rejected JV (based on isHO)
    ''' </summary>
    Private Sub ProcessUtilPendingJV(ByVal Bytes2Process() As Byte, ByVal SocketId As Integer, ByVal isHO As Byte, ByVal Msgcd As MessageCodes)
        Try
            Dim i As New JVUtility
            ' Only BranchId is taken from the decoded JVUtility; isHO comes from the dispatcher (0
            ' for pending, 1 for approved).
            i = CType(Bytes2Struct(Bytes2Process, i.GetType), JVUtility)
            GetPendingJV(i.BranchId, isHO, SocketId, Msgcd)
        Catch ex As Exception
            SendInfoMsg(SocketId, "Unable to process request")
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' get pending JV request for Branch
    ''' </summary>
    Private Sub GetPendingJV(ByVal sBranchId As String, ByVal isHO As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            ' Fetches JVs for the branch, with isHO selecting the set. The same isHO later picks
            ' the reply code.
            stFuncResponse = g_oBusLogic.GetJV(sBranchId, isHO)
            If (stFuncResponse.bStatus) Then
                Dim dtJV As DataTable = CType(stFuncResponse.oRetObject, DataTable)
                Dim oRowCount As Integer = dtJV.Rows.Count - 1
                Dim stUtilitiesDet As New JVUtilities
                ReDim stUtilitiesDet.JVUtilityDet(49)
                For R As Integer = 0 To oRowCount
                    Dim tmpint = R Mod 50
                    ' DtOfPayment, JVAmount, CreditFrom and CreditTo are assigned without
                    ' ToString, so a DBNull in those cells throws into the Catch. Packets already
                    ' sent stay sent.
                    stUtilitiesDet.JVUtilityDet(tmpint).iJVSrNo = dtJV.Rows(R)("JVSrNo")
                    stUtilitiesDet.JVUtilityDet(tmpint).clientCode = dtJV.Rows(R)("ClientCode").ToString
                    stUtilitiesDet.JVUtilityDet(tmpint).DtOfPayment = dtJV.Rows(R)("DtOfPayment")
                    stUtilitiesDet.JVUtilityDet(tmpint).JVAmount = dtJV.Rows(R)("JVAmount")
                    stUtilitiesDet.JVUtilityDet(tmpint).Remarks = dtJV.Rows(R)("JVRemarks").ToString
                    stUtilitiesDet.JVUtilityDet(tmpint).Reason = dtJV.Rows(R)("ReasonDesc").ToString
                    stUtilitiesDet.JVUtilityDet(tmpint).DtCreditFrom = dtJV.Rows(R)("CreditFrom")
                    stUtilitiesDet.JVUtilityDet(tmpint).DtCreditTo = dtJV.Rows(R)("CreditTo")
                    If (R + 1) Mod 50 = 0 Then

                        stUtilitiesDet.isLastPacket = 0
                        ' isHO 0 answers RET_PENDINGJVS and 1 answers RET_CAPPROVEDJVS; any other
                        ' value sends nothing.
                        If (isHO = 0) Then
                            SendData2Clients(stUtilitiesDet, MessageCodes.RET_PENDINGJVS, SocketID)
                        ElseIf (isHO = 1) Then
                            SendData2Clients(stUtilitiesDet, MessageCodes.RET_CAPPROVEDJVS, SocketID)
                        End If
                        ReDim stUtilitiesDet.JVUtilityDet(49)
                    End If
                Next
                ' Closing packet, also sent for an empty table, so the client always gets an end
                ' marker.
                stUtilitiesDet.isLastPacket = 1
                If (isHO = 0) Then
                    SendData2Clients(stUtilitiesDet, MessageCodes.RET_PENDINGJVS, SocketID)
                ElseIf (isHO = 1) Then
                    SendData2Clients(stUtilitiesDet, MessageCodes.RET_CAPPROVEDJVS, SocketID)
                End If
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
        Catch ex As Exception
            SendInfoMsg(SocketID, stFuncResponse.Msg)
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' save JV request
    ''' </summary>
    Private Sub ProcessSaveJVEntry(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            Dim stJVUtil As New JVUtility
            stJVUtil = CType(Bytes2Struct(Bytes2Process, stJVUtil.GetType), JVUtility)
            ' On success, Msg goes through SendErrorMsg with Msgcd; on failure, through
            ' SendInfoMsg without a code.
            stFuncResponse = g_oBusLogic.SaveJVEntry(stJVUtil)
            If stFuncResponse.bStatus Then
                SendErrorMsg(SocketID, stFuncResponse.Msg, Msgcd)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
            ' Sent whatever the outcome, so the client's pending JV list (isHO 0) is current after
            ' the attempt.
            GetPendingJV(stJVUtil.BranchId, 0, SocketID, Msgcd)
        Catch ex As Exception
            SendInfoMsg(SocketID, "Failed to save JV")
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Accept\reject JV Request
    ''' </summary>
    Private Sub ProcessAccRejJV(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            Dim stJVUtil As New JVUtility
            stJVUtil = CType(Bytes2Struct(Bytes2Process, stJVUtil.GetType), JVUtility)
            ' The decoded JVUtility carries the entry and its decision; AccRejJV applies it.
            stFuncResponse = g_oBusLogic.AccRejJV(stJVUtil)
            If stFuncResponse.bStatus Then
                SendErrorMsg(SocketID, stFuncResponse.Msg, Msgcd)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
            ' Refreshes with isHO 1, sending the RET_CAPPROVEDJVS list for the branch.
            GetPendingJV(stJVUtil.BranchId, 1, SocketID, Msgcd)
        Catch ex As Exception
            SendInfoMsg(SocketID, "Failed to Process Request")
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Get pending Journals /Approved/Rejected Journals(based on isHO)
    ''' </summary>
    Private Sub ProcessUtilPendJournals(ByVal Bytes2Process() As Byte, ByVal SocketId As Integer, ByVal isHO As Byte, ByVal Msgcd As MessageCodes)
        Try
            Dim i As New JournalUtility
            i = CType(Bytes2Struct(Bytes2Process, i.GetType), JournalUtility)
            ' Only BranchId is used from the decoded JournalUtility; isHO 0 or 1 comes from the
            ' dispatcher.
            GetPendJournals(i.BranchId, isHO, SocketId, Msgcd)
        Catch ex As Exception
            SendInfoMsg(SocketId, "Unable to process request")
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' get pending journal request for Branch
    ''' </summary>
    Private Sub GetPendJournals(ByVal sBranchId As String, ByVal isHO As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            ' Returns journals for the branch, with isHO picking pending (0) or approved (1). The
            ' table must have the columns read below.
            stFuncResponse = g_oBusLogic.GetPendingJournals(sBranchId, isHO)
            If (stFuncResponse.bStatus) Then
                Dim dtJournals As DataTable = CType(stFuncResponse.oRetObject, DataTable)
                Dim oRowCount As Integer = dtJournals.Rows.Count - 1
                Dim stUtilitiesDet As New JournalUtilities
                ReDim stUtilitiesDet.JournalUtilityDet(49)
                For R As Integer = 0 To oRowCount
                    Dim tmpint = R Mod 50
                    ' With writes straight into the array slot, because VB gives direct access to
                    ' an array element of a structure type.
                    With stUtilitiesDet.JournalUtilityDet(tmpint)
                        .iJSrNo = dtJournals.Rows(R)("JSrNo")
                        .CrClient = dtJournals.Rows(R)("CrClient").ToString
                        .DbClient = dtJournals.Rows(R)("DbClient").ToString
                        .DtJournal = dtJournals.Rows(R)("DtJournal")
                        .JAmount = dtJournals.Rows(R)("JAmount")
                        .Remarks = dtJournals.Rows(R)("JRemarks").ToString
                    End With

                    If (R + 1) Mod 50 = 0 Then
                        stUtilitiesDet.isLastPacket = 0
                        If (isHO = 0) Then
                            SendData2Clients(stUtilitiesDet, MessageCodes.RET_PENDINGJOURNALS, SocketID)
                        ElseIf (isHO = 1) Then
                            SendData2Clients(stUtilitiesDet, MessageCodes.RET_APPROVEDJOURNALS, SocketID)
                        End If

                        ReDim stUtilitiesDet.JournalUtilityDet(49)
                    End If
                Next
                ' The end marker is sent under the same code as the data packets, chosen by isHO.
                stUtilitiesDet.isLastPacket = 1
                If (isHO = 0) Then
                    SendData2Clients(stUtilitiesDet, MessageCodes.RET_PENDINGJOURNALS, SocketID)
                ElseIf (isHO = 1) Then
                    SendData2Clients(stUtilitiesDet, MessageCodes.RET_APPROVEDJOURNALS, SocketID)
                End If
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
        Catch ex As Exception
            ' Unlike most handlers, this sends a fixed text, not stFuncResponse.Msg.
            ErrorLog((ex))
            SendInfoMsg(SocketID, "Failed to Process 'GetPendJournals'")
        End Try
    End Sub
    ''' <summary>
    ''' save Journal request
    ''' </summary>
    Private Sub ProcessSaveJournalEntry(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            Dim stJournalUtil As New JournalUtility
            stJournalUtil = CType(Bytes2Struct(Bytes2Process, stJournalUtil.GetType), JournalUtility)
            ' bStatus picks the routine: SendErrorMsg with Msgcd when True, SendInfoMsg when
            ' False.
            stFuncResponse = g_oBusLogic.SaveJournal(stJournalUtil)
            If stFuncResponse.bStatus Then
                SendErrorMsg(SocketID, stFuncResponse.Msg, Msgcd)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
            ' Refreshes the pending journal list (isHO 0) for the branch in the saved entry.
            GetPendJournals(stJournalUtil.BranchId, 0, SocketID, Msgcd)
        Catch ex As Exception
            SendInfoMsg(SocketID, "Failed to save Journal")
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Accept\reject Journal Request
    ''' </summary>
    Private Sub ProcessAccRejJournal(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            Dim stJournalUtil As New JournalUtility
            stJournalUtil = CType(Bytes2Struct(Bytes2Process, stJournalUtil.GetType), JournalUtility)
            ' Applies the accept or reject carried in the decoded JournalUtility.
            stFuncResponse = g_oBusLogic.AccRejJournal(stJournalUtil)
            If stFuncResponse.bStatus Then
                SendErrorMsg(SocketID, stFuncResponse.Msg, Msgcd)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
            ' Refreshes the approved list (isHO 1) for the same branch.
            GetPendJournals(stJournalUtil.BranchId, 1, SocketID, Msgcd)
        Catch ex As Exception
            SendInfoMsg(SocketID, "Failed to Process Request")
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends asset groups in packets of 20. The request's IsHO is copied onto every packet, and its
    ''' GrpId picks the reply code.
    ''' </summary>
    Private Sub ProcessGroupReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            Dim i As New AssetUtility
            ' The whole decoded AssetUtility is passed to GetGroups, so its fields decide the
            ' filter.
            i = CType(Bytes2Struct(Bytes2Process, i.GetType), AssetUtility)

            stFuncResponse = g_oBusLogic.GetGroups(i)
            If (stFuncResponse.bStatus) Then
                Dim dtGroups As DataTable = CType(stFuncResponse.oRetObject, DataTable)
                Dim oRowCount As Integer = dtGroups.Rows.Count - 1
                Dim stAssetUtilitiesDet As New AssetUtilities
                ' Asset packets hold 20 entries (indices 0 to 19), not the 50 used for payment and
                ' JV lists.
                ReDim stAssetUtilitiesDet.AssetUtilityDet(19)
                For R As Integer = 0 To oRowCount
                    ' For 45 groups, packets go out at R = 19 and R = 39, and the closing packet
                    ' holds rows 40 to 44 in slots 0 to 4.
                    Dim tmpint = R Mod 20
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).GrpId = dtGroups.Rows(R)("GrpId")
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).Group = dtGroups.Rows(R)("GrpName").ToString
                    If (R + 1) Mod 20 = 0 Then
                        stAssetUtilitiesDet.isLastPacket = 0
                        stAssetUtilitiesDet.IsHO = i.IsHO
                        ' A nonzero GrpId in the request sends RET_GROUPSDROPDOWN, and zero sends
                        ' RET_GROUPS. The two codes let the client tell which control asked.
                        If Not IsNothing(i.GrpId) AndAlso i.GrpId <> 0 Then
                            SendData2Clients(stAssetUtilitiesDet, MessageCodes.RET_GROUPSDROPDOWN, SocketID)
                        Else
                            SendData2Clients(stAssetUtilitiesDet, MessageCodes.RET_GROUPS, SocketID)

                        End If
                        ReDim stAssetUtilitiesDet.AssetUtilityDet(19)
                    End If
                Next
                ' The closing packet repeats the IsHO and code choice so it matches the packets
                ' before it.
                stAssetUtilitiesDet.isLastPacket = 1
                stAssetUtilitiesDet.IsHO = i.IsHO
                If Not IsNothing(i.GrpId) AndAlso i.GrpId <> 0 Then
                    SendData2Clients(stAssetUtilitiesDet, MessageCodes.RET_GROUPSDROPDOWN, SocketID)
                Else
                    SendData2Clients(stAssetUtilitiesDet, MessageCodes.RET_GROUPS, SocketID)

                End If
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
        Catch ex As Exception
            SendInfoMsg(SocketID, stFuncResponse.Msg)
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub ProcessConditionReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            Dim i As New AssetUtility
            ' The request is decoded only for its IsHO, which is copied onto each packet;
            ' GetAssetCondtion takes no filter.
            i = CType(Bytes2Struct(Bytes2Process, i.GetType), AssetUtility)
            stFuncResponse = g_oBusLogic.GetAssetCondtion()
            If (stFuncResponse.bStatus) Then
                Dim dtConditions As DataTable = CType(stFuncResponse.oRetObject, DataTable)
                Dim oRowCount As Integer = dtConditions.Rows.Count - 1
                Dim stAssetUtilitiesDet As New AssetUtilities
                ReDim stAssetUtilitiesDet.AssetUtilityDet(19)
                For R As Integer = 0 To oRowCount
                    Dim tmpint = R Mod 20
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).CondId = dtConditions.Rows(R)("CondId")
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).condtn = dtConditions.Rows(R)("Condition").ToString
                    If (R + 1) Mod 20 = 0 Then
                        stAssetUtilitiesDet.isLastPacket = 0
                        stAssetUtilitiesDet.IsHO = i.IsHO
                        ' Conditions are sent in packets of 20 under RET_CONDITIONS, with CondId
                        ' and condtn filled in.
                        SendData2Clients(stAssetUtilitiesDet, MessageCodes.RET_CONDITIONS, SocketID)
                        ReDim stAssetUtilitiesDet.AssetUtilityDet(19)
                    End If
                Next
                stAssetUtilitiesDet.isLastPacket = 1
                stAssetUtilitiesDet.IsHO = i.IsHO
                SendData2Clients(stAssetUtilitiesDet, MessageCodes.RET_CONDITIONS, SocketID)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
        Catch ex As Exception
            SendInfoMsg(SocketID, stFuncResponse.Msg)
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Get pending Assets based on Branch
    ''' </summary>
    Private Sub ProcessPendingAssets(ByVal Bytes2Process() As Byte, ByVal SocketId As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim i As New AssetUtility
            i = CType(Bytes2Struct(Bytes2Process, i.GetType), AssetUtility)
            ' Branch is trimmed before it is used as the filter, and IsHO comes from the request,
            ' not the dispatcher.
            GetPendingAssests(i.Branch.Trim, i.IsHO, SocketId, Msgcd)
        Catch ex As Exception
            SendInfoMsg(SocketId, "Unable to process request")
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Shared by the list request, the save and the accept/reject paths. It sends every asset row
    ''' for the branch in packets of 20 under RET_PENDINGASSETSREQ.
    ''' </summary>
    Private Sub GetPendingAssests(ByVal sBranchId As String, ByVal isHO As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            ' Returns the asset rows for the branch, with isHO selecting the set. The same value
            ' is copied onto each packet.
            stFuncResponse = g_oBusLogic.GetPendingAssets(sBranchId, isHO)
            If (stFuncResponse.bStatus) Then
                Dim dtAssets As DataTable = CType(stFuncResponse.oRetObject, DataTable)
                Dim oRowCount As Integer = dtAssets.Rows.Count - 1
                Dim stAssetUtilitiesDet As New AssetUtilities
                ' The packet holds 20 slots, and each one is reset by the ReDim after every full
                ' packet.
                ReDim stAssetUtilitiesDet.AssetUtilityDet(19)
                For R As Integer = 0 To oRowCount
                    Dim tmpint = R Mod 20
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).AssetId = dtAssets.Rows(R)("AssetId").ToString
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).Group = dtAssets.Rows(R)("Grp").ToString
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).SubGroup = dtAssets.Rows(R)("SubGrp").ToString
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).Descriptn = dtAssets.Rows(R)("Descriptn").ToString
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).Supplier = dtAssets.Rows(R)("Supplier").ToString
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).Make = dtAssets.Rows(R)("Make").ToString
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).Qty = dtAssets.Rows(R)("Qty")
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).Model = dtAssets.Rows(R)("Model").ToString
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).MfrSerialNo = dtAssets.Rows(R)("MfrSerialNo").ToString
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).condtn = dtAssets.Rows(R)("Condition").ToString
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).Location = dtAssets.Rows(R)("Location").ToString
                    ' PurchasedOn, Qty, BillNo and WarrExp are assigned directly. A DBNull in any
                    ' of them throws and ends the list early with an info message.
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).PurchasedOn = dtAssets.Rows(R)("PurchasedOn")
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).BillNo = dtAssets.Rows(R)("BillNo")
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).Notes = dtAssets.Rows(R)("Notes").ToString
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).WarrDesc = dtAssets.Rows(R)("WarrDesc").ToString
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).WarrExp = dtAssets.Rows(R)("WarrExp")
                    stAssetUtilitiesDet.AssetUtilityDet(tmpint).Branch = dtAssets.Rows(R)("Branch").ToString
                    If (R + 1) Mod 20 = 0 Then
                        stAssetUtilitiesDet.isLastPacket = 0
                        ' isHO is copied onto each packet so the client can tell which view the
                        ' list belongs to.
                        stAssetUtilitiesDet.IsHO = isHO
                        SendData2Clients(stAssetUtilitiesDet, MessageCodes.RET_PENDINGASSETSREQ, SocketID)
                        ReDim stAssetUtilitiesDet.AssetUtilityDet(19)
                    End If
                Next
                stAssetUtilitiesDet.isLastPacket = 1
                stAssetUtilitiesDet.IsHO = isHO
                SendData2Clients(stAssetUtilitiesDet, MessageCodes.RET_PENDINGASSETSREQ, SocketID)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
        Catch ex As Exception
            SendInfoMsg(SocketID, stFuncResponse.Msg)
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Save asset
    ''' </summary>
    Private Sub ProcessUtilSaveAsset(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            Dim i As New AssetUtility
            i = CType(Bytes2Struct(Bytes2Process, i.GetType), AssetUtility)
            ' The whole decoded AssetUtility is saved as sent.
            stFuncResponse = g_oBusLogic.SaveAsset(i)
            ' Both branches send Msg through SendErrorMsg with Msgcd, so the client sees the same
            ' kind of message either way.
            If stFuncResponse.bStatus Then
                SendErrorMsg(SocketID, stFuncResponse.Msg, Msgcd)
            Else
                SendErrorMsg(SocketID, stFuncResponse.Msg, Msgcd)
            End If
            ' Refreshes with isHO 0, using the request's Branch as sent, without trimming.
            GetPendingAssests(i.Branch, 0, SocketID, Msgcd)
        Catch ex As Exception
            SendInfoMsg(SocketID, "Failed to save Journal")
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Accept\reject Asset Request
    ''' </summary>
    Private Sub ProcessUtilAccRejAsset(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            Dim i As New AssetUtility
            i = CType(Bytes2Struct(Bytes2Process, i.GetType), AssetUtility)
            ' Applies the accept or reject in the decoded AssetUtility; the outcome picks which
            ' message routine carries Msg.
            stFuncResponse = g_oBusLogic.AccRejAsset(i)
            If stFuncResponse.bStatus Then
                SendErrorMsg(SocketID, stFuncResponse.Msg, Msgcd)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
            ' Refreshes with isHO 1 for the branch in the request.
            GetPendingAssests(i.Branch, 1, SocketID, Msgcd)
        Catch ex As Exception
            SendInfoMsg(SocketID, "Failed to Process Request")
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Process Request for the statuses of a search: the status list of the searched report type
    ''' (Util_GetStatus), sent as a DataTable on Util_SearchStatusResp.
    ''' </summary>
    Private Sub ProcessStatusReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            Dim stReportReq As New ReportReq
            ' Decoded from the same bytes that ProcessSearchReq reads when the dispatcher runs
            ' both for Util_GetSearchData.
            stReportReq = CType(Bytes2Struct(Bytes2Process, stReportReq.GetType), ReportReq)
            ' Only the report type matters here: the statuses are looked up per type, not per
            ' search.
            stFuncResponse = g_oBusLogic.Util_GetStatus(stReportReq.iReportType)
            If (stFuncResponse.bStatus) Then
                ' Sent as a whole DataTable instead of fixed packets, with iReportType added so
                ' the client can match the statuses to the report.
                SendDt2Client(SocketID, CType(stFuncResponse.oRetObject, DataTable), MessageCodes.Util_SearchStatusResp, stReportReq.iReportType)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
        Catch ex As Exception
            SendInfoMsg(SocketID, stFuncResponse.Msg)
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Process Request to Search
    ''' </summary>
    Private Sub ProcessSearchReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            Dim stReportReq As New ReportReq
            stReportReq = CType(Bytes2Struct(Bytes2Process, stReportReq.GetType), ReportReq)
            ' The whole ReportReq goes to GetSearchData. iReportType then picks how the result
            ' table is packed and which code answers.
            stFuncResponse = g_oBusLogic.GetSearchData(stReportReq)
            If (stFuncResponse.bStatus) Then
                Dim dtActualReport As DataTable = CType(stFuncResponse.oRetObject, DataTable)
                ' Each case copies a different set of columns into its own structure. A report
                ' type matching no case sends nothing, not even an end marker.
                Select Case stReportReq.iReportType
                    Case eUtilReportType.rptPayment
                        Dim stUtilitiesDet As New PaymentUtilities
                        Dim oRowCount As Integer = dtActualReport.Rows.Count - 1
                        ' Payment results use the same 50-entry packets as the pending payment
                        ' list, but answer RET_UTILITY_SEARCHPAY.
                        ReDim stUtilitiesDet.PaymentUtilityDet(49)
                        For R As Integer = 0 To oRowCount
                            Dim tmpint = R Mod 50
                            stUtilitiesDet.PaymentUtilityDet(tmpint).iPUSrNo = dtActualReport.Rows(R)("PUSrNo")
                            stUtilitiesDet.PaymentUtilityDet(tmpint).PUType = dtActualReport.Rows(R)("PUType").ToString
                            stUtilitiesDet.PaymentUtilityDet(tmpint).PartyName = dtActualReport.Rows(R)("PartyName").ToString
                            stUtilitiesDet.PaymentUtilityDet(tmpint).DtOfPayment = dtActualReport.Rows(R)("DtOfPayment")
                            stUtilitiesDet.PaymentUtilityDet(tmpint).PUAmount = dtActualReport.Rows(R)("PUAmount")
                            stUtilitiesDet.PaymentUtilityDet(tmpint).ReqBy = dtActualReport.Rows(R)("ReqBy").ToString
                            If (R + 1) Mod 50 = 0 Then
                                stUtilitiesDet.isLastPacket = 0
                                SendData2Clients(stUtilitiesDet, MessageCodes.RET_UTILITY_SEARCHPAY, SocketID)
                                ReDim stUtilitiesDet.PaymentUtilityDet(49)
                            End If
                        Next
                        stUtilitiesDet.isLastPacket = 1
                        SendData2Clients(stUtilitiesDet, MessageCodes.RET_UTILITY_SEARCHPAY, SocketID)
                    ' Circular results carry title, details and file name, in packets of 50 under
                    ' Ret_UTIL_SEARCHCIR.
                    Case eUtilReportType.rptCir
                        Dim stUtilitiesDet As New CircularUtilities
                        Dim oRowCount As Integer = dtActualReport.Rows.Count - 1
                        ReDim stUtilitiesDet.CircularUtilityDet(49)
                        For R As Integer = 0 To oRowCount
                            Dim tmpint = R Mod 50
                            stUtilitiesDet.CircularUtilityDet(tmpint).iCUSrNo = dtActualReport.Rows(R)("CUSrNo")
                            stUtilitiesDet.CircularUtilityDet(tmpint).CUType = dtActualReport.Rows(R)("CUType").ToString
                            stUtilitiesDet.CircularUtilityDet(tmpint).CUTitle = dtActualReport.Rows(R)("CUTitle").ToString
                            stUtilitiesDet.CircularUtilityDet(tmpint).CUDetails = dtActualReport.Rows(R)("CUDetails").ToString
                            stUtilitiesDet.CircularUtilityDet(tmpint).FileName = dtActualReport.Rows(R)("UpldFileName").ToString
                            If (R + 1) Mod 50 = 0 Then
                                stUtilitiesDet.isLastPacket = 0
                                SendData2Clients(stUtilitiesDet, MessageCodes.Ret_UTIL_SEARCHCIR, SocketID)
                                ReDim stUtilitiesDet.CircularUtilityDet(49)
                            End If
                        Next
                        stUtilitiesDet.isLastPacket = 1
                        SendData2Clients(stUtilitiesDet, MessageCodes.Ret_UTIL_SEARCHCIR, SocketID)
                    ' JV results use the same columns as GetPendingJV, with the reply code
                    ' Ret_UTIL_SEARCHJV.
                    Case eUtilReportType.rptJV
                        Dim stUtilitiesDet As New JVUtilities
                        Dim oRowCount As Integer = dtActualReport.Rows.Count - 1
                        ReDim stUtilitiesDet.JVUtilityDet(49)
                        For R As Integer = 0 To oRowCount
                            Dim tmpint = R Mod 50
                            stUtilitiesDet.JVUtilityDet(tmpint).iJVSrNo = dtActualReport.Rows(R)("JVSrNo")
                            stUtilitiesDet.JVUtilityDet(tmpint).clientCode = dtActualReport.Rows(R)("ClientCode").ToString
                            stUtilitiesDet.JVUtilityDet(tmpint).DtOfPayment = dtActualReport.Rows(R)("DtOfPayment")
                            stUtilitiesDet.JVUtilityDet(tmpint).JVAmount = dtActualReport.Rows(R)("JVAmount")
                            stUtilitiesDet.JVUtilityDet(tmpint).Remarks = dtActualReport.Rows(R)("JVRemarks").ToString
                            stUtilitiesDet.JVUtilityDet(tmpint).Reason = dtActualReport.Rows(R)("ReasonDesc").ToString
                            stUtilitiesDet.JVUtilityDet(tmpint).DtCreditFrom = dtActualReport.Rows(R)("CreditFrom")
                            stUtilitiesDet.JVUtilityDet(tmpint).DtCreditTo = dtActualReport.Rows(R)("CreditTo")
                            If (R + 1) Mod 50 = 0 Then
                                stUtilitiesDet.isLastPacket = 0
                                SendData2Clients(stUtilitiesDet, MessageCodes.Ret_UTIL_SEARCHJV, SocketID)
                                ReDim stUtilitiesDet.JVUtilityDet(49)
                            End If
                        Next
                        stUtilitiesDet.isLastPacket = 1
                        SendData2Clients(stUtilitiesDet, MessageCodes.Ret_UTIL_SEARCHJV, SocketID)
                    ' Journal results use the same columns as GetPendJournals and are sent under
                    ' Ret_UTIL_SEARCHJOURNAL.
                    Case eUtilReportType.rptJournal
                        Dim stUtilitiesDet As New JournalUtilities
                        Dim oRowCount As Integer = dtActualReport.Rows.Count - 1
                        ReDim stUtilitiesDet.JournalUtilityDet(49)
                        For R As Integer = 0 To oRowCount
                            Dim tmpint = R Mod 50
                            With stUtilitiesDet.JournalUtilityDet(tmpint)
                                .iJSrNo = dtActualReport.Rows(R)("JSrNo")
                                .CrClient = dtActualReport.Rows(R)("CrClient").ToString
                                .DbClient = dtActualReport.Rows(R)("DbClient").ToString
                                .DtJournal = dtActualReport.Rows(R)("DtJournal")
                                .JAmount = dtActualReport.Rows(R)("JAmount")
                                .Remarks = dtActualReport.Rows(R)("JRemarks").ToString
                            End With

                            If (R + 1) Mod 50 = 0 Then
                                stUtilitiesDet.isLastPacket = 0
                                SendData2Clients(stUtilitiesDet, MessageCodes.Ret_UTIL_SEARCHJOURNAL, SocketID)
                                ReDim stUtilitiesDet.JournalUtilityDet(49)
                            End If
                        Next
                        stUtilitiesDet.isLastPacket = 1
                        SendData2Clients(stUtilitiesDet, MessageCodes.Ret_UTIL_SEARCHJOURNAL, SocketID)
                    ' Asset results use 20-entry packets like GetPendingAssests, but IsHO is not
                    ' set on these packets.
                    Case eUtilReportType.rptAsset
                        Dim stAssetUtilitiesDet As New AssetUtilities
                        Dim oRowCount As Integer = dtActualReport.Rows.Count - 1
                        ReDim stAssetUtilitiesDet.AssetUtilityDet(19)
                        For R As Integer = 0 To oRowCount
                            Dim tmpint = R Mod 20
                            stAssetUtilitiesDet.AssetUtilityDet(tmpint).AssetId = dtActualReport.Rows(R)("AssetId").ToString
                            stAssetUtilitiesDet.AssetUtilityDet(tmpint).Group = dtActualReport.Rows(R)("Grp").ToString
                            stAssetUtilitiesDet.AssetUtilityDet(tmpint).SubGroup = dtActualReport.Rows(R)("SubGrp").ToString
                            stAssetUtilitiesDet.AssetUtilityDet(tmpint).Descriptn = dtActualReport.Rows(R)("Descriptn").ToString
                            stAssetUtilitiesDet.AssetUtilityDet(tmpint).Supplier = dtActualReport.Rows(R)("Supplier").ToString
                            stAssetUtilitiesDet.AssetUtilityDet(tmpint).Make = dtActualReport.Rows(R)("Make").ToString
                            stAssetUtilitiesDet.AssetUtilityDet(tmpint).Qty = dtActualReport.Rows(R)("Qty")
                            stAssetUtilitiesDet.AssetUtilityDet(tmpint).Model = dtActualReport.Rows(R)("Model").ToString
                            stAssetUtilitiesDet.AssetUtilityDet(tmpint).MfrSerialNo = dtActualReport.Rows(R)("MfrSerialNo").ToString
                            stAssetUtilitiesDet.AssetUtilityDet(tmpint).condtn = dtActualReport.Rows(R)("Condition").ToString
                            stAssetUtilitiesDet.AssetUtilityDet(tmpint).Location = dtActualReport.Rows(R)("Location").ToString
                            stAssetUtilitiesDet.AssetUtilityDet(tmpint).PurchasedOn = dtActualReport.Rows(R)("PurchasedOn")
                            stAssetUtilitiesDet.AssetUtilityDet(tmpint).BillNo = dtActualReport.Rows(R)("BillNo")
                            stAssetUtilitiesDet.AssetUtilityDet(tmpint).Notes = dtActualReport.Rows(R)("Notes").ToString
                            stAssetUtilitiesDet.AssetUtilityDet(tmpint).WarrDesc = dtActualReport.Rows(R)("WarrDesc").ToString
                            stAssetUtilitiesDet.AssetUtilityDet(tmpint).WarrExp = dtActualReport.Rows(R)("WarrExp")
                            stAssetUtilitiesDet.AssetUtilityDet(tmpint).Branch = dtActualReport.Rows(R)("Branch").ToString
                            If (R + 1) Mod 20 = 0 Then
                                stAssetUtilitiesDet.isLastPacket = 0
                                SendData2Clients(stAssetUtilitiesDet, MessageCodes.Ret_UTIL_SEARCHASSET, SocketID)
                                ReDim stAssetUtilitiesDet.AssetUtilityDet(19)
                            End If
                        Next
                        stAssetUtilitiesDet.isLastPacket = 1
                        SendData2Clients(stAssetUtilitiesDet, MessageCodes.Ret_UTIL_SEARCHASSET, SocketID)
                    ' CMS rows reuse PaymentUtility entries: CMSSrNo goes into iPUSrNo and CMSBal
                    ' into PUAmount, with CMSAmount in its own field. The reply code is
                    ' Ret_GETCMS_CLIENT.
                    Case eUtilReportType.rptCMS
                        Dim stPayUtilitiesDet As New PaymentUtilities
                        Dim oRowCount As Integer = dtActualReport.Rows.Count - 1
                        ReDim stPayUtilitiesDet.PaymentUtilityDet(49)
                        For R As Integer = 0 To oRowCount
                            Dim tmpint = R Mod 50
                            stPayUtilitiesDet.PaymentUtilityDet(tmpint).iPUSrNo = dtActualReport.Rows(R)("CMSSrNo")
                            stPayUtilitiesDet.PaymentUtilityDet(tmpint).PUAmount = dtActualReport.Rows(R)("CMSBal")
                            stPayUtilitiesDet.PaymentUtilityDet(tmpint).CMSAmount = dtActualReport.Rows(R)("CMSAmount")
                            If (R + 1) Mod 50 = 0 Then
                                stPayUtilitiesDet.isLastPacket = 0
                                SendData2Clients(stPayUtilitiesDet, MessageCodes.Ret_GETCMS_CLIENT, SocketID)
                                ReDim stPayUtilitiesDet.PaymentUtilityDet(49)
                            End If
                        Next
                        stPayUtilitiesDet.isLastPacket = 1
                        SendData2Clients(stPayUtilitiesDet, MessageCodes.Ret_GETCMS_CLIENT, SocketID)
                    ' Voucher rows store DebitAmt as Amount and EnteredOn as ReqOn, in packets of
                    ' 50 under RET_UTILVOUCHERSEARCH.
                    Case eUtilReportType.rptVoucher
                        Dim stVoucherUtilitiesDet As New VoucherUtilities
                        Dim oRowCount As Integer = dtActualReport.Rows.Count - 1
                        ReDim stVoucherUtilitiesDet.VoucherUtilityDet(49)
                        For R As Integer = 0 To oRowCount
                            Dim tmpint = R Mod 50
                            With stVoucherUtilitiesDet.VoucherUtilityDet(tmpint)
                                .VoucherNo = dtActualReport.Rows(R)("VoucherNo").ToString
                                .Amount = dtActualReport.Rows(R)("DebitAmt")
                                .Expenditure = dtActualReport.Rows(R)("Expenditure").ToString
                                .AccType = dtActualReport.Rows(R)("AccType").ToString
                                .Remarks = dtActualReport.Rows(R)("Remarks").ToString
                                .EmpCd = dtActualReport.Rows(R)("EmpCode").ToString
                                .Enteredby = dtActualReport.Rows(R)("Enteredby").ToString
                                .ReqOn = dtActualReport.Rows(R)("EnteredOn")
                                .Branch = dtActualReport.Rows(R)("BranchId").ToString
                            End With

                            If (R + 1) Mod 50 = 0 Then
                                stVoucherUtilitiesDet.isLastPacket = 0
                                SendData2Clients(stVoucherUtilitiesDet, MessageCodes.RET_UTILVOUCHERSEARCH, SocketID)
                                ReDim stVoucherUtilitiesDet.VoucherUtilityDet(49)
                            End If
                        Next
                        stVoucherUtilitiesDet.isLastPacket = 1
                        SendData2Clients(stVoucherUtilitiesDet, MessageCodes.RET_UTILVOUCHERSEARCH, SocketID)
                End Select
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
        Catch ex As Exception
            SendInfoMsg(SocketID, stFuncResponse.Msg)
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Get required fields form db
    ''' </summary>
    Private Sub ProcessReqdFields(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            Dim stReportReq As New ReportReq
            ' The request is decoded only for iFormtype, which is copied back onto each packet;
            ' GetFields takes no filter.
            stReportReq = CType(Bytes2Struct(Bytes2Process, stReportReq.GetType), ReportReq)
            ' The table's FieldId and IsReq columns map to iFld and IsActive in each entry.
            stFuncResponse = g_oBusLogic.GetFields()
            If (stFuncResponse.bStatus) Then
                Dim dtfields As DataTable = CType(stFuncResponse.oRetObject, DataTable)
                Dim stReqdFldsDet As New ReqdFlds
                Dim oRowCount As Integer = dtfields.Rows.Count - 1
                ' Field packets hold 200 entries (indices 0 to 199), far more than the other
                ' lists.
                ReDim stReqdFldsDet.ReqdFldDet(199)
                For R As Integer = 0 To oRowCount
                    ' For 450 fields, packets go out at R = 199 and R = 399, and the closing
                    ' packet holds fields 400 to 449 in slots 0 to 49.
                    Dim tmpint = R Mod 200
                    stReqdFldsDet.ReqdFldDet(tmpint).iFld = dtfields.Rows(R)("FieldId")
                    stReqdFldsDet.ReqdFldDet(tmpint).IsActive = dtfields.Rows(R)("IsReq")
                    If (R + 1) Mod 200 = 0 Then
                        stReqdFldsDet.isLastPacket = 0
                        ' iFormtype is set on every packet so the client can apply the flags to
                        ' the form that asked.
                        stReqdFldsDet.iFormtype = stReportReq.iFormtype
                        SendData2Clients(stReqdFldsDet, MessageCodes.Ret_UTIL_GETREQDFIELDS, SocketID)
                        ReDim stReqdFldsDet.ReqdFldDet(199)
                    End If
                Next
                stReqdFldsDet.isLastPacket = 1
                stReqdFldsDet.iFormtype = stReportReq.iFormtype
                SendData2Clients(stReqdFldsDet, MessageCodes.Ret_UTIL_GETREQDFIELDS, SocketID)

            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
        Catch ex As Exception
            SendInfoMsg(SocketID, stFuncResponse.Msg)
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Fetches one stored cheque image for the ReportReq and streams it back in chunks through
    ''' SendImageData.
    ''' </summary>
    Private Sub ProcessUtilChqImgReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            Dim stReportReq As New ReportReq
            stReportReq = CType(Bytes2Struct(Bytes2Process, stReportReq.GetType), ReportReq)
            ' The whole ReportReq selects the image, and its iFormtype and iReportType are copied
            ' onto every chunk.
            stFuncResponse = g_oBusLogic.Util_GetchqImg(stReportReq)
            If (stFuncResponse.bStatus) Then
                Dim dtImages As DataTable = CType(stFuncResponse.oRetObject, DataTable)
                ' Only the first row's ImgData is used. An empty table throws on Rows(0) and is
                ' answered by the Catch with stFuncResponse.Msg.
                SendImageData(SocketID, dtImages.Rows(0)("ImgData"), stReportReq, Msgcd)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
        Catch ex As Exception
            SendInfoMsg(SocketID, stFuncResponse.Msg)
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Splits the image into chunks of at most 15000 bytes and sends each one under Util_ReturnChq.
    ''' Every chunk is marked SendComplete 0 except the last, which is marked 1, the same flag that
    ''' ProcessSaveLimitRequest_UTIL waits for on incoming chunks.
    ''' </summary>
    Private Sub SendImageData(ByVal iSocketID As Integer, ByVal ImageData() As Byte, ByVal stReportReq As ReportReq, ByVal MsgCd As MessageCodes)
        ' CopyLen is the upper bound of the buffer, so DataToSend holds 15000 bytes (indices 0 to
        ' 14999).
        Dim CopyLen As Integer = 14999
        Dim DataToSend(CopyLen) As Byte
        Try
            ' A missing or empty image gets an error reply, and no chunk is sent.
            If ImageData Is Nothing OrElse ImageData.Length = 0 Then
                SendErrorMsg(iSocketID, "Image Can not be loaded", MsgCd)
                Exit Sub
            End If
            Do While ImageData.Length > 0
                ' Example: a 9000-byte image fits, so it is sent at once as the only chunk with
                ' SendComplete 1.
                If ImageData.Length <= DataToSend.Length Then
                    ' The remaining bytes are sent as they are, not copied into the buffer, so the
                    ' last chunk keeps its true length for DataRange.
                    DataToSend = ImageData
                    SendData2Clients(CreateStructure(DataToSend, 1, stReportReq, iSocketID, MsgCd), MessageCodes.Util_ReturnChq, iSocketID)
                    Exit Do
                End If
                ' CopyLen + 1 is 15000, which fills the whole buffer from the front of what is
                ' left of the image.
                Array.Copy(ImageData, 0, DataToSend, 0, CopyLen + 1)
                SendData2Clients(CreateStructure(DataToSend, 0, stReportReq, iSocketID, MsgCd), MessageCodes.Util_ReturnChq, iSocketID)
                ' ImageData is replaced by ChopOff's result, and the loop goes on until the
                ' remainder fits in one chunk.
                ImageData = ChopOff(ImageData, DataToSend)
            Loop
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketID, "Failed to Process 'SendImageData'", MsgCd)
        End Try
    End Sub
    ''' <summary>
    ''' Wraps one chunk in a ChequeImage, recording its true length before padding it to the fixed
    ''' 15000 bytes of the layout.
    ''' </summary>
    Private Function CreateStructure(ByVal ImageData() As Byte, ByVal iSendComplete As Byte, ByVal stReportReq As ReportReq, ByVal iSocketID As Integer, ByVal MsgCd As MessageCodes) As ChequeImage
        Dim ImgStruct As New ChequeImage
        Try
            ImgStruct.ImageData = ImageData
            ' Recorded before padding so the receiver knows how many bytes are image data. For a
            ' 9000-byte chunk this is 9000.
            ImgStruct.DataRange = ImageData.Length
            ' ReDim Preserve allocates a new 15000-byte array, copies the chunk into it and
            ' zero-fills the rest, so the caller's array is not changed. A full 15000-byte chunk
            ' is left as it is.
            If ImageData.Length < 15000 Then
                ReDim Preserve ImgStruct.ImageData(15000 - 1)
            End If
            ' 1 marks the final chunk, and 0 means more chunks follow.
            ImgStruct.SendComplete = iSendComplete
            ImgStruct.Formtype = stReportReq.iFormtype
            ImgStruct.ReportType = stReportReq.iReportType
            Return ImgStruct
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketID, "Failed to Process 'CreateStructure'", MsgCd)
            ' Nothing is returned after an error is reported, and SendImageData passes it on to
            ' SendData2Clients.
            Return Nothing
        End Try
    End Function

#Region "CMS"
    ''' <summary>
    ''' Processes request to get pending CMS Request for loginType
    ''' </summary>
    Private Sub ProcessUtilCMSPendingReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim i As New PaymentUtilReqStruct
            i = CType(Bytes2Struct(Bytes2Process, i.GetType), PaymentUtilReqStruct)
            ' LoginId is used as the branch filter, and IsHo comes from the request itself.
            GetPendingCMSRequest(i.LoginId, i.IsHo, SocketID, Msgcd)
        Catch ex As Exception
            SendInfoMsg(SocketID, "Unable to process request")
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' get pending CMS request for BranchId
    ''' </summary>
    Private Sub GetPendingCMSRequest(ByVal sBranchId As String, ByVal isHO As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            ' CMS rows map onto PaymentUtility entries. The table must have CMSSrNo, CMSBal and
            ' CMSAmount, all assigned directly, so a DBNull there throws.
            stFuncResponse = g_oBusLogic.GetCMSReq(sBranchId, isHO)
            If (stFuncResponse.bStatus) Then
                Dim dtRequest As DataTable = CType(stFuncResponse.oRetObject, DataTable)
                Dim oRowCount As Integer = dtRequest.Rows.Count - 1
                Dim stUtilitiesDet As New PaymentUtilities
                ReDim stUtilitiesDet.PaymentUtilityDet(49)
                For R As Integer = 0 To oRowCount
                    Dim iIndex = R Mod 50
                    stUtilitiesDet.PaymentUtilityDet(iIndex).iPUSrNo = dtRequest.Rows(R)("CMSSrNo")
                    ' The balance is sent in PUAmount, and the original amount is sent in
                    ' CMSAmount.
                    stUtilitiesDet.PaymentUtilityDet(iIndex).PUAmount = dtRequest.Rows(R)("CMSBal")
                    stUtilitiesDet.PaymentUtilityDet(iIndex).CMSAmount = dtRequest.Rows(R)("CMSAmount")
                    If (R + 1) Mod 50 = 0 Then
                        stUtilitiesDet.isLastPacket = 0
                        ' isHO is copied onto every packet, and all of them answer RET_CMSPAYREQ,
                        ' the same code the dispatcher sends to ProcessSearchReq.
                        stUtilitiesDet.isHO = isHO
                        SendData2Clients(stUtilitiesDet, MessageCodes.RET_CMSPAYREQ, SocketID)
                        ReDim stUtilitiesDet.PaymentUtilityDet(49)
                    End If
                Next
                stUtilitiesDet.isLastPacket = 1
                stUtilitiesDet.isHO = isHO
                SendData2Clients(stUtilitiesDet, MessageCodes.RET_CMSPAYREQ, SocketID)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
        Catch ex As Exception
            SendInfoMsg(SocketID, stFuncResponse.Msg)
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Processes request to save CMS Req
    ''' </summary>
    Private Sub ProcessCMSSaveReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            Dim iStruct As New PaymentUtility
            iStruct = CType(Bytes2Struct(Bytes2Process, iStruct.GetType), PaymentUtility)
            ' Saves the CMS request held in the decoded PaymentUtility; bStatus picks which
            ' message routine carries Msg.
            stFuncResponse = g_oBusLogic.CMSSaveReq(iStruct)
            If stFuncResponse.bStatus Then
                SendErrorMsg(SocketID, stFuncResponse.Msg, Msgcd)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
            ' Refreshes with isHO 0 for the branch in the request.
            GetPendingCMSRequest(iStruct.BranchId, 0, SocketID, Msgcd)
        Catch ex As Exception
            SendInfoMsg(SocketID, "Failed to save Request")
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' accept\reject CMS Request at BranchLevel
    ''' </summary>
    Private Sub ProcessAccRejCMS(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim i As New FuncResponse
        Try
            Dim stUtilityDet As New PaymentUtility
            stUtilityDet = CType(Bytes2Struct(Bytes2Process, stUtilityDet.GetType), PaymentUtility)
            ' The response is held in i; AccRejCMS applies the decision carried in the decoded
            ' PaymentUtility.
            i = g_oBusLogic.AccRejCMS(stUtilityDet)
            If i.bStatus Then
                SendErrorMsg(SocketID, i.Msg, Msgcd)
            Else
                SendInfoMsg(SocketID, i.Msg)
            End If
            ' Refreshes with isHO 1, sending the list for the same branch.
            GetPendingCMSRequest(stUtilityDet.BranchId, 1, SocketID, Msgcd)
        Catch ex As Exception
            SendInfoMsg(SocketID, "Failed to process request")
            ErrorLog(ex)
        End Try
    End Sub
#End Region

#Region "Utility_vouchers"
    Private Sub ProcessVchrSaveReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            Dim iStruct As New VoucherUtility
            iStruct = CType(Bytes2Struct(Bytes2Process, iStruct.GetType), VoucherUtility)
            ' Saves the decoded VoucherUtility; bStatus then picks which message routine carries
            ' Msg.
            stFuncResponse = g_oBusLogic.SaveVoucher(iStruct)
            If stFuncResponse.bStatus Then
                SendErrorMsg(SocketID, stFuncResponse.Msg, Msgcd)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
            ' Unlike the other save handlers, the refresh takes IsHO from the request, so the list
            ' matches the sender's view.
            GetUnCheckedvouchers(iStruct.Branch, iStruct.IsHO, SocketID, Msgcd)
        Catch ex As Exception
            SendInfoMsg(SocketID, "Failed to save Voucher")
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub ProcessNextVchrReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            Dim stVchrStruct As New VoucherUtility
            stVchrStruct = CType(Bytes2Struct(Bytes2Process, stVchrStruct.GetType), VoucherUtility)
            ' Only Branch is used to look up the next voucher number.
            stFuncResponse = g_oBusLogic.GetNextVchr(stVchrStruct.Branch)
            If (stFuncResponse.bStatus) Then
                Dim dtVcnchrs As DataTable = CType(stFuncResponse.oRetObject, DataTable)
                ' The number is read from the first row. An empty table throws here and is
                ' answered by the Catch.
                stVchrStruct.VoucherNo = dtVcnchrs.Rows(0)("VoucherNo").ToString
                ' The decoded request structure is sent back with VoucherNo filled in, so the
                ' client gets its other fields unchanged.
                SendData2Clients(stVchrStruct, MessageCodes.RET_NEXTVCHRNO, SocketID)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
        Catch ex As Exception
            SendInfoMsg(SocketID, stFuncResponse.Msg)
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub ProcessGetUnCheckedVchrsReq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            Dim stVchrStruct As New VoucherUtility
            stVchrStruct = CType(Bytes2Struct(Bytes2Process, stVchrStruct.GetType), VoucherUtility)
            ' Branch and IsHO both come from the request and are passed on to the shared list
            ' sender.
            GetUnCheckedvouchers(stVchrStruct.Branch, stVchrStruct.IsHO, SocketID, Msgcd)
        Catch ex As Exception
            SendInfoMsg(SocketID, stFuncResponse.Msg)
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub GetUnCheckedvouchers(ByVal sBranchId As String, ByVal isHO As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            ' Shared by the list request, save and accept/reject paths. It sends voucher rows in
            ' packets of 50 under Ret_UnCheckedVchrs.
            stFuncResponse = g_oBusLogic.GetUnCheckedvouchers(sBranchId, isHO)
            If (stFuncResponse.bStatus) Then
                Dim dtVcnchrs As DataTable = CType(stFuncResponse.oRetObject, DataTable)
                Dim oRowCount As Integer = dtVcnchrs.Rows.Count - 1
                Dim stUtilitiesDet As New VoucherUtilities
                ReDim stUtilitiesDet.VoucherUtilityDet(49)
                For R As Integer = 0 To oRowCount
                    Dim tmpint = R Mod 50
                    With stUtilitiesDet.VoucherUtilityDet(tmpint)
                        .VoucherNo = dtVcnchrs.Rows(R)("VoucherNo").ToString
                        .Amount = dtVcnchrs.Rows(R)("DebitAmt")
                        .Expenditure = dtVcnchrs.Rows(R)("Expenditure").ToString
                        .AccType = dtVcnchrs.Rows(R)("AccType").ToString
                        .Remarks = dtVcnchrs.Rows(R)("Remarks").ToString
                        .EmpCd = dtVcnchrs.Rows(R)("EmpCode").ToString
                        .Enteredby = dtVcnchrs.Rows(R)("Enteredby").ToString
                        ' DebitAmt and EnteredOn are assigned directly, so a DBNull in either cell
                        ' throws into the Catch after any earlier packets have gone out.
                        .ReqOn = dtVcnchrs.Rows(R)("EnteredOn")
                        .Branch = dtVcnchrs.Rows(R)("BranchId").ToString
                    End With


                    If (R + 1) Mod 50 = 0 Then
                        stUtilitiesDet.isLastPacket = 0
                        ' isHO is copied onto every packet, including the closing one, so the
                        ' client can tell which view it belongs to.
                        stUtilitiesDet.IsHo = isHO
                        SendData2Clients(stUtilitiesDet, MessageCodes.Ret_UnCheckedVchrs, SocketID)
                        ReDim stUtilitiesDet.VoucherUtilityDet(49)
                    End If
                Next
                stUtilitiesDet.isLastPacket = 1
                stUtilitiesDet.IsHo = isHO
                SendData2Clients(stUtilitiesDet, MessageCodes.Ret_UnCheckedVchrs, SocketID)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
        Catch ex As Exception
            SendInfoMsg(SocketID, stFuncResponse.Msg)
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub ProcessAccRejVchr(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim stFuncResponse As New FuncResponse
        Try
            Dim stVchrStruct As New VoucherUtility
            stVchrStruct = CType(Bytes2Struct(Bytes2Process, stVchrStruct.GetType), VoucherUtility)
            ' Applies the accept or reject in the decoded VoucherUtility; the outcome picks which
            ' message routine carries Msg.
            stFuncResponse = g_oBusLogic.AccRejVchr(stVchrStruct)
            If stFuncResponse.bStatus Then
                SendErrorMsg(SocketID, stFuncResponse.Msg, Msgcd)
            Else
                SendInfoMsg(SocketID, stFuncResponse.Msg)
            End If
            ' Refreshes with the request's own Branch and IsHO, so the sender gets its current
            ' unchecked list back.
            GetUnCheckedvouchers(stVchrStruct.Branch, stVchrStruct.IsHO, SocketID, Msgcd)
        Catch ex As Exception
            SendInfoMsg(SocketID, "Failed to save Payment Request")
            ErrorLog(ex)
        End Try
    End Sub
#End Region

#End Region

End Module
