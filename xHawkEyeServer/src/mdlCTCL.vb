' Serves CTCL requests arriving on a client socket. Each handler decodes the raw request bytes
' with Bytes2Struct where it needs a request structure, asks g_oBusLogic for a FuncResponse, and
' answers on the same SocketID. The three display handlers copy DataTable rows into fixed-size
' pages and send each full page with SendComplete 0. They then always finish with one final page
' flagged SendComplete 1, so the client must keep collecting pages until it sees that flag. The
' save and update handlers reply once, with bStatus set True on success. Any reported or thrown
' failure goes back through SendErrorMsg, tagged with the request's own message code.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Data
Imports System.Threading
Imports System.Object
Imports ClientServer
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.clsCTCLStructures


Module mdlCTCL
    ''' <summary>
    ''' Returns user IDs with their segments in pages of five. With 12 rows, pages go out after rows
    ''' 4 and 9 with SendComplete 0. Rows 10 and 11 land in slots 0 and 1 of the last page, and
    ''' slots 2 to 4 stay default when it is sent with SendComplete 1. With no rows, one empty page
    ''' is sent with SendComplete 1.
    ''' </summary>
    Public Sub ProcessCTCLUserIDRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oFuncResp As FuncResponse
        Dim oResp As New DataTable
        Dim oCtclUserIdResp As New stCTCLUserIDResponse
        Try
            oFuncResp = g_oBusLogic.GetUserId


            If oFuncResp.bStatus = True Then
                oResp = oFuncResp.oRetObject
                ' The row index Mod 5 picks the slot, so row 7 goes to slot 2 of the second page.
                oCtclUserIdResp.Userdata = New stUserData(5 - 1) {}
                Dim icnt As Integer
                For icnt = 0 To oResp.Rows.Count - 1
                    oCtclUserIdResp.Userdata(icnt Mod 5).Userid = CStr(oResp.Rows(icnt).Item("UserId"))
                    oCtclUserIdResp.Userdata(icnt Mod 5).Segment = CStr(oResp.Rows(icnt).Item("Segment"))

                    If (icnt + 1) Mod 5 = 0 Then
                        ' A full page that holds the last row is not sent here; it goes out once
                        ' below with SendComplete 1, so 10 rows give two messages, not three.
                        If (icnt <> oResp.Rows.Count - 1) Then
                            oCtclUserIdResp.SendComplete = 0
                            SendData2Clients(oCtclUserIdResp, MessageCodes.MsgCtclUserIdDisplayRes, SocketID)
                            ' A fresh array is needed; otherwise a short last page would still
                            ' carry the previous page's rows in its unused slots.
                            oCtclUserIdResp.Userdata = New stUserData(5 - 1) {}
                        End If
                    End If
                Next icnt
                oCtclUserIdResp.SendComplete = 1
                SendData2Clients(oCtclUserIdResp, MessageCodes.MsgCtclUserIdDisplayRes, SocketID)
            Else
                ' A business-layer failure forwards its own message text to the client unchanged.
                mdlServer.SendErrorMsg(SocketID, oFuncResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Thrown errors are logged and the client gets a fixed text, including failed column
            ' conversions. Pages already sent before the error are not withdrawn.
            SendErrorMsg(SocketID, "Unable to CTCL UserID Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Looks up the CTCL records for one terminal ID and pages them thirty per message. It follows
    ''' the same full-page and final-page rules as the user ID handler.
    ''' </summary>
    Public Sub ProcessCTCLTerminalIdRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oFuncResp As FuncResponse
        Dim oResp As New DataTable
        Dim oTerminalIdResp As New stDisplayCTCLResponse
        Dim oDisplayReq As New stDisplayCTCLReq
        Dim ibCnt As Integer
        Try

            oDisplayReq = Bytes2Struct(Bytes2Process, oDisplayReq.GetType)
            ' The TerminalID from the decoded request is trimmed before the lookup; no other
            ' request field is used.
            oFuncResp = g_oBusLogic.GetData2Display(oDisplayReq.TerminalID.Trim)

            If oFuncResp.bStatus = True Then
                oResp = oFuncResp.oRetObject
                oTerminalIdResp.DispCTCLData = New stCTCLData(30 - 1) {}
                ' ChkTerminalId tells the client whether the terminal had any records. It is 0
                ' when there are none, and then only the empty final page is sent; otherwise it is
                ' 1.
                If oResp.Rows.Count = 0 Then
                    oTerminalIdResp.ChkTerminalId = 0
                Else
                    oTerminalIdResp.ChkTerminalId = 1
                End If
                For ibCnt = 0 To oResp.Rows.Count - 1
                    Dim iIndex As Integer = ibCnt Mod 30
                    With oTerminalIdResp.DispCTCLData(iIndex)
                        ' Text columns go through ToString, so a DBNull value becomes an empty
                        ' string. The CType to Long or Int32 and the CStr on PhoneNo throw on
                        ' DBNull and end in the Catch.
                        .CTCLData = oResp.Rows(ibCnt).Item("CTCLData").ToString.Trim
                        .MarketSegment = oResp.Rows(ibCnt).Item("MarketSegment").ToString.Trim
                        .NeatUserID = oResp.Rows(ibCnt).Item("NeatUserID").ToString.Trim
                        .LoginID = oResp.Rows(ibCnt).Item("LoginIDOfCTCL").ToString.Trim
                        .PurposeOfId = oResp.Rows(ibCnt).Item("PurposeOfId").ToString.Trim
                        .DateOfActivation = CType(oResp.Rows(ibCnt).Item("DateOfActivation"), Long)
                        .StatusOfOffice = oResp.Rows(ibCnt).Item("StatusOfOffice").ToString.Trim
                        .Address1 = oResp.Rows(ibCnt).Item("Address1").ToString.Trim
                        .Address2 = oResp.Rows(ibCnt).Item("Address2").ToString.Trim
                        .Address3 = oResp.Rows(ibCnt).Item("Address3").ToString.Trim
                        .City = oResp.Rows(ibCnt).Item("City").ToString.Trim
                        .Pincode = CType(oResp.Rows(ibCnt).Item("PinCode"), Int32)
                        .State = oResp.Rows(ibCnt).Item("State").ToString.Trim
                        .PhoneNo = CStr(oResp.Rows(ibCnt).Item("PhoneNo")).Trim
                        .ModeOFConnectivity = oResp.Rows(ibCnt).Item("ModeOFConnectivity").ToString.Trim
                        .NBTest = oResp.Rows(ibCnt).Item("NBtest").ToString.Trim
                        .RegistrationNo = oResp.Rows(ibCnt).Item("RegistrationNo").ToString.Trim
                        ' The column text is parsed by CBool, so it must read as a Boolean such as
                        ' True or False; False is stored as 0.
                        .RefresherCourse = CType(CBool(oResp.Rows(ibCnt).Item("RefresherCourse").ToString), Byte)
                        .LetterRefernceNo = oResp.Rows(ibCnt).Item("LetterRefernceNo").ToString.Trim
                        .PersonName = oResp.Rows(ibCnt).Item("PersonName").ToString.Trim
                        .FathersName = oResp.Rows(ibCnt).Item("FathersName").ToString.Trim
                        .DOBOfApprovedPerson = CType(oResp.Rows(ibCnt).Item("DOBOfApprovedPerson"), Long)
                        .ValidityOfTest = CType(oResp.Rows(ibCnt).Item("ValidityOfTest"), Long)
                        .MapInNo = oResp.Rows(ibCnt).Item("MapInNo").ToString.Trim
                        .PanNo = oResp.Rows(ibCnt).Item("PanNo").ToString.Trim
                        .RelationshipWithMember = oResp.Rows(ibCnt).Item("RelationshipWithMember").ToString.Trim
                        .SubBrokerRegNo = oResp.Rows(ibCnt).Item("SubBrokerRegNo").ToString.Trim
                        .SubBrokerName = oResp.Rows(ibCnt).Item("SubBrokerName").ToString.Trim
                    End With
                    ' The page is sent after slot 29 is filled, at rows 29, 59 and so on, unless
                    ' that row is the last one.
                    If (ibCnt + 1) Mod 30 = 0 Then
                        If (ibCnt <> oResp.Rows.Count - 1) Then
                            oTerminalIdResp.SendComplete = 0
                            SendData2Clients(oTerminalIdResp, MessageCodes.MsgCTCLTerminalIdDisplayRes, SocketID)
                            oTerminalIdResp.DispCTCLData = New stCTCLData(30 - 1) {}
                        End If
                    End If
                Next ibCnt
                oTerminalIdResp.SendComplete = 1
                SendData2Clients(oTerminalIdResp, MessageCodes.MsgCTCLTerminalIdDisplayRes, SocketID)
            Else
                mdlServer.SendErrorMsg(SocketID, oFuncResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, "Unable to CTCL TermnialID Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Passes the decoded save request to GetCTCLActivationData and answers on MsgCtclSaveRes. Only
    ''' the success of the FuncResponse is reported back; none of its data is.
    ''' </summary>
    Public Sub ProcessCTCLRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oFuncResp As FuncResponse
        Dim oSaveCTCLData As New stCtclRequest
        Dim oSaveCTCLResp As New stCtclResponse
        Try
            oSaveCTCLData = Bytes2Struct(Bytes2Process, oSaveCTCLData.GetType)
            oFuncResp = g_oBusLogic.GetCTCLActivationData(oSaveCTCLData)
            ' A fresh response keeps bStatus at its default False until success sets it.
            oSaveCTCLResp = New stCtclResponse
            If oFuncResp.bStatus Then
                oSaveCTCLResp.bStatus = True
                mdlServer.SendData2Clients(oSaveCTCLResp, MessageCodes.MsgCtclSaveRes, SocketID)
            Else
                mdlServer.SendErrorMsg(SocketID, oFuncResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, "Unable to Process Save CTCL Activation Data Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Returns display rows for the decoded request in pages of five. TerminalID is filled from the
    ''' CTCLTerminalID column, which the per-terminal handler omits. Unlike that handler, no value
    ''' here is trimmed except PhoneNo.
    ''' </summary>
    Public Sub ProcessDataRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oFuncResp As FuncResponse
        Dim oDisplayReq As New stDisplayRequest
        Dim oDisplayRes As New stDisplayResponse
        Dim ibCnt As Integer
        Dim oResp As New DataTable
        Try
            oDisplayReq = Bytes2Struct(Bytes2Process, oDisplayReq.GetType)
            oFuncResp = g_oBusLogic.GetDisplayData(oDisplayReq)
            If oFuncResp.bStatus Then
                Dim iIndex As Integer
                oResp = oFuncResp.oRetObject
                oDisplayRes.DisplayData = New stDisplayData(5 - 1) {}
                For ibCnt = 0 To oResp.Rows.Count - 1
                    iIndex = ibCnt Mod 5
                    With oDisplayRes.DisplayData(iIndex)
                        .CTCLData = oResp.Rows(ibCnt).Item("CTCLData").ToString
                        .MarketSegment = oResp.Rows(ibCnt).Item("MarketSegment").ToString
                        .NeatUserID = oResp.Rows(ibCnt).Item("NeatUserID").ToString
                        .TerminalID = oResp.Rows(ibCnt).Item("CTCLTerminalID").ToString
                        .LoginID = oResp.Rows(ibCnt).Item("LoginIDOfCTCL").ToString
                        .PurposeOfId = oResp.Rows(ibCnt).Item("PurposeOfId").ToString
                        .DateOfActivation = CType(oResp.Rows(ibCnt).Item("DateOfActivation"), Long)
                        .StatusOfOffice = oResp.Rows(ibCnt).Item("StatusOfOffice").ToString
                        .Address1 = oResp.Rows(ibCnt).Item("Address1").ToString
                        .Address2 = oResp.Rows(ibCnt).Item("Address2").ToString
                        .Address3 = oResp.Rows(ibCnt).Item("Address3").ToString
                        .City = oResp.Rows(ibCnt).Item("City").ToString
                        .Pincode = CType(oResp.Rows(ibCnt).Item("PinCode"), Int32)
                        .State = oResp.Rows(ibCnt).Item("State").ToString
                        .PhoneNo = CStr(oResp.Rows(ibCnt).Item("PhoneNo")).Trim
                        .ModeOFConnectivity = oResp.Rows(ibCnt).Item("ModeOFConnectivity").ToString
                        .NBTest = oResp.Rows(ibCnt).Item("NBtest").ToString
                        .RegistrationNo = oResp.Rows(ibCnt).Item("RegistrationNo").ToString
                        .RefresherCourse = CType(CBool(oResp.Rows(ibCnt).Item("RefresherCourse").ToString), Byte)
                        .RefresherCourse = CType(CBool(oResp.Rows(ibCnt).Item("RefresherCourse").ToString), Byte)
                        .LetterRefernceNo = oResp.Rows(ibCnt).Item("LetterRefernceNo").ToString
                        .PersonName = oResp.Rows(ibCnt).Item("PersonName").ToString
                        .FathersName = oResp.Rows(ibCnt).Item("FathersName").ToString
                        .DOBOfApprovedPerson = CType(oResp.Rows(ibCnt).Item("DOBOfApprovedPerson"), Long)
                        .ValidityOfTest = CType(oResp.Rows(ibCnt).Item("ValidityOfTest"), Long)
                        .MapInNo = oResp.Rows(ibCnt).Item("MapInNo").ToString
                        .PanNo = oResp.Rows(ibCnt).Item("PanNo").ToString
                        .RelationshipWithMember = oResp.Rows(ibCnt).Item("RelationshipWithMember").ToString
                        .SubBrokerRegNo = oResp.Rows(ibCnt).Item("SubBrokerRegNo").ToString
                        .SubBrokerName = oResp.Rows(ibCnt).Item("SubBrokerName").ToString
                    End With

                    If (ibCnt + 1) Mod 5 = 0 Then
                        If (ibCnt <> oResp.Rows.Count - 1) Then
                            oDisplayRes.SendComplete = 0
                            SendData2Clients(oDisplayRes, MessageCodes.MsgCtclDataDisplayRes, SocketID)
                            oDisplayRes.DisplayData = New stDisplayData(5 - 1) {}
                        End If
                    End If
                    ' Pauses the handler thread 20 ms after rows 0, 10, 20 and so on, spacing out
                    ' the pages written to the socket. For example, 100 rows add ten pauses, about
                    ' 200 ms.
                    If ibCnt Mod 10 = 0 Then
                        Thread.Sleep(20)
                    End If
                Next ibCnt
                ' This page is always sent, even after zero rows, so the client's wait for
                ' SendComplete 1 ends.
                oDisplayRes.SendComplete = 1
                SendData2Clients(oDisplayRes, MessageCodes.MsgCtclDataDisplayRes, SocketID)
            Else
                mdlServer.SendErrorMsg(SocketID, oFuncResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process CTCL Display Data Request", Msgcd)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the decoded update through UpdateClient. On success it answers on MsgCtclClientData
    ''' with a stCtclResponse whose bStatus is True.
    ''' </summary>
    Public Sub ProcessUpdateCLientRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Dim oFuncResp As FuncResponse
        Dim oUpdateCtcldata As New stCtclResponse
        Dim oUpateCtclReq As New stUpdateCTCLReq
        Try
            oFuncResp = New FuncResponse
            oUpateCtclReq = Bytes2Struct(Bytes2Process, oUpateCtclReq.GetType)
            oFuncResp = g_oBusLogic.UpdateClient(oUpateCtclReq)
            oUpdateCtcldata = New stCtclResponse
            If oFuncResp.bStatus Then
                oUpdateCtcldata.bStatus = True
                mdlServer.SendData2Clients(oUpdateCtcldata, MessageCodes.MsgCtclClientData, SocketID)
            Else
                ' On a business-layer failure the error goes out under the request code Msgcd, not
                ' MsgCtclClientData.
                mdlServer.SendErrorMsg(SocketID, oFuncResp.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            mdlServer.SendErrorMsg(SocketID, "Unable to Process Update CTCL Client Request", Msgcd)
        End Try
    End Sub
End Module
