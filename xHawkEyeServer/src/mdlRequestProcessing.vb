Imports System.Net.Sockets
Imports xHawkEyeServer.mdlServer
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.clsADO
Imports System.Windows.Forms
Imports ClassLibrary
Imports System.Threading
Imports ClientServer
Imports xHawkEyeStructures

Module mdlRequestProcessing
    Private m_objdataLog As New clsWriteLog(Application.StartupPath & "\logs\" & "datadetails" & ".txt")
    Private m_htVerNos As New Hashtable
    Private m_htNewVerReqSent As New Hashtable
    Dim iHOUser As Integer = 1
    Private g_bImageDataLoaded As Boolean
    Private g_bAddDataLoaded As Boolean
    Private g_sLoginID As String
    Dim g_bHOUser As Boolean = False
    Public g_htLoginIDs As New Hashtable
    Public g_stEmailDetails As New EmailDetails
    Public g_DtReqTimes As DataTable
    Public s As Long

    Private Function CanReqDataNow(ByVal MsgCd As MessageCodes) As Boolean
        Dim strTime As String
        Dim drarr As DataRow()
        Try
            If Not IsNothing(g_DtReqTimes) Then
                strTime = Now.ToString("hh:mm")
                drarr = g_DtReqTimes.Select("Msgcd = " & MsgCd & " AND BLOCKSTARTTIME >= '" & strTime & "' AND BLOCKENDTIME <='" & strTime & "'")
                If drarr.GetUpperBound(0) > 0 Then
                    Return False
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return True
    End Function
    Public Function ProcessBytesRes(ByVal BytesRes() As Byte, _
                ByVal SocketID As Integer, _
                ByVal Msgcd As MessageCodes) As Integer
        Dim iStartTime, iEndtime As Integer
        Dim Success As Boolean = True

        Try
            m_objdataLog.Add(Now.ToString("dd-MMM-yy HH:mm:ss.ffff") & "," & SocketID & ", Connection received ->" & Msgcd.ToString)
            iStartTime = D2N(Now)

            If Msgcd = MessageCodes.TEST Then
                ProcessTEST(BytesRes, SocketID)
            End If
            UpdateGrid(SocketID, GetDescription(Msgcd) & " Request", "", "", "")

            If Msgcd <> MessageCodes.VERNO Then
                If Not m_htNewVerReqSent.Contains(SocketID) AndAlso Not CheckNewVersion(SocketID) Then
                    If Not m_htNewVerReqSent.Contains(SocketID) Then
                        m_htNewVerReqSent.Add(SocketID, Msgcd)
                    End If
                    m_objdataLog.Add(Now.ToString("dd-MMM-yy HH:mm:ss.ffff") & "," & SocketID & ", exit function")
                    ClientServer.mdlChkNewVer.SendVerReq(g_oServer(SocketID), 0)
                    Exit Function
                End If
                If Not CheckNewVersion(SocketID) Then
                    m_objdataLog.Add(Now.ToString("dd-MMM-yy HH:mm:ss.ffff") & "," & SocketID & ", exit function")
                    Exit Function
                End If
            End If

            Success = True
            Select Case Msgcd
                Case MessageCodes.VERNO : ProcessVerNo(BytesRes, SocketID)
                Case MessageCodes.LOGIN_REQUEST
                    If Not ProcessLoginRequestNew(BytesRes, SocketID, Msgcd) Then
                        Exit Function
                    End If
                Case MessageCodes.LOGIN_RECONN_REQUEST : ProcessReconnRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.LOGOUT_REQUEST : ProcessLogoutRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.PLM_REQUEST : ProcessPLMRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.CHANGE_PASSWORD_REQ : ProcessChangePwdRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_ZONE_REMARKS_VALIDATE : ProcessZoneRemarksValidateRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.REQ_GET_REMARKS : ProcessGetRemarks(BytesRes, SocketID, Msgcd)
                Case MessageCodes.VALIDATE_ENTITY : SendClientMemData(BytesRes, SocketID)
                Case MessageCodes.REQ_MASTER_DATA_DOWNLOAD_VERFY, MessageCodes.REQ_MASTER_DATA_DOWNLOAD
                    Dim clmast As New clsMastReq()
                    clmast.BytesRecd = BytesRes
                    clmast.SocketID = SocketID
                    ThreadPool.QueueUserWorkItem(AddressOf clmast.ProcessMasterDownloadRequest)
                Case MessageCodes.MENU_DYNAMICREPORTS : ProcessDynamicReportRequest(BytesRes, SocketID, Msgcd)
                Case Else
                    Success = False
            End Select
            If Not Success Then Success = mdlReq_ClientSpecific.ProcessBytesResAllClients(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlReq_Exchange.ProcessBytesResExchange(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlReq_Limit.ProcessBytesResLimit(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlReq_DashBoard.ProcessBytesResDashBoard(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlReq_DashBoardNew.ProcessBytesResDashBoardNew(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlReq_CSS.ProcessBytesRes_CSS(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlReq_xHawkEye.ProcessBytesResHawkEye(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlReq_Utilities.ProcessBytesResUtilities(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlReq_CTCL.ProcessBytesResCTCL(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlreq_Utils.ProcessBytesResUtil(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlreq_Utils.ProcessBytesRemarks(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlReqRMDashBoard.ProcessBytesResRMDashBoardNew(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlReqPointer.ProcessBytesResPointer(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = mdlReq_Masters.ProcessBytesResMasters(BytesRes, SocketID, Msgcd)

            iEndtime = D2N(Now)
            Dim LoginId As String
            LoginId = ""
            LoginId = GetLoginId(SocketID).Trim
            CLIENTREQUESTLOGS(Msgcd, Msgcd.ToString, SocketID, LoginId, iStartTime, iEndtime)
            UpdateGrid(SocketID, Msgcd.ToString, LoginId.Trim, "", "")

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process 'ProcessBytesRes'", Msgcd)
        End Try
    End Function

    Private Sub CLIENTREQUESTLOGS(ByVal MsgCode As UShort, ByVal MsgText As String, ByVal SocketId As Integer, ByVal LoginId As String, ByVal iStartTime As Integer, ByVal iEndtime As Integer)
        Try
            g_oBusLogic.CLIENTREQUESTLOGS(MsgCode, MsgText, SocketId, LoginId, iStartTime, iEndtime)
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketId, "Unable to Process 'CLIENTREQUESTLOGS'", CType(MsgCode, MessageCodes))
        End Try
    End Sub

    Public Function GetLoginId(ByVal SocketId As Integer) As String
        Dim i As Integer
        GetLoginId = ""
        Try
            i = g_slClients.IndexOfValue(SocketId)
            If i <> -1 Then
                GetLoginId = g_slClients.GetKey(i).ToString.Trim
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    Public Function GetSocketId(ByVal ClientCode As String) As Integer
        Dim i As Integer
        Dim sSocketId As String
        sSocketId = ""
        Try
            i = g_slClients.IndexOfKey(ClientCode)
            If i <> -1 Then
                sSocketId = g_slClients.GetByIndex(i).ToString.Trim
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return CInt(sSocketId)
    End Function
    Public Function GetPublicIp(ByVal iSocketID As Integer) As String
        Dim sPublicIP As String = "NO IP"
        Try
            Return g_oServer(iSocketID).PublicIP
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return sPublicIP
    End Function
    Public Sub ProcessVerNo(ByVal Bytes2Process() As Byte, _
            ByVal iSocketID As Integer)
        Try
            Dim VerNo As New ClientEXEVerNo
            VerNo = CType(Bytes2Struct(Bytes2Process, VerNo.GetType), ClientEXEVerNo)
            If m_htVerNos.Contains(iSocketID) Then
                m_htVerNos.Item(iSocketID) = VerNo.VerNo
            Else : m_htVerNos.Add(iSocketID, VerNo.VerNo)
            End If
            UpdateGrid(iSocketID, "", "", "", VerNo.VerNo)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub ProcessTEST(ByVal Bytes2Process() As Byte, ByVal iSocketID As Integer)
        Dim VerNo As New TEST
        Try
            VerNo = CType(Bytes2Struct(Bytes2Process, VerNo.GetType), TEST)
            Dim clsadoCon As New clsADO
            clsadoCon.ExecuteNonQuery(VerNo.SQL, g_sConnStr)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Function IsValidVer(ByVal iSocketID As Integer) As Boolean
        Dim SerVer As String()
        Dim ClVer As String()
        Try
            If m_htVerNos.Contains(iSocketID) Then
                Dim stVer As String = m_htVerNos.Item(iSocketID).ToString
                SerVer = stVer.Split("."c)
                Dim stAllowedVer As String = gblVar.ClientVersion
                If gblVar.VersionAllowed <> "" Then
                    stAllowedVer = gblVar.VersionAllowed
                End If
                ClVer = stAllowedVer.Split("."c)

                If CInt(SerVer(3)) < CInt(ClVer(3)) Then
                    Return False
                Else
                    Return True
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    Public Sub ProcessLoginRequest(ByVal Bytes2Process() As Byte, _
                                    ByVal iSocketID As Integer, _
                                    ByVal MsgCd As MessageCodes)
        Dim IsValid As Boolean
        Dim LoginReq As New ClientLoginRequest
        Dim StatRes As FuncResponse
        Try
            LoginReq = CType(Bytes2Struct(Bytes2Process, LoginReq.GetType), ClientLoginRequest)
            Dim sMsg As String = " Old Version. Login disallowed "
            If Not IsValidVer(iSocketID) Then
                SendErrorMsg(iSocketID, sMsg, MsgCd)
                UpdateGrid(iSocketID, sMsg & " for " & LoginReq.ClientCode, "", "", "")
                Exit Sub
            End If

            LoginReq.PublicIP = GetPublicIp(iSocketID)
            StatRes = g_oBusLogic.ValidateLogin(LoginReq, g_slClients)
            IsValid = False
            If StatRes.bStatus Then
                Dim LogRes As New ClientLoginResponse
                Dim dtResult As DataTable
                dtResult = CType(StatRes.oRetObject, DataTable)
                If Not IsNothing(dtResult) Then
                    If dtResult.Rows.Count >= 1 Then
                        Dim bCanlogin As Boolean = False
                        bCanlogin = CInt(dtResult.Rows(0)("STATUSCD")) = 0

                        If bCanlogin = False Then
                            LogRes.Success = 0
                            LogRes.Message = dtResult.Rows(0)("REMARKS").ToString()
                        Else

                            LogRes.Success = 255
                            If g_slClients.IndexOfKey(LoginReq.ClientCode) = -1 Then
                                g_slClients.Add(LoginReq.ClientCode, iSocketID)
                            End If
                            If g_htLoginIDs.ContainsKey(iSocketID) Then
                                g_htLoginIDs.Item(iSocketID) = LoginReq.ClientCode
                            Else
                                g_htLoginIDs.Add(iSocketID, LoginReq.ClientCode)
                            End If


                            If CStr(dtResult.Rows(0)("BranchID")) <> "0" Then
                                LogRes.BranchID = CStr(dtResult.Rows(0)("BranchID"))
                            Else : LogRes.BranchID = ""
                            End If
                            If dtResult.Rows(0)("UserName") IsNot DBNull.Value Then
                                If CStr(dtResult.Rows(0)("UserName")) <> "0" Then
                                    LogRes.Name = CStr(dtResult.Rows(0)("UserName"))
                                Else : LogRes.Name = ""
                                End If
                                LogRes.Name = ""
                            End If
                            LogRes.isIDBound = CByte(dtResult.Rows(0)("IsIDBound"))

                            If LogRes.isIDBound = 1 Then
                                AddRMClientsToCollection(LoginReq.ClientCode, iSocketID)
                            End If

                            LogRes.BroadCastIP = CStr(dtResult.Rows(0)("IP"))
                            LogRes.iBCASTPort = CLng(dtResult.Rows(0)("iBcastPort"))


                            LogRes.ClientType = CStr(dtResult.Rows(0)("clientType"))
                            LogRes.AppName = CStr(dtResult.Rows(0)("AppName"))
                            LogRes.Value = CInt(dtResult.Rows(0)("value"))
                            LogRes.BranchID = CStr(dtResult.Rows(0)("BranchID"))
                            LogRes.UserRight = CInt(dtResult.Rows(0)("UserRight"))

                            If dtResult.Columns.IndexOf("CalcOptionPL") <> -1 Then
                                LogRes.bCalcOptionPL = CType(dtResult.Rows(0)("CalcOptionPL"), Boolean)
                            End If

                            If LogRes.Success = 0 OrElse LogRes.isIDBound = 0 Then
                            Else : IsValid = True
                            End If

                            LogRes.isNewVersionRel = 0

                            If dtResult.Rows(0)("IsHO") IsNot DBNull.Value Then
                                If CInt(dtResult.Rows(0)("IsHO")) = iHOUser Then
                                    LogRes.bisHO = True
                                    If mdlCommon.g_htHOLoginIDs.ContainsKey(LoginReq.ClientCode) Then
                                        mdlCommon.g_htHOLoginIDs.Item(LoginReq.ClientCode) = iSocketID
                                    Else : mdlCommon.g_htHOLoginIDs.Add(LoginReq.ClientCode, iSocketID)
                                    End If
                                Else : LogRes.bisHO = False
                                End If
                            Else : LogRes.bisHO = False
                            End If

                            If LogRes.isNewVersionRel = 0 Then
                                Select Case CType(dtResult.Rows(0)("UserRight"), eUserLevels)
                                    Case eUserLevels.RISKMANAGER
                                        If g_slHOUsers.IndexOfKey(iSocketID) = -1 Then
                                            g_slHOUsers.Add(iSocketID, iSocketID)
                                        End If
                                    Case eUserLevels.ENTITY
                                        If g_alEntities.IndexOf(iSocketID) = -1 Then
                                            g_alEntities.Add(iSocketID)
                                        End If
                                End Select

                                If LogRes.bisHO AndAlso g_slHOUsers.IndexOfKey(iSocketID) = -1 Then
                                    g_slHOUsers.Add(iSocketID, iSocketID)
                                End If
                            End If

                            LogRes.Message = CStr(dtResult.Rows(0)("REMARKS"))
                            If CStr(dtResult.Rows(0)("REMARKS")) <> "" Then
                                UpdateGrid(iSocketID, CStr(dtResult.Rows(0)("REMARKS")), LoginReq.ClientCode, LoginReq.PublicIP, "")
                            End If

                        End If
                    Else
                        LogRes.Message = CStr(dtResult.Rows(0)("Msg"))
                        LogRes.Success = 0
                    End If
                Else
                    LogRes.Message = StatRes.Msg
                    LogRes.Success = 0
                End If
                SendData2Clients(LogRes, MessageCodes.LOGIN_RESPONSE, iSocketID)
                If IsValid Then
                    SendUsrMenuRights(iSocketID, LoginReq.ClientCode, MsgCd)
                    UpdateLog("Login Validated for, " & LoginReq.ClientCode, False)
                    UpdateGrid(iSocketID, "Login Successful", LoginReq.ClientCode, LoginReq.PublicIP, "")
                End If
            End If
        Catch ex As Exception
            SendErrorMsg(iSocketID, " Error to process Login Request ", MsgCd)
            UpdateGrid(iSocketID, " Error to process Login Request ", "", "", "")
            ErrorLog(ex)
        End Try
    End Sub
    Private Function CheckNewVersion(ByVal iSocketID As Integer) As Boolean
        Try
            Dim LogRes As New ClientLoginResponse
            Dim sMsg As String = " Old Version. Login disallowed."
            If gblVar.VersionMsg <> "" Then
                sMsg = gblVar.VersionMsg
            End If
            If Not IsValidVer(iSocketID) Then
                LogRes.Message = sMsg
                LogRes.Success = 0
                If sMsg <> "" Then
                    SendData2Clients(LogRes, MessageCodes.LOGIN_RESPONSE, iSocketID)
                    SendErrorMsg(iSocketID, sMsg, 0)
                End If
            Else
                Return True
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return True
        End Try
    End Function
    Public Function ProcessLoginRequestNew(ByVal Bytes2Process() As Byte, _
                                    ByVal iSocketID As Integer, _
                                    ByVal MsgCd As MessageCodes) As Boolean
        Try
            Dim LoginReq As New ClientLoginRequestNEW
            Dim LogRes As New ClientLoginResponse
            LoginReq = CType(Bytes2Struct(Bytes2Process, LoginReq.GetType), ClientLoginRequestNEW)
            LoginReq.PublicIP = GetPublicIp(iSocketID)

            Dim StatRes As FuncResponse
            StatRes = g_oBusLogic.ValidateLogin(LoginReq, g_slClients)
            Dim IsValid As Boolean = False
            If StatRes.bStatus Then
                Dim dtResult As DataTable
                dtResult = CType(StatRes.oRetObject, DataTable)
                If Not IsNothing(dtResult) Then
                    If dtResult.Rows.Count >= 1 Then
                        Dim bCanlogin As Boolean = False
                        bCanlogin = CInt(dtResult.Rows(0)("STATUSCD")) = 0

                        If bCanlogin = False Then
                            LogRes.Success = 0
                            LogRes.Message = dtResult.Rows(0)("REMARKS").ToString()
                        Else

                            LogRes.Success = 255
                            If dtResult.Rows(0)("IsHO") IsNot DBNull.Value Then
                                If CInt(dtResult.Rows(0)("IsHO")) = iHOUser Then
                                    LogRes.bisHO = True
                                    g_bHOUser = True
                                Else : LogRes.bisHO = False
                                    g_bHOUser = False
                                End If
                            Else : LogRes.bisHO = False
                                g_bHOUser = False
                            End If

                            If CStr(dtResult.Rows(0)("BranchID")) <> "0" Then
                                LogRes.BranchID = CStr(dtResult.Rows(0)("BranchID"))
                            Else : LogRes.BranchID = ""
                            End If
                            If dtResult.Rows(0)("UserName") IsNot DBNull.Value Then
                                If CStr(dtResult.Rows(0)("UserName")) <> "0" Then
                                    LogRes.Name = CStr(dtResult.Rows(0)("UserName"))
                                Else : LogRes.Name = ""
                                End If
                                LogRes.Name = ""
                            End If
                            LogRes.isIDBound = CByte(dtResult.Rows(0)("IsIDBound"))

                            If LogRes.isIDBound = 1 Then
                                AddRMClientsToCollection(LoginReq.ClientCode, iSocketID)
                            End If
                            If LoginReq.ConnectionType = 0 Then
                                LogRes.BroadCastIP = CStr(dtResult.Rows(0)("IP"))
                            Else
                                LogRes.BroadCastIP = CStr(dtResult.Rows(0)("PublicIP"))
                            End If
                            LogRes.iBCASTPort = CLng(dtResult.Rows(0)("iBcastPort"))


                            LogRes.ClientType = CStr(dtResult.Rows(0)("clientType"))
                            LogRes.AppName = CStr(dtResult.Rows(0)("AppName"))
                            LogRes.Value = CInt(dtResult.Rows(0)("value"))
                            LogRes.BranchID = CStr(dtResult.Rows(0)("BranchID"))
                            LogRes.UserRight = CInt(dtResult.Rows(0)("UserRight"))
                            LogRes.LastLoginDt = D2N(Now)
                            If dtResult.Columns.IndexOf("AutoRefresh") <> -1 Then
                                LogRes.AutoRefresh = CInt(dtResult.Rows(0)("AutoRefresh"))
                            End If
                            If dtResult.Columns.IndexOf("Seg4Trading") <> -1 Then
                                LogRes.Seg4Trading = CUShort(dtResult.Rows(0)("Seg4Trading"))
                            End If
                            If dtResult.Columns.IndexOf("CalcOptionPL") <> -1 Then
                                LogRes.bCalcOptionPL = CType(dtResult.Rows(0)("CalcOptionPL"), Boolean)
                            End If

                            If dtResult.Columns.IndexOf("Product") <> -1 Then
                                LogRes.Product = CInt(dtResult.Rows(0)("Product"))
                            End If
                            If dtResult.Columns.IndexOf("DateTime") <> -1 Then
                                LogRes.DateTime = CDate(dtResult.Rows(0)("DateTime"))
                            End If

                            If LogRes.Success <> 0 Then
                                IsValid = True
                            End If

                            LogRes.isNewVersionRel = 0

                            If g_slClients.IndexOfKey(LoginReq.ClientCode) = -1 Then
                                g_slClients.Add(LoginReq.ClientCode, iSocketID)
                            Else
                                g_slClients(LoginReq.ClientCode) = iSocketID
                            End If
                            If IsValid Then
                                Dim eUserLevel As eUserLevels = CType(dtResult.Rows(0)("UserRight"), eUserLevels)
                                If LogRes.bisHO Then
                                    If g_slHOUsers.IndexOfKey(iSocketID) = -1 Then
                                        g_slHOUsers.Add(iSocketID, iSocketID)
                                    End If
                                    If mdlCommon.g_htHOLoginIDs.ContainsKey(LoginReq.ClientCode) Then
                                        mdlCommon.g_htHOLoginIDs.Item(LoginReq.ClientCode) = iSocketID
                                    Else : mdlCommon.g_htHOLoginIDs.Add(LoginReq.ClientCode, iSocketID)
                                    End If
                                ElseIf eUserLevel = eUserLevels.ENTITY Then
                                    If g_alEntities.IndexOf(iSocketID) = -1 Then
                                        g_alEntities.Add(iSocketID)
                                    End If
                                End If
                            End If

                            LogRes.Message = CStr(dtResult.Rows(0)("REMARKS"))
                            If CStr(dtResult.Rows(0)("REMARKS")) <> "" Then
                                UpdateGrid(iSocketID, CStr(dtResult.Rows(0)("REMARKS")), LoginReq.ClientCode, LoginReq.PublicIP, "")
                            End If
                            If dtResult.Columns.IndexOf("SegAllowed") <> -1 Then
                                LogRes.Seg4Viewing = Conv2Int(dtResult.Rows(0)("SegAllowed"))
                            End If

                        End If
                    Else
                        LogRes.Message = CStr(dtResult.Rows(0)("Msg"))
                        LogRes.Success = 0
                    End If
                Else
                    LogRes.Message = StatRes.Msg
                    LogRes.Success = 0
                End If
                SendData2Clients(LogRes, MessageCodes.LOGIN_RESPONSE, iSocketID)

                If IsValid Then
                    If g_htLoginIDs.ContainsKey(iSocketID) Then
                        g_htLoginIDs.Item(iSocketID) = LoginReq.ClientCode
                    Else : g_htLoginIDs.Add(iSocketID, LoginReq.ClientCode)
                    End If
                    SendUserDetails(iSocketID, MsgCd, dtResult, LoginReq)
                    If g_bHOUser AndAlso gblVar.ClientType = "MIRETOR" Then
                        g_sLoginID = "HO"
                    ElseIf g_bHOUser Then
                        g_sLoginID = ""
                    ElseIf g_bHOUser = False Then
                        g_sLoginID = LoginReq.ClientCode.Trim
                    End If
                    SendClientMemData(Bytes2Process, iSocketID, g_sLoginID)
                    SendClientDetailsData(iSocketID, g_sLoginID, MessageCodes.ClientDetailsData)
                    SendEmailDetails(iSocketID, LoginReq.ClientCode, MsgCd)
                    SendUsrMenuRights(iSocketID, LoginReq.ClientCode, MsgCd)
                    SendMenuNames(iSocketID, LoginReq.ClientCode, MessageCodes.MenuNames)
                    If gblVar.ClientType = "MINEZO" Then
                        ProcessAutoSaveTime(Bytes2Process, iSocketID, MsgCd)
                    End If

                    SendDynamicMenus(iSocketID, LoginReq.ClientCode, MsgCd)
                    UpdateLog("Login Validated for, " & LoginReq.ClientCode, False)
                    UpdateGrid(iSocketID, "Login Successful", LoginReq.ClientCode, LoginReq.PublicIP, "")
                    UpdateLoginLogs(iSocketID, "Login", LoginReq.ClientCode, LoginReq.PublicIP, "")
                End If
            End If
            Return True
        Catch ex As Exception
            SendErrorMsg(iSocketID, " Error to process Login Request ", MsgCd)
            UpdateGrid(iSocketID, " Error to process Login Request ", "", "", "")
            ErrorLog(ex)
        End Try
    End Function

    Public Sub ProcessReconnRequest(ByVal Bytes2Process() As Byte, _
                                    ByVal iSocketID As Integer, _
                                    ByVal MsgCd As MessageCodes)
        Try
            Dim LoginReq As New ClientLoginRequestNEW
            LoginReq = CType(Bytes2Struct(Bytes2Process, LoginReq.GetType), ClientLoginRequestNEW)
            LoginReq.PublicIP = GetPublicIp(iSocketID)
            Dim LogRes As New ClientLoginResponse
            If g_lngNewVersionReleasedDate >= LoginReq.LastLoginDt Then
                LogRes.isNewVersionRel = 255
                SendErrorMsg(iSocketID, " New Version Released. Close and start again  ", MsgCd)
                g_oServer.Close(iSocketID)
                Exit Sub
            Else
                LogRes.isNewVersionRel = 0
            End If


            LoginReq.PublicIP = GetPublicIp(iSocketID)
            AddRMClientsToCollection(LoginReq.ClientCode, iSocketID)
            Dim oldSocketidForHO As Integer = 0

            oldSocketidForHO = g_slClients.Item(LoginReq.ClientCode)

            If g_slClients.IndexOfKey(LoginReq.ClientCode) = -1 Then
                g_slClients.Add(LoginReq.ClientCode, iSocketID)
            Else : g_slClients(LoginReq.ClientCode) = iSocketID
            End If

            If g_slHOUsers.IndexOfKey(oldSocketidForHO) <> -1 Then
                g_slHOUsers.Add(iSocketID, iSocketID)
                g_slHOUsers.Remove(oldSocketidForHO)
            End If

            If g_alEntities.IndexOf(oldSocketidForHO) <> -1 Then
                g_alEntities.Add(iSocketID)
                g_alEntities.Remove(oldSocketidForHO)
            End If


            If g_htLoginIDs.ContainsKey(iSocketID) Then
                g_htLoginIDs.Item(iSocketID) = LoginReq.ClientCode
            Else : g_htLoginIDs.Add(iSocketID, LoginReq.ClientCode)
            End If

        Catch ex As Exception
            SendErrorMsg(iSocketID, " Error to process Reconnect Request ", MsgCd)
            UpdateGrid(iSocketID, " Error to process Reconnect Request ", "", "", "")
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub SendUserDetails(ByVal SocketID As Integer, ByVal MsgCd As MessageCodes, ByVal dtDetails As DataTable, ByVal oClientLoginRequest As ClientLoginRequestNEW)
        Dim StatRes As FuncResponse
        Dim userdetails As New stUserDetails
        Dim dt As DataTable
        Try
            StatRes = g_oBusLogic.getUserDetails(oClientLoginRequest.ClientCode.Trim)
            If StatRes.bStatus Then
                dt = CType(StatRes.oRetObject, DataTable)
                If dt.Rows.Count > 0 Then
                    userdetails.canCreateMaalFodo = CUShort(dt.Rows(0)("CanCreateMaalFodo"))
                    userdetails.EmailID = CStr(dt.Rows(0)("EmailID"))
                    userdetails.ContactNo = CLng(dt.Rows(0)("ContactNo"))
                End If
                If dtDetails.Rows.Count > 0 Then
                    userdetails.WebURL = ""
                    If oClientLoginRequest.ConnectionType = 0 Then
                        If Not dtDetails.Columns.IndexOf("WebURL") = -1 Then
                            userdetails.WebURL = CStr(dtDetails.Rows(0)("WebURL"))
                        End If
                    Else
                        If Not dtDetails.Columns.IndexOf("WebURLPublic") = -1 Then
                            userdetails.WebURL = CStr(dtDetails.Rows(0)("WebURLPublic"))
                        End If
                    End If
                    If Not dtDetails.Columns.IndexOf("AutoBCastReq") = -1 Then
                        userdetails.AutoBCastReq = CInt(dtDetails.Rows(0)("AutoBCastReq"))
                    End If
                    userdetails.iNoOfScansAllowedEQ = mdlCommon.gblPref.NoofScansAllowedEQ
                    userdetails.iNoOfScansAllowedComm = mdlCommon.gblPref.NoofScansAllowedComm

                End If
                SendData2Clients(userdetails, MessageCodes.GET_USER_DETAILS, SocketID)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub SendWhatsNew(ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        Dim StatRes As New FuncResponse
        Try
            Dim WhatsNewMsg As New WhatsNew
            WhatsNewMsg.WhtsNewData = New WhatsNewDetails(9) {}
            StatRes = g_oBusLogic.GetWhtsNew
            If StatRes.bStatus Then
                Dim dt As DataTable = CType(StatRes.oRetObject, DataTable)
                For iRow As Integer = 0 To dt.Rows.Count - 1


                    With WhatsNewMsg.WhtsNewData(iRow Mod 10)
                        .Feature = dt.Rows(iRow)("Feature").ToString.Trim
                        .Title = dt.Rows(iRow)("Title").ToString.Trim
                        .Description = dt.Rows(iRow)("Description").ToString.Trim
                    End With


                    If (iRow + 1) Mod 10 = 0 Then
                        WhatsNewMsg.iSent = 1
                        SendData2Clients(WhatsNewMsg, MessageCodes.REQ_WHATSNEW_DATA, SocketID)
                        ReDim WhatsNewMsg.WhtsNewData(9)
                    End If
                Next
                WhatsNewMsg.iSent = 0
                SendData2Clients(WhatsNewMsg, MessageCodes.REQ_WHATSNEW_DATA, SocketID)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process 'SendWhatsNew'", MsgCd)
        End Try
    End Sub
    Public Sub ProcessLogoutRequest(ByVal BytesRecd() As Byte, _
                                    ByVal iSocketID As Integer, _
                                    ByVal MsgCd As MessageCodes)
        Dim LogOutReq As New LogoutRequest

        Try
            LogOutReq = CType(Bytes2Struct(BytesRecd, LogOutReq.GetType), LogoutRequest)
            Call PerformLogout(iSocketID, LogOutReq.LoginID)

        Catch ex As Exception
            SendErrorMsg(iSocketID, " Unable to process Logout Request ", MsgCd)
            LogOutReq = New LogoutRequest
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub ProcessPLMRequest(ByVal BytesRecd() As Byte, _
                                 ByVal iSocketID As Integer, _
                                 ByVal MsgCd As MessageCodes)
        Dim PLMRequest As New PLMRequest
        Dim bReturn As Boolean
        Try
            PLMRequest = CType(Bytes2Struct(BytesRecd, PLMRequest.GetType), PLMRequest)
            AddRMClientsToCollection(PLMRequest.LoginID, iSocketID)
            bReturn = g_oBusLogic.SETPLM(PLMRequest.LoginID)
            SendPLMResponse(iSocketID, bReturn, PLMRequest.LoginID, MsgCd)
        Catch ex As Exception
            SendErrorMsg(iSocketID, " Unable to process PLM Request ", MsgCd)
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub ProcessZoneRemarksValidateRequest(ByVal BytesRecd() As Byte, _
                                 ByVal iSocketID As Integer, _
                                 ByVal MsgCd As MessageCodes)
        Try
            Dim stRemarks As String
            stRemarks = Byte2String(BytesRecd)
            Dim iCount As Integer
            iCount = g_oBusLogic.ZoneRemarksValidateRequest(stRemarks)
            Dim stValidateRes As New ZoneRemarksValidateResponse
            If iCount = 1 Then
                stValidateRes.bStatus = 255
            Else : stValidateRes.bStatus = 0
            End If
            SendMsg2Client(iSocketID, Struct2Bytes(stValidateRes), MessageCodes.RES_ZONE_REMARKS_VALIDATE)
        Catch ex As Exception
            SendErrorMsg(iSocketID, " Unable to process Zone Remarks Validate Request ", MsgCd)
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub ProcessGetRemarks(ByVal Bytes2Process() As Byte, _
                                    ByVal SocketID As Integer, _
                                    ByVal Msgcd As MessageCodes)
        Dim StatRes As New FuncResponse
        Try
            StatRes = g_oBusLogic.GetRemarksData()
            If StatRes.bStatus Then
                Dim dt As New DataTable
                dt = CType(StatRes.oRetObject, DataTable)
                Dim ResRes As New stRemarksResp
                ResRes.stData = New stRemarks(4) {}
                ResRes.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 5))
                Dim j As Integer
                For i As Integer = 0 To dt.Rows.Count - 1
                    j = i Mod 5
                    With ResRes.stData(j)
                        If dt.Columns.Contains("Remarks") Then .Remarks = dt.Rows(i)("Remarks").ToString
                    End With

                    If (i + 1) Mod 5 = 0 Then
                        If Not i = dt.Rows.Count - 1 Then
                            ResRes.Pktcount = ResRes.Pktcount - 1
                            SendData2Clients(ResRes, MessageCodes.REQ_GET_REMARKS, SocketID)
                            ReDim ResRes.stData(4)
                        End If
                    End If
                Next
                ResRes.Pktcount = 0
                SendData2Clients(ResRes, MessageCodes.REQ_GET_REMARKS, SocketID)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, StatRes.Msg, Msgcd)
        End Try
    End Sub

    Private Sub SendPLMResponse(ByVal iSocketID As Integer, ByVal iResponse As Boolean, ByVal sLoginID As String, ByVal MsgCd As MessageCodes)
        Try
            Dim PLMResponse As New PLMResponse
            PLMResponse.bStatus = CByte(iResponse)
            If iResponse Then
                PLMResponse.Message = "Successfully set PLM "
                SendUsrMenuRights(iSocketID, sLoginID, MsgCd)
            Else : PLMResponse.Message = " Unable to set PLM "
            End If
            SendData2Clients(PLMResponse, MessageCodes.PLM_RESPONSE, iSocketID)
        Catch ex As Exception
            SendErrorMsg(iSocketID, " Unable to process PLM Request ", MsgCd)
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub ProcessChangePwdRequest(ByVal BytesRecd() As Byte, _
                                       ByVal iSocketID As Integer, _
                                       ByVal MsgCd As MessageCodes)
        Dim PWDChange As New ChangePasswordRequest
        Dim StatRes As FuncResponse

        Try
            PWDChange = CType(Bytes2Struct(BytesRecd, PWDChange.GetType), ChangePasswordRequest)
            StatRes = g_oBusLogic.ChangePassword(PWDChange.LoginID, PWDChange.OldPassword, PWDChange.NewPassword)
            Dim PWDChangeRes As New ChangePasswordResponse
            PWDChangeRes.ReturnStatus = CByte(StatRes.bStatus)
            PWDChangeRes.Message = StatRes.Msg

            SendData2Clients(PWDChangeRes, MessageCodes.RES_CHANGE_PASSWORD_REQ, iSocketID)
        Catch ex As Exception
            PWDChange = New ChangePasswordRequest
            SendErrorMsg(iSocketID, " Unable to process Change Password Request ", MsgCd)
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub SendUsrMenuRights(ByVal SocketID As Integer, _
       ByVal sLoginID As String, _
       ByVal MsgCd As MessageCodes)
        Try
            Dim Response As FuncResponse
            Response = g_oBusLogic.GetUsrMenu(sLoginID)
            If Response.bStatus Then
                Dim dt As DataTable
                Dim stUsrMenuResponse As New UsrMenuResponse
                dt = CType(Response.oRetObject, DataTable)
                stUsrMenuResponse.UsrMenu = CStr(dt.Rows(0)("Rights")).Trim()
                stUsrMenuResponse.UsrType = CStr(dt.Rows(0)("EntityType")).Trim()
                SendData2Clients(stUsrMenuResponse, MessageCodes.USR_MENU_RIGHTS, SocketID)
            Else
                SendErrorMsg(SocketID, "Unable to process Menu Rights", MsgCd)
            End If
        Catch ex As Exception
            SendErrorMsg(SocketID, "Unable to process Menu Rights", MsgCd)
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub SendMenuNames(ByVal SocketID As Integer, _
       ByVal sLoginID As String, _
       ByVal MsgCd As MessageCodes)
        Try
            Dim dt As New DataTable
            dt = g_oBusLogic.GetMenuNames(sLoginID)
            If Not IsNothing(dt) AndAlso dt.Rows.Count >= 1 Then
                SendDt2Client(SocketID, dt, MessageCodes.MenuNames)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub SendDynamicMenus(ByVal SocketID As Integer, _
       ByVal sLoginID As String, _
       ByVal MsgCd As MessageCodes)
        Try
            Dim StatRes As New FuncResponse
            StatRes = g_oBusLogic.GetDynamicReport(sLoginID)
            If StatRes.bStatus Then
                Dim dt As New DataTable
                dt = CType(StatRes.oRetObject, DataTable)
                If Not IsNothing(dt) AndAlso dt.Rows.Count >= 1 Then
                    SendDt2Client(SocketID, dt, MessageCodes.MENU_DYNAMICREPORTS, 0)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub SendDt2Client(ByVal iSocketID As Integer, ByVal dt As DataTable, ByVal MsgCd As MessageCodes)

        Try
            Dim m_objdataLog As New ClassLibrary.clsWriteLog(Application.StartupPath & "\logs\" & "LargeDtSend" & ".txt")
            Dim appstarupPath As String = Application.StartupPath
            If Not dt Is Nothing Then
                Dim dtinBytes() As Byte
                Dim objSendDT As New clsSendRecvDT()
                dtinBytes = objSendDT.dt2bytes(dt, True)

                If dtinBytes.Length > 0 Then
                    Dim iRemBytes As Integer = dtinBytes.Length
                    Dim iSeqNo As Integer = 0
                    Dim bytes() As Byte = dtinBytes
                    Dim sendByteData As New ByteData
                    sendByteData.TotalSize = iRemBytes
                    Dim iDone As Integer = 0
                    Do Until iDone > dtinBytes.Length
                        Dim buffer(7999) As Byte
                        sendByteData.NoOfBytes = CType(Math.Min(buffer.Length, dtinBytes.Length - iDone), Int16)
                        Array.Copy(dtinBytes, iDone, buffer, 0, sendByteData.NoOfBytes)
                        sendByteData.SeqNo = iSeqNo
                        iSeqNo += 1
                        iDone = iDone + 8000
                        sendByteData.Content = buffer
                        sendByteData.SendComp = iDone > dtinBytes.Length
                        m_objdataLog.Add(Now.ToString("HH:mm:ss.ffff") & "|" & sendByteData.SeqNo & "," & buffer.Length & "," & dtinBytes.Length)
                        SendMsg2Client(iSocketID, Struct2Bytes(sendByteData), MsgCd)
                    Loop
                Else
                    ErrorLog("Error in Compression : " & MsgCd)
                    SendErrorMsg(iSocketID, "Error in compression", MsgCd)
                End If
            Else
                SendErrorMsg(iSocketID, "Database Error", MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub SendDt2Client1(ByVal iSocketID As Integer, ByVal dt As DataTable, ByVal MsgCd As MessageCodes, ByVal ReportCode As Integer)

        Try
            Dim m_objdataLog As New ClassLibrary.clsWriteLog(Application.StartupPath & "\logs\" & "LargeDtSend" & ".txt")
            Dim appstarupPath As String = Application.StartupPath
            If Not dt Is Nothing Then
                Dim dtinBytes() As Byte
                Dim objSendDT As New clsSendRecvDT()
                dtinBytes = objSendDT.dt2bytes(dt, True)

                If dtinBytes.Length > 0 Then
                    Dim iRemBytes As Integer = dtinBytes.Length
                    Dim iSeqNo As Integer = 0
                    Dim bytes() As Byte = dtinBytes
                    Dim sendByteDataNew As New ByteDatanew
                    Dim sendByteData As New ByteData
                    sendByteData.TotalSize = iRemBytes
                    Dim iDone As Integer = 0
                    Do Until iDone > dtinBytes.Length
                        Dim buffer(7999) As Byte
                        sendByteData.NoOfBytes = CType(Math.Min(buffer.Length, dtinBytes.Length - iDone), Int16)
                        Array.Copy(dtinBytes, iDone, buffer, 0, sendByteData.NoOfBytes)
                        sendByteData.SeqNo = iSeqNo
                        iSeqNo += 1
                        iDone = iDone + 8000
                        sendByteData.Content = buffer
                        sendByteData.SendComp = iDone > dtinBytes.Length
                        m_objdataLog.Add(Now.ToString("HH:mm:ss.ffff") & "|" & sendByteData.SeqNo & "," & buffer.Length & "," & dtinBytes.Length)
                        sendByteDataNew.oByteData = sendByteData
                        sendByteDataNew.ReportCode = ReportCode
                        SendMsg2Client(iSocketID, Struct2Bytes(sendByteDataNew), MsgCd)
                    Loop
                Else
                    ErrorLog("Error in Compression : " & MsgCd)
                    SendErrorMsg(iSocketID, "Error in compression", MsgCd)
                End If
            Else
                SendErrorMsg(iSocketID, "Database Error", MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub SendDt2Client(ByVal iSocketID As Integer, ByVal dt As DataTable, ByVal MsgCd As MessageCodes, ByVal ReportCode As Integer)
        Try
            If Not dt Is Nothing Then
                Dim dtinBytes() As ByteData

                Dim objSendDT As New clsSendRecvDT()
                dtinBytes = objSendDT.dt2byteData(dt, True)
                If dtinBytes.Length > 0 Then

                    Dim sendByteDataNew As New ByteDatanew
                    sendByteDataNew.ReportCode = ReportCode
                    For i As Integer = 0 To dtinBytes.Length - 1
                        sendByteDataNew.oByteData = dtinBytes(i)
                        SendMsg2Client(iSocketID, Struct2Bytes(sendByteDataNew), MsgCd)
                    Next
                Else
                    ErrorLog("Error in Compression : " & MsgCd)
                    SendErrorMsg(iSocketID, "Error in compression", MsgCd)
                End If
            Else
                SendErrorMsg(iSocketID, "Database Error", MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub SendEmailDetails(ByVal SocketID As Integer, ByVal sLoginID As String, ByVal MsgCd As MessageCodes)
        Try
            If Not g_stEmailDetails.isLoaded Then
                Dim Response As FuncResponse
                Response = g_oBusLogic.GetEmailDetails
                If Response.bStatus Then
                    Dim stEmailDetails As New EmailDetails
                    Dim dt As DataTable
                    dt = CType(Response.oRetObject, DataTable)

                    stEmailDetails.Host = CStr(dt.Rows(0)("Host")).Trim()
                    stEmailDetails.FromEmailAdd = CStr(dt.Rows(0)("FromEmailAdd")).Trim()
                    stEmailDetails.BCCEmailAdd = CStr(dt.Rows(0)("BCCEmailAdd")).Trim()
                    stEmailDetails.CCEmailAdd = CStr(dt.Rows(0)("CCEmailAdd")).Trim()
                    stEmailDetails.DisplayName = CStr(dt.Rows(0)("DisplayName")).Trim()
                    stEmailDetails.EmailPwd = CStr(dt.Rows(0)("EmailPwd")).Trim()
                    stEmailDetails.isLoaded = True
                    SendData2Clients(stEmailDetails, MessageCodes.GET_EMAIL_DETAILS, SocketID)
                Else
                    SendErrorMsg(SocketID, "Unable to process Email Details", MsgCd)
                End If
            Else
                SendData2Clients(g_stEmailDetails, MessageCodes.GET_EMAIL_DETAILS, SocketID)
            End If
        Catch ex As Exception
            SendErrorMsg(SocketID, "Unable to process Email Details", MsgCd)
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub SendClientMemData(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, Optional ByVal sLoginId As String = "")
        Try
            Dim stClientDetailsLoadRequest As New stClientDetailsLoadRequest
            stClientDetailsLoadRequest = CType(Bytes2Struct(Bytes2Process, stClientDetailsLoadRequest.GetType), stClientDetailsLoadRequest)

            Dim NoofAccSince As Integer
            Dim sUserLoginID As String
            sUserLoginID = stClientDetailsLoadRequest.LoginID.Trim
            NoofAccSince = 0
            If Not sLoginId.Trim = "" Then
                sUserLoginID = sLoginId.Trim
            End If
            Dim Response As FuncResponse
            Response = g_oBusLogic.GetClientMemoryData(sUserLoginID, NoofAccSince)

            If Response.bStatus Then
                Dim dt As DataTable
                dt = CType(Response.oRetObject, DataTable)
                Dim stClientDetailsMemRes As New stClientDetailsMemRes
                Dim Pktcount As Integer = CInt(Math.Ceiling(dt.Rows.Count / 300))
                Dim j As Integer
                stClientDetailsMemRes.stPhEClData = New stClientEamilPhoneDataMem(299) {}

                For i As Integer = 0 To dt.Rows.Count - 1
                    j = i Mod 300
                    stClientDetailsMemRes.Pktcount = Pktcount
                    With stClientDetailsMemRes.stPhEClData(j)
                        .Code = dt.Rows(i)("ClientCode").ToString
                        .Name = dt.Rows(i)("ClientName").ToString
                    End With
                    If (i + 1) Mod 300 = 0 Then
                        If Not i = dt.Rows.Count - 1 Then
                            Pktcount = Pktcount - 1
                            stClientDetailsMemRes.Pktcount = Pktcount
                            SendData2Clients(stClientDetailsMemRes, MessageCodes.VALIDATE_ENTITY, SocketID)
                            ReDim stClientDetailsMemRes.stPhEClData(299)
                        End If
                    End If
                Next
                Pktcount = 0
                stClientDetailsMemRes.Pktcount = Pktcount
                SendData2Clients(stClientDetailsMemRes, MessageCodes.VALIDATE_ENTITY, SocketID)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub ProcessAutoSaveTime(ByVal Bytes2Process() As Byte, _
                                 ByVal SocketID As Integer, _
                                 ByVal MsgCd As MessageCodes)
        Dim StatRes As New FuncResponse
        Dim Pktcount As Integer
        Try
            Dim oAutoSaveTime As New GetAuoSaveTime
            oAutoSaveTime = CType(Bytes2Struct(Bytes2Process, oAutoSaveTime.GetType), GetAuoSaveTime)
            StatRes = g_oBusLogic.GetAutoSaveTimeData(oAutoSaveTime)
            If Not StatRes.bStatus Then
                SendErrorMsg(SocketID, StatRes.Msg, MsgCd)
                Exit Sub
            End If
            Dim dt As DataTable
            dt = CType(StatRes.oRetObject, DataTable)
            Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 20))
            Dim j As Integer
            oAutoSaveTime.stAuoSave = New GetAuoSaveTimeData(19) {}

            g_AutoSaveTime.Clear()

            If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    j = i Mod 20

                    With oAutoSaveTime
                        .Pktcount = Pktcount

                        With .stAuoSave(j)
                            .ReportName = dt.Rows(i)("ReportName").ToString
                            .Time = CLng(dt.Rows(i)("Time"))

                        End With

                    End With
                    If (i + 1) Mod 20 = 0 Then
                        If Not i = dt.Rows.Count - 1 Then
                            Pktcount = Pktcount - 1
                            oAutoSaveTime.Pktcount = Pktcount
                            SendData2Clients(oAutoSaveTime, MessageCodes.GETAUTOSAVETIMEDATA, SocketID)
                            ReDim oAutoSaveTime.stAuoSave(19)
                        End If
                    End If
                Next
                Pktcount = 0
                oAutoSaveTime.Pktcount = Pktcount
                SendData2Clients(oAutoSaveTime, MessageCodes.GETAUTOSAVETIMEDATA, SocketID)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, StatRes.Msg, MsgCd)
        End Try

    End Sub
    Public Sub SendClientDetailsData(ByVal SocketID As Integer, ByVal sLoginID As String, ByVal MsgCd As MessageCodes)
        Dim StatRes As FuncResponse
        Dim dt As DataTable
        Try
            Dim sMsg As String = ""
            StatRes = g_oBusLogic.GetClientDetailsData(sLoginID, "CL")
            If StatRes.bStatus Then
                dt = CType(StatRes.oRetObject, DataTable)
                SendPrefillPhEData(dt, SocketID, MessageCodes.GETCLIENTDETAILSDATA, "CL")
            Else
                sMsg = "Client Data"
            End If

            StatRes = g_oBusLogic.GetClientDetailsData(sLoginID, "BR")
            If StatRes.bStatus Then
                dt = CType(StatRes.oRetObject, DataTable)
                SendPrefillData(dt, SocketID, "BranchID", "BranchName", MessageCodes.GETCLIENTDETAILSDATA1, "BR")
            Else
                sMsg &= IIf(sMsg <> "", ",", "").ToString & " Branch Data"
            End If

            StatRes = g_oBusLogic.GetClientDetailsData(sLoginID, "FM")
            If StatRes.bStatus Then
                dt = CType(StatRes.oRetObject, DataTable)
                SendPrefillData(dt, SocketID, "FamilyCode", "FamilyName", MessageCodes.GETCLIENTDETAILSDATA2, "FM")
            Else
                sMsg &= IIf(sMsg <> "", ",", "").ToString & " Family Data"
            End If
            If sMsg <> "" Then
                SendErrorMsg(SocketID, "Unable to get " & sMsg, MsgCd)
            End If

            StatRes = g_oBusLogic.GetClientDetailsData(sLoginID, "LB")
            If StatRes.bStatus Then
                dt = CType(StatRes.oRetObject, DataTable)
                SendPrefillLedBalData(dt, SocketID, MessageCodes.GETCLIENTDETAILSDATA3, "LB")
            Else
                sMsg &= IIf(sMsg <> "", ",", "").ToString & " Ledger Balance Data"
            End If

            If sMsg <> "" Then
                SendErrorMsg(SocketID, "Unable to get " & sMsg, MsgCd)
            End If

            StatRes = g_oBusLogic.GetAllExpiry()
            If StatRes.bStatus Then
                dt = CType(StatRes.oRetObject, DataTable)
                SendPrefillAllExpiryData(dt, SocketID, MessageCodes.GETALLEXPIRYDATA, "EX")
            Else
                sMsg &= IIf(sMsg <> "", ",", "").ToString & " Expiry Dates Data"
            End If

            If sMsg <> "" Then
                SendErrorMsg(SocketID, "Unable to get " & sMsg, MsgCd)
            End If
            Dim Pcount As New stClientDataResponeLength
            Pcount.TotRecs = -1
            Pcount.PrefilldtType = ""
            SendData2Clients(Pcount, MessageCodes.GETCLIENTDATALENGTH, SocketID)
        Catch ex As Exception
            SendErrorMsg(SocketID, "Unable to Process Get Client Data", MsgCd)
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub SendPrefillData(ByVal dt As DataTable, ByVal iSocketID As Integer, ByVal sCodeName As String, ByVal sName As String, ByVal MsgCd As MessageCodes, ByVal sType As String)
        Try
            Dim stClientDataResponse As New stClientDataResponse
            stClientDataResponse.stClData = New mdlStructures.stClientData(199) {}
            stClientDataResponse.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 200))
            SendData2Clients(New stClientDataResponeLength With {.TotRecs = stClientDataResponse.Pktcount, .PrefilldtType = sType}, MessageCodes.GETCLIENTDATALENGTH, iSocketID)
            Dim j As Integer

            For i As Integer = 0 To dt.Rows.Count - 1
                j = i Mod 200
                If dt.Rows(i)(sCodeName).ToString.Trim <> "" Then
                    stClientDataResponse.stClData(j).Code = getStrDataIFColExists(dt.Rows(i), sCodeName.ToString.Trim)
                    stClientDataResponse.stClData(j).Name = getStrDataIFColExists(dt.Rows(i), sName.ToString.Trim)
                    If (i + 1) Mod 200 = 0 Then
                        If Not i = dt.Rows.Count - 1 Then
                            stClientDataResponse.Pktcount = stClientDataResponse.Pktcount - 1
                            SendData2Clients(stClientDataResponse, MsgCd, iSocketID)
                            ReDim stClientDataResponse.stClData(199)
                        End If
                    End If
                End If
            Next
            stClientDataResponse.Pktcount = 0
            SendData2Clients(stClientDataResponse, MsgCd, iSocketID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub SendClientDetailsDataResponse(ByVal dt As DataTable, ByVal iSocketID As Integer, ByVal MsgCd As MessageCodes, ByVal sType As String, ByVal intDate As Long)
        Dim tmpdate As Date
        Try
            Dim stClientDetailsDataResponse As New stClientDataResponse1
            stClientDetailsDataResponse.stPhEClData = New stClientEamilPhoneData(99) {}
            Dim arr() As DataRow
            Dim sFilter, sSort As String
            sFilter = "Datadt >" & intDate
            sSort = "Datadt DESC"
            arr = dt.Select(sFilter, sSort)
            If Not IsNothing(arr) AndAlso arr.Length > 0 Then
                tmpdate = Conv2Date(arr(0)("Datadt"))
            End If
            If arr.Length = 0 Then Exit Sub

            stClientDetailsDataResponse.Pktcount = CInt(Math.Ceiling(arr.Length / 100))
            Dim j As Integer
            For i As Integer = 0 To arr.Length - 1
                j = i Mod 100
                stClientDetailsDataResponse.LastAccessDatadt = tmpdate
                If Not arr(i)("ClientCode").ToString.Trim = "" Then
                    stClientDetailsDataResponse.stPhEClData(j).Code = CStr(arr(i)("ClientCode")).Trim
                    stClientDetailsDataResponse.stPhEClData(j).Name = CStr(arr(i)("ClientName")).Trim
                    stClientDetailsDataResponse.stPhEClData(j).BranchCode = CStr(arr(i)("BranchCode")).Trim
                    stClientDetailsDataResponse.stPhEClData(j).EmailID = CStr(arr(i)("EmailID"))
                    stClientDetailsDataResponse.stPhEClData(j).ContactNo = CLng(arr(i)("ContactNo"))
                    stClientDetailsDataResponse.stPhEClData(j).ParentID = CStr(arr(i)("ParentID"))
                    stClientDetailsDataResponse.stPhEClData(j).Lineage = CStr(arr(i)("Lineage"))
                    stClientDetailsDataResponse.stPhEClData(j).FamilyCode = CStr(arr(i)("FamilyCode"))
                    stClientDetailsDataResponse.stPhEClData(j).RMCode = CStr(arr(i)("RMCode"))
                    stClientDetailsDataResponse.stPhEClData(j).MACode = CStr(arr(i)("MACode"))
                    stClientDetailsDataResponse.stPhEClData(j).Datadt = Conv2Date(arr(i)("Datadt"))
                    stClientDetailsDataResponse.stPhEClData(j).GroupID = CStr(arr(i)("GroupID"))

                    If (i + 1) Mod 100 = 0 Then
                        If Not i = arr.Length - 1 Then
                            stClientDetailsDataResponse.Pktcount = stClientDetailsDataResponse.Pktcount - 1
                            SendData2Clients(stClientDetailsDataResponse, MsgCd, iSocketID)
                            ReDim stClientDetailsDataResponse.stPhEClData(99)
                        End If
                    End If
                End If
            Next
            stClientDetailsDataResponse.Pktcount = 0
            SendData2Clients(stClientDetailsDataResponse, MsgCd, iSocketID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub SendPrefillPhEData(ByVal dt As DataTable, ByVal iSocketID As Integer, ByVal MsgCd As MessageCodes, ByVal sType As String)

        Try
            Dim stClientDataResponse As New stClientDataResponse1
            stClientDataResponse.stPhEClData = New stClientEamilPhoneData(99) {}

            stClientDataResponse.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 100))
            SendData2Clients(New stClientDataResponeLength With {.TotRecs = stClientDataResponse.Pktcount, .PrefilldtType = sType}, MessageCodes.GETCLIENTDATALENGTH, iSocketID)
            Dim j As Integer

            For i As Integer = 0 To dt.Rows.Count - 1
                j = i Mod 100
                If Not dt.Rows(i)("ClientCode").ToString.Trim = "" Then
                    stClientDataResponse.stPhEClData(j).Code = getStrDataIFColExists(dt.Rows(i), "ClientCode").Trim
                    stClientDataResponse.stPhEClData(j).Name = getStrDataIFColExists(dt.Rows(i), "ClientName").Trim
                    stClientDataResponse.stPhEClData(j).BranchCode = getStrDataIFColExists(dt.Rows(i), "BranchCode").Trim
                    stClientDataResponse.stPhEClData(j).EmailID = getStrDataIFColExists(dt.Rows(i), "EmailID").Trim
                    stClientDataResponse.stPhEClData(j).ContactNo = getNumDataIFColExists(dt.Rows(i), "ContactNo")
                    stClientDataResponse.stPhEClData(j).ParentID = getStrDataIFColExists(dt.Rows(i), "ParentID").Trim
                    stClientDataResponse.stPhEClData(j).Lineage = getStrDataIFColExists(dt.Rows(i), "Lineage").Trim

                    If (i + 1) Mod 100 = 0 Then
                        If Not i = dt.Rows.Count - 1 Then
                            stClientDataResponse.Pktcount = stClientDataResponse.Pktcount - 1
                            SendData2Clients(stClientDataResponse, MsgCd, iSocketID)
                            ReDim stClientDataResponse.stPhEClData(99)
                        End If
                    End If
                End If
            Next
            stClientDataResponse.Pktcount = 0
            SendData2Clients(stClientDataResponse, MsgCd, iSocketID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub SendPrefillLedBalData(ByVal dt As DataTable, ByVal iSocketID As Integer, ByVal MsgCd As MessageCodes, ByVal sType As String)

        Try
            Dim stClLedBalDataRespone As New stClLedBalDataRespone
            stClLedBalDataRespone.stClLedBal = New stClData(199) {}

            stClLedBalDataRespone.Pktcount = CInt(Math.Ceiling(dt.Rows.Count / 200))
            SendData2Clients(New stClientDataResponeLength With {.TotRecs = stClLedBalDataRespone.Pktcount, .PrefilldtType = sType}, MessageCodes.GETCLIENTDATALENGTH, iSocketID)
            Dim j As Integer

            For i As Integer = 0 To dt.Rows.Count - 1
                j = i Mod 200
                With stClLedBalDataRespone.stClLedBal(j)
                    If dt.Rows(i)("ClientCode").ToString.Trim <> "" Then
                        .ClientCode = getStrDataIFColExists(dt.Rows(i), "ClientCode".ToString.Trim)
                        .CashLedBal = getNumDataIFColExists(dt.Rows(i), "CashLedBal")
                        .FNOLedBal = getNumDataIFColExists(dt.Rows(i), "FNOLedBal")
                        .LedgerBal = getNumDataIFColExists(dt.Rows(i), "LedgerBal")
                        .MCXLedBal = getNumDataIFColExists(dt.Rows(i), "MCXLedBal")
                        .NCDEXLedBal = getNumDataIFColExists(dt.Rows(i), "NCDEXLedBal")
                        .CurrencyLedBal = getNumDataIFColExists(dt.Rows(i), "CurrLedBal")
                        .MCXCurrencyLedBal = getNumDataIFColExists(dt.Rows(i), "MCXCurrLedBal")

                        If (i + 1) Mod 200 = 0 Then
                            If Not i = dt.Rows.Count - 1 Then
                                stClLedBalDataRespone.Pktcount = stClLedBalDataRespone.Pktcount - 1
                                SendData2Clients(stClLedBalDataRespone, MsgCd, iSocketID)
                                ReDim stClLedBalDataRespone.stClLedBal(199)
                            End If
                        End If
                    End If
                End With
            Next
            stClLedBalDataRespone.Pktcount = 0
            SendData2Clients(stClLedBalDataRespone, MsgCd, iSocketID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Private Sub SendPrefillAllExpiryData(ByVal dt As DataTable, ByVal iSocketID As Integer, ByVal MsgCd As MessageCodes, ByVal sType As String)

        Try
            Dim stExpiryDates As New stAllExpiryDatesResponse
            stExpiryDates.stAllExpiry = New stAllExpiry(199) {}

            stExpiryDates.PktCount = CInt(Math.Ceiling(dt.Rows.Count / 200))
            SendData2Clients(New stClientDataResponeLength With {.TotRecs = stExpiryDates.PktCount, .PrefilldtType = sType}, MessageCodes.GETCLIENTDATALENGTH, iSocketID)
            Dim j As Integer

            For i As Integer = 0 To dt.Rows.Count - 1
                j = i Mod 200
                With stExpiryDates.stAllExpiry(j)
                    If dt.Rows(i)("Exchange").ToString.Trim <> "" Then
                        .Exchange = getStrDataIFColExists(dt.Rows(i), "Exchange".Trim)
                        .ExpiryDt = getNumDataIFColExists(dt.Rows(i), "Expiry")

                        If (i + 1) Mod 200 = 0 Then
                            If Not i = dt.Rows.Count - 1 Then
                                stExpiryDates.PktCount = stExpiryDates.PktCount - 1
                                SendData2Clients(stExpiryDates, MsgCd, iSocketID)
                                ReDim stExpiryDates.stAllExpiry(199)
                            End If
                        End If
                    End If
                End With
            Next
            stExpiryDates.PktCount = 0
            SendData2Clients(stExpiryDates, MsgCd, iSocketID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub AddRMClientsToCollection(ByVal sUserID As String, ByVal iSocketID As Integer)
        Dim dt As DataTable
        Dim iIndex, i As Integer
        Dim sClCode As String
        Dim alTmp As ArrayList
        Try
            If g_alEntities.IndexOf(iSocketID) <> -1 Then
                dt = g_oBusLogic.GetRMClients(sUserID)
                For i = 0 To dt.Rows.Count - 1
                    sClCode = dt.Rows(i).Item("ClientCode").ToString
                    iIndex = g_slRMClients.IndexOfKey(sClCode)
                    If iIndex = -1 Then
                        alTmp = New ArrayList
                        alTmp.Add(iSocketID)
                        g_slRMClients.Add(sClCode, alTmp)
                    Else
                        alTmp = CType(g_slRMClients(sClCode), ArrayList)
                        If alTmp.IndexOf(iSocketID) = -1 Then
                            alTmp.Add(iSocketID)
                            g_slRMClients(sClCode) = alTmp
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub Removeclient(ByVal ISocketId As Integer)
        Try
            RemoveHOClient(ISocketId)
            RemoveBranchClient(ISocketId)
            RemoveClientCode(ISocketId)
            If Not IsNothing(g_oServer(ISocketId)) Then
                g_oServer(ISocketId).Close("Unknown Reason")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub RemoveClientCode(ByVal sClientcode As String)
        Try
            If g_slClients.IndexOfKey(sClientcode) <> -1 Then
                g_slClients.Remove(sClientcode)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub RemoveClientCode(ByVal iSocketID As Integer)
        Dim i As Integer
        Try
            i = g_slClients.IndexOfValue(iSocketID)
            If i <> -1 Then
                g_slClients.RemoveAt(i)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub RemoveHOClient(ByVal iSocketID As Integer)
        Try
            If Not IsNothing(g_slHOUsers.Item(iSocketID)) Then
                g_slHOUsers.Remove(iSocketID)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub RemoveBranchClient(ByVal iSocketID As Integer)
        Dim iBranchId As Integer
        Dim alsocIDs As ArrayList
        Try
            For iBranchId = 0 To g_slClientsForBranches.Count - 1
                alsocIDs = CType(g_slClientsForBranches.GetByIndex(iBranchId), ArrayList)
                If Not IsNothing(alsocIDs) Then
                    If alsocIDs.IndexOf(iSocketID) <> -1 Then
                        alsocIDs.Remove(iSocketID)
                    End If
                End If
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub RemoveEntityClients(ByVal sUserID As String, ByVal iSocketId As Integer)
        Dim dt As DataTable
        Dim iIndex, i As Integer
        Dim sClCode As String
        Dim alTmp As ArrayList
        Try
            If g_alEntities.IndexOf(iSocketId) <> -1 Then
                dt = g_oBusLogic.GetRMClients(sUserID)
                For i = 0 To dt.Rows.Count - 1
                    sClCode = dt.Rows(i).Item("ClientCode").ToString
                    iIndex = g_slRMClients.IndexOfKey(sClCode)
                    If iIndex <> -1 Then
                        alTmp = CType(g_slRMClients(sClCode), ArrayList)
                        Dim iSckIndex As Integer
                        iSckIndex = alTmp.IndexOf(iSocketId)
                        If iSckIndex <> -1 Then
                            If alTmp.Count > 1 Then
                                alTmp.RemoveAt(iSckIndex)
                                g_slRMClients(sClCode) = alTmp
                            Else
                                g_slRMClients.Remove(sClCode)
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#Region " Pointers Request Processing"
    Public Sub RemovePointerClient(ByVal SocketID As Integer)
        Try
            If g_oSocClients.ContainsSocket(SocketID) Then
                Exit Sub
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region

    Public Sub ProcessDynamicReportRequest(ByVal Bytes2Process() As Byte, _
                                    ByVal SocketID As Integer, _
                                    ByVal Msgcd As MessageCodes)
        Dim StatRes As New FuncResponse
        Try
            Dim clientData As New ClientDataNEW
            clientData = CType(Bytes2Struct(Bytes2Process, clientData.GetType), ClientDataNEW)
            StatRes = g_oBusLogic.GetDynamicReport(clientData, Msgcd)
            If StatRes.bStatus Then
                Dim dt As New DataTable
                dt = CType(StatRes.oRetObject, DataTable)
                If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                    SendDt2Client(SocketID, dt, Msgcd, clientData.ReportNo)

                End If
            Else
                SendErrorMsg(SocketID, StatRes.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process Latest NCDEX SPAN Request", Msgcd)
        End Try

    End Sub
    Enum eUserLevels
        ADMIN = 1
        RISKHEAD = 2
        RISKMANAGER = 3
        BRANCH = 4
        ENTITY = 5
    End Enum

End Module
