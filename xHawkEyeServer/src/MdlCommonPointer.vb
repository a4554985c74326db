' Holds the process-wide state for talking to the Pointer endpoint and routes order-related events
' to it. Login and connection details live in one GlobalVar value, gblvarPointer. Connect2Pointer
' fills in the address from Pointer.cfg only while it is still blank, then creates the socket
' client. GetDate rebuilds the current time from g_dLoginDt plus g_StopWatch, and NewTraderReqID
' issues the next 16-bit request number. The WithEvents objects near the end raise events whose
' handlers serialize the given structure with Struct2Bytes. Each handler then passes it to
' SendMsg2Pointer with a message code, the client code and the login ID.
Imports System.Data.SqlClient
Imports ClassLibrary
Imports ClientServer.mdlClient
Imports ClientServer.mdlCommon
Imports PointerStructures.mdlPointer

Public Module mdlCommonPointer
    ''' <summary>
    ''' GlobalVar is a value type, so its members can be set in place only because gblvarPointer is
    ''' a module field; copying it into a local and changing the local leaves the global untouched.
    ''' </summary>
    Structure GlobalVar
        Dim PointerIP As String
        Dim PointerPort As Integer
        Dim ForgotPwd As Boolean
        Dim SendLoginReq As Boolean
        Dim UserID As String
        Dim Password As String
        Dim Pin As String
        Dim PANDoB As ePANDoB
        Dim PANNo As String
        ''' <summary>
        ''' The date of birth is stored only as the integer _DoB, and DoB converts through N2D on
        ''' every read and D2N on every write.
        ''' </summary>
        Public _DoB As Integer
        Property DoB() As Date
            Get
                DoB = ClassLibrary.mdlCommon.N2D(_DoB)
            End Get
            Set(ByVal value As Date)
                _DoB = ClassLibrary.mdlCommon.D2N(value)
            End Set
        End Property
        Dim PwdChgReq As Boolean
        Dim UserType As Byte
        Dim BranchID As UInt16
        Dim ClientCode As String  ' Unique code for bulk mail
        Dim ClientType As Byte
        Dim NNFCodeNC As Int64 ' No more than 13 digits
        Dim NNFCodeND As Int64
        Dim NNFCodeBC As Int64
    End Structure

    ''' <summary>
    ''' A freshly created GlobalVar has PANDoB = 0, which matches neither member.
    ''' </summary>
    Public Enum ePANDoB As Integer
        PAN = 1
        DoB = 2
    End Enum


    ''' <summary>
    ''' Now is evaluated once, when the module initializes, so the dated folder stays fixed for the
    ''' life of the process and a run that crosses midnight keeps writing to the first day's
    ''' AppLog.txt.
    ''' </summary>
    Public g_AppLog As New clsWriteLog(Application.StartupPath & "\logs\" & Now.ToString("yyMMdd") & "\AppLog.txt")
    ''' <summary>
    ''' vbDefaultButton2 makes Cancel (or No) the default button, so pressing Enter does not
    ''' confirm.
    ''' </summary>
    Public g_mbsOKCancelQues As MsgBoxStyle = vbOKCancel Or vbQuestion Or vbDefaultButton2
    Public g_mbsYesNoQues As MsgBoxStyle = vbYesNo Or vbQuestion Or vbDefaultButton2
    Public g_mbsOKExcl As MsgBoxStyle = vbOKOnly Or vbExclamation Or vbDefaultButton1
    Public Const g_cPWDEXPDAYS As Integer = 14

    ''' <summary>
    ''' As with g_AppLog, the date in the TraceLog file name is taken once, at module start.
    ''' </summary>
    Public g_Log As New clsWriteLog(Application.StartupPath & "\logs\TraceLog" & Now.ToString("yyMMdd") & ".csv")
    Public g_TraderReqID As UInt16
    Public gblvarPointer As New GlobalVar
    ''' <summary>
    ''' A Ticks value of 0 (an unset Date) tells GetDate that no login time is known yet.
    ''' </summary>
    Public g_dLoginDt As Date
    Public g_StopWatch As New Stopwatch

    ''' <summary>
    ''' Values already in gblvarPointer take precedence. Pointer.cfg is read only for an IP that is
    ''' Nothing or empty (VB's = treats Nothing as an empty string) or for a port of 0. Each call
    ''' replaces g_oSocClients with a new client.
    ''' </summary>
    Public Sub Connect2Pointer(ByVal bForceConnect As Boolean)
        Try
            Dim oApplog As New clsPersistValues(Application.StartupPath & "\Pointer.cfg")

            If gblvarPointer.PointerIP = String.Empty Then
                gblvarPointer.PointerIP = oApplog.ReadValue("PointerIP")
            End If
            If gblvarPointer.PointerPort = 0 Then
                gblvarPointer.PointerPort = ClassLibrary.mdlCommon.Conv2Int(oApplog.ReadValue("PointerPort"))
            End If
            g_oSocClients = New clsSocClients(gblvarPointer.PointerIP, gblvarPointer.PointerPort)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Falls back to the local clock until g_dLoginDt is set, then returns the login time plus the
    ''' stopwatch's elapsed time; for example, a login at 10:00:00 with 90 seconds elapsed gives
    ''' 10:01:30. If an exception is caught, the unassigned result is returned, which is Date's
    ''' default value.
    ''' </summary>
    Public Function GetDate() As Date
        Try
            If g_dLoginDt.Ticks = 0 Then
                GetDate = Now()
                Exit Function
            End If
            GetDate = DateAdd(DateInterval.Second, g_StopWatch.Elapsed.TotalSeconds, g_dLoginDt)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' The first ID issued is 1. After 65535 the counter wraps, so the next ID issued is 1 again.
    ''' </summary>
    Public Function NewTraderReqID() As UInt16
        Try
            ' The reset comes before the add because VB integer arithmetic is overflow-checked by
            ' default, so adding 1 to 65535 would throw instead of wrapping.
            If g_TraderReqID = UInt16.MaxValue Then g_TraderReqID = 0
            g_TraderReqID += 1UI
            NewTraderReqID = g_TraderReqID
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function

    Public Sub ShowMsgWnd(ByVal sMsg As String)
        Try
            MsgBox(sMsg, g_mbsOKExcl)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to these three instances; assigning a new
    ''' object to one of these fields moves its handlers to the new object.
    ''' </summary>
    Public WithEvents g_oMaalPhodo As New clsMaalPhodo
    Public WithEvents g_oClOrders As New clsClientOrders
    Public WithEvents g_oClTrades As New clsClientTrades

    ''' <summary>
    ''' Requests a report covering today: StartTime is midnight, and EndTime is tomorrow's midnight
    ''' minus one hour, i.e. 23:00 today.
    ''' </summary>
    Private Sub g_oMaalPhodo_FetchPendOrders(ByVal sClientCode As String, ByVal sLoginID As String) Handles g_oMaalPhodo.FetchPendOrders
        Try
            Dim stReportsReq As New PointerStructures.mdlPointer.ReportsReq
            stReportsReq.StartTime = Now.Date
            stReportsReq.EndTime = DateAdd(DateInterval.Hour, -1, DateAdd(DateInterval.Day, 1, Now.Date))  ' End of the day

            ' The trace line holds a timestamp, the action text and the structure's ToString,
            ' separated by commas to suit the TraceLog .csv file.
            g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Sending Report Request," & stReportsReq.ToString)
            SendMsg2Pointer(ClientServer.mdlCommon.Struct2Bytes(stReportsReq), PointerMsgCds.msgcd_ReportsReq, sClientCode, sLoginID)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The cancel handlers forward the structure unchanged; only the message code differs between
    ''' the CM and FO variants.
    ''' </summary>
    Private Sub g_oClOrders_CancelOrdReqCM(ByVal stOrd As PointerStructures.mdlPointer.CancelOrdReqCM, ByVal sClientCode As String, ByVal sLoginID As String) Handles g_oClOrders.CancelOrdReqCM
        Try
            SendMsg2Pointer(ClientServer.mdlCommon.Struct2Bytes(stOrd), PointerMsgCds.msgcd_CancelOrdReqCM, sClientCode, sLoginID)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub g_oClOrders_CancelOrdReqFO(ByVal stOrd As PointerStructures.mdlPointer.CancelOrdReqFO, ByVal sClientCode As String, ByVal sLoginID As String) Handles g_oClOrders.CancelOrdReqFO
        Try
            SendMsg2Pointer(ClientServer.mdlCommon.Struct2Bytes(stOrd), PointerMsgCds.msgcd_CancelOrdReqFO, sClientCode, sLoginID)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the trades entry for this client code and login ID and asks it to square off open
    ''' positions; a failed lookup or call is logged, not rethrown.
    ''' </summary>
    Private Sub g_oClOrders_InitiateSqOff(ByVal sClientCode As String, ByVal sLoginID As String) Handles g_oClOrders.InitiateSqOff
        Try
            g_oClTrades.item(sClientCode, sLoginID).SqOffOpenPosn(sLoginID)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Square-off orders are sent as place-order messages, using the PlaceOrdReqCM code here and
    ''' PlaceOrdReqFO in the next handler.
    ''' </summary>
    Private Sub g_oClTrades_SqOffOrdReqCM(ByVal stOrd As PointerStructures.mdlPointer.PlaceOrdReqCM, ByVal sClientCode As String, ByVal sLoginID As String) Handles g_oClTrades.SqOffOrdReqCM
        Try
            SendMsg2Pointer(ClientServer.mdlCommon.Struct2Bytes(stOrd), PointerMsgCds.msgcd_PlaceOrdReqCM, sClientCode, sLoginID)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub g_oClTrades_SqOffOrdReqFO(ByVal stOrd As PointerStructures.mdlPointer.PlaceOrdReqFO, ByVal sClientCode As String, ByVal sLoginID As String) Handles g_oClTrades.SqOffOrdReqFO
        Try
            SendMsg2Pointer(ClientServer.mdlCommon.Struct2Bytes(stOrd), PointerMsgCds.msgcd_PlaceOrdReqFO, sClientCode, sLoginID)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
End Module
