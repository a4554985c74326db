''' <summary>
''' Handles one received client request. A caller sets SocketID, MsgCd and BytesRes, then calls
''' ProcessBytesRes, whose single Object parameter fits the ThreadPool WaitCallback shape. That
''' method logs the request and dispatches it by message code to a specific handler. It then passes
''' the same bytes to every group handler, records the request in the grid and logs the response
''' time. Any exception is written to the error log and reported to the client on the same socket.
''' </summary>
Public Class clsRequestProcessing
    Private m_htVerNos As New Hashtable
    Private m_htNewVerReqSent As New Hashtable
    ''' <summary>
    ''' The log file sits under the logs folder of the application's start-up directory, and each
    ''' instance creates its own writer for it.
    ''' </summary>
    Private m_objdataLog As ClassLibrary.clsWriteLog = New ClassLibrary.clsWriteLog(Application.StartupPath & "\logs\datadetails.txt")
    Private m_iSocketID As Integer
    Private m_MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes
    Private m_BytesRes() As Byte

    Property SocketID() As Integer
        Get
            SocketID = m_iSocketID
        End Get
        Set(ByVal value As Integer)
            m_iSocketID = value
        End Set
    End Property

    Property MsgCd() As xHawkEyeStructures.mdlStructures.MessageCodes
        Get
            MsgCd = m_MsgCd
        End Get
        Set(ByVal value As xHawkEyeStructures.mdlStructures.MessageCodes)
            m_MsgCd = value
        End Set
    End Property

    Property BytesRes() As Byte()
        Get
            BytesRes = m_BytesRes
        End Get
        Set(ByVal value As Byte())
            m_BytesRes = value
        End Set
    End Property

    ''' <summary>
    ''' Reads only the three properties; the state argument is ignored, so those properties must be
    ''' set before this runs.
    ''' </summary>
    Sub ProcessBytesRes(ByVal state As Object)
        Dim iStartSec As Integer
        Dim iEndSec As Integer
        Try

            ' Each entry is comma-separated as time (four fractional-second digits), socket ID and
            ' message code name, matching the "Data Responded" entry written at the end.
            m_objdataLog.Add(DateAndTime.Now.ToString("dd-MMM-yy HH:mm:ss.ffff") & "," & SocketID & ", Data Requested for ->" & MsgCd.ToString)


            iStartSec = ClassLibrary.mdlCommon.D2N(DateAndTime.Now)
            Select Case MsgCd

                Case xHawkEyeStructures.mdlStructures.MessageCodes.RequestVersions
                    ProcessVerNo(BytesRes, SocketID)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.RequestLogin_New
                    ' A failed new login returns at once, skipping the group handlers, the grid
                    ' update and the response log entry, and no error message is sent from here.
                    If ProcessLoginRequestNew(BytesRes, SocketID, MsgCd) = False Then
                        Exit Sub
                    End If

                Case xHawkEyeStructures.mdlStructures.MessageCodes.RequestLoginDetailsRcnn
                    ProcessReconnRequest(BytesRes, SocketID, MsgCd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.RequestLogout
                    ProcessLogoutRequest(BytesRes, SocketID, MsgCd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.RequestPLMData
                    ProcessPLMRequest(BytesRes, SocketID, MsgCd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.RequestChangePassword
                    ProcessChangePwdRequest(BytesRes, SocketID, MsgCd)
                    UpdateGrid(SocketID, "Change Password Request", "", "", "")

                Case xHawkEyeStructures.mdlStructures.MessageCodes.RequestZoneRemarks
                    ProcessZoneRemarksValidateRequest(BytesRes, SocketID, MsgCd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.RequestRemarks
                    ProcessGetRemarks(BytesRes, SocketID, MsgCd)

                Case xHawkEyeStructures.mdlStructures.MessageCodes.RequestClientMemData
                    SendClientMemData(BytesRes, SocketID, "")

                ' Both master-download codes go to a separate clsMastReq queued on the thread
                ' pool, so this call does not wait; the grid entry marks receipt, not completion.
                Case xHawkEyeStructures.mdlStructures.MessageCodes.NeedSymbolDefCount_New, xHawkEyeStructures.mdlStructures.MessageCodes.DownloadSymbolData_New
                    Dim obj As New clsMastReq
                    obj.BytesRecd = BytesRes
                    obj.SocketID = SocketID
                    Threading.ThreadPool.QueueUserWorkItem(AddressOf obj.ProcessMasterDownloadRequest)
                    UpdateGrid(SocketID, "Initial Data Download For File", "", "", "")

            End Select
            ' process data request for all the client types
            ProcessBytesResAllClients(BytesRes, SocketID, MsgCd)

            ' handle exchnage request
            ProcessBytesResExchange(BytesRes, SocketID, MsgCd)
            ' These group handlers run for every message code, whether or not the Select above
            ' matched it, so one code may be acted on both there and here.
            ProcessBytesResLimit(BytesRes, SocketID, MsgCd)
            ProcessBytesResDashBoard(BytesRes, SocketID, MsgCd)
            'Function for handleing css screen
            ProcessBytesRes_CSS(BytesRes, SocketID, MsgCd)
            ProcessBytesResHawkEye(BytesRes, SocketID, MsgCd)

            ProcessBytesResUtilities(BytesRes, SocketID, MsgCd)
            ProcessBytesResCTCL(BytesRes, SocketID, MsgCd)
            ProcessBytesResUtil(BytesRes, SocketID, MsgCd)
            ProcessBytesRemarks(BytesRes, SocketID, MsgCd)
            iEndSec = ClassLibrary.mdlCommon.D2N(DateAndTime.Now)
            Dim strLogin_ID As String = ""
            strLogin_ID = GetLoginId(SocketID).Trim
            UpdateGrid(SocketID, MsgCd.ToString, strLogin_ID.Trim, "", "")
            ' The end time is the value from D2N converted back through SecondsFrom1980ToDt before
            ' formatting.
            m_objdataLog.Add(ClassLibrary.mdlCommon.SecondsFrom1980ToDt(iEndSec).ToString("dd-MMM-yy HH:mm:ss.ffff") & "," & SocketID & ", Data Responded for ->" & MsgCd.ToString)
        Catch ex As Exception
            ' An exception in any handler stops the remaining handlers, the grid update and the
            ' response log for this request.
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to Process 'ProcessBytesRes'", MsgCd)
        End Try

    End Sub

End Class
