' Runs the login, lookup and logging calls for connected clients against SQL Server stored
' procedures and one inline query. Each call builds a fresh clsADO command, binds its parameters
' and runs it on the current ConnectionString. Most results are wrapped in a FuncResponse whose
' bStatus, Msg and oRetObject tell the caller what came back. Exceptions are written through
' ErrorLog and become a failure response, Nothing, False or 0 instead of being rethrown. Set
' ConnectionString before any call, because every method except ValidateUser reads it.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports ClassLibrary
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures.mdlStructures

Partial Public Class clsBusLogic
    Inherits clsLimit
#Region "Variables"
    ''' <summary>
    ''' User helper whose ConnectionString is kept equal to this class's value by the
    ''' ConnectionString setter.
    ''' </summary>
    Public g_oClsUser As New clsUser
    ''' <summary>
    ''' Built from the executable's start-up folder plus a Circulars subfolder, with a trailing
    ''' backslash so a file name can be appended directly.
    ''' </summary>
    Private m_sFilePath As String = Application.StartupPath + "\Circulars\"
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Stores the connection string in the backing field only. g_oClsUser and LimitConnectionString
    ''' are set only by the ConnectionString setter, so assign the property if they must share the
    ''' value.
    ''' </summary>
    Public Sub New(ByVal sConn As String)
        _ConnectionString = sConn
    End Sub
    Public Sub New()

    End Sub
#End Region

#Region "Properties"
    Private _ConnectionString As String
    ''' <summary>
    ''' Setting this copies the value to g_oClsUser and to the inherited LimitConnectionString, so
    ''' all three data paths use the same database.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
        Set(ByVal value As String)
            _ConnectionString = value
            g_oClsUser.ConnectionString = value
            LimitConnectionString = value
        End Set
    End Property
#End Region

#Region "Login"
    ''' <summary>
    ''' Login for ClientLoginRequest. bStatus True here means only that the client was not already
    ''' in slClients and the check procedure was called. Whether the credentials passed is carried
    ''' in the REMARKS text of the first returned row.
    ''' </summary>
    Public Function ValidateLogin(ByVal oClientLoginRequest As ClientLoginRequest, _
                                  ByVal slClients As SortedList) As FuncResponse
        Try
            ValidateLogin.oRetObject = Nothing
            ' slClients holds client codes as values, so a code that is already present counts as
            ' a duplicate login and the database is not queried.
            If (Not IsClientLoggedIn(oClientLoginRequest.ClientCode, slClients)) Then
                ValidateLogin.bStatus = True
                ValidateLogin.oRetObject = ValidateUser(oClientLoginRequest, ConnectionString)
                If Not IsNothing(ValidateLogin.oRetObject) Then
                    ' Reads Rows(0) without a row-count check. If the procedure returns an empty
                    ' table, the lookup throws and the catch below reports failure with bStatus
                    ' False.
                    ValidateLogin.Msg = CType(ValidateLogin.oRetObject, DataTable).Rows(0)("REMARKS")
                Else
                    ValidateLogin.Msg = " Unable to Validate Login"
                End If
            Else
                ' In this overload the already-logged-in path sets only Msg. bStatus keeps
                ' whatever value the return variable held, which differs from the
                ' ClientLoginRequestNEW overload.
                ValidateLogin.Msg = "Client Already Logged in"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ValidateLogin.Msg = " Unable to validate Login"
            ValidateLogin.bStatus = False
            ValidateLogin.oRetObject = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same flow as the ClientLoginRequest overload, but for ClientLoginRequestNEW.
    ''' </summary>
    Public Function ValidateLogin(ByVal oClientLoginRequest As ClientLoginRequestNEW, _
                                  ByVal slClients As SortedList) As FuncResponse
        Try
            ValidateLogin.oRetObject = Nothing
            If (Not IsClientLoggedIn(oClientLoginRequest.ClientCode, slClients)) Then
                ValidateLogin.bStatus = True
                ValidateLogin.oRetObject = ValidateUser(oClientLoginRequest, ConnectionString)
                If Not IsNothing(ValidateLogin.oRetObject) Then
                    ValidateLogin.Msg = CType(ValidateLogin.oRetObject, DataTable).Rows(0)("REMARKS")
                Else
                    ValidateLogin.Msg = " Unable to Validate Login"
                End If
            Else
                ' Unlike the other overload, a duplicate login still reports bStatus True. Callers
                ' must inspect Msg to tell it from a fresh login.
                ValidateLogin.bStatus = True
                ValidateLogin.Msg = "Client Already Logged in"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ValidateLogin.Msg = " Unable to validate Login"
            ValidateLogin.bStatus = False
            ValidateLogin.oRetObject = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Searches the list with IndexOf, which compares each element using Equals. A Nothing list
    ''' skips the search and returns False.
    ''' </summary>
    Private Function IsClientLoggedIn(ByVal ClientCode As String, ByVal g_alClients As ArrayList) As Boolean
        Try
            If Not IsNothing(g_alClients) Then
                IsClientLoggedIn = g_alClients.IndexOf(ClientCode) > -1
                Exit Function
            End If
        Catch ex As Exception
            ErrorLog(ex)
            IsClientLoggedIn = False
        End Try
    End Function
    ''' <summary>
    ''' Uses IndexOfValue, which scans the values rather than the keys. A hit at any position
    ''' returns True. A Nothing list returns False.
    ''' </summary>
    Private Function IsClientLoggedIn(ByVal ClientCode As String, ByVal g_alClients As SortedList) As Boolean
        Try
            If Not IsNothing(g_alClients) Then
                IsClientLoggedIn = g_alClients.IndexOfValue(ClientCode) <> -1
                Exit Function
            End If
        Catch ex As Exception
            ErrorLog(ex)
            IsClientLoggedIn = False
        End Try
    End Function
    ''' <summary>
    ''' Calls the login-check procedure for a ClientLoginRequest and returns its result table. Any
    ''' exception is logged and Nothing is returned, which ValidateLogin turns into " Unable to
    ''' Validate Login".
    ''' </summary>
    Public Function ValidateUser(ByVal oClientLoginRequest As ClientLoginRequest, _
                                 ByVal connStr As String) As DataTable
        Try
            Dim isValid As Boolean = False
            Dim ADO As clsADO = New clsADO
            With ADO
                .BuildNewSQLCommand(g_SP_Name_Proc_CheckLogin)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "LoginID", oClientLoginRequest.ClientCode, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "Password", oClientLoginRequest.Password, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "MachineID", oClientLoginRequest.MachineID, ParameterDirection.Input)
                ' LocalIP is bound twice, as ITs_IP and as ClientIP. MachineID is likewise bound
                ' as both MachineID and MACADD below.
                .AddParameterToSQLCommand(SqlDbType.VarChar, "ITs_IP", oClientLoginRequest.LocalIP, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "ServerIP", oClientLoginRequest.PublicIP, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "ClientIP", oClientLoginRequest.LocalIP, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "MACADD", oClientLoginRequest.MachineID, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "HDNo", oClientLoginRequest.HDSerialNumber, ParameterDirection.Input)
                ' Runs on the connStr argument, not on the ConnectionString property, so a caller
                ' can point validation at another database.
                Dim dt As DataTable = .GetDataTableFromSP(connStr)
                ADO = Nothing
                ValidateUser = dt
            End With
        Catch ex As Exception
            ErrorLog(ex)
            ValidateUser = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Identical parameter binding to the ClientLoginRequest overload. It only accepts the
    ''' ClientLoginRequestNEW type.
    ''' </summary>
    Public Function ValidateUser(ByVal oClientLoginRequest As ClientLoginRequestNEW, _
                               ByVal connStr As String) As DataTable
        Try
            Dim isValid As Boolean = False
            Dim ADO As clsADO = New clsADO
            With ADO
                .BuildNewSQLCommand(g_SP_Name_Proc_CheckLogin)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "LoginID", oClientLoginRequest.ClientCode, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "Password", oClientLoginRequest.Password, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "MachineID", oClientLoginRequest.MachineID, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "ITs_IP", oClientLoginRequest.LocalIP, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "ServerIP", oClientLoginRequest.PublicIP, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "ClientIP", oClientLoginRequest.LocalIP, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "MACADD", oClientLoginRequest.MachineID, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "HDNo", oClientLoginRequest.HDSerialNumber, ParameterDirection.Input)
                Dim dt As DataTable = .GetDataTableFromSP(connStr)
                ADO = Nothing
                ValidateUser = dt
            End With
        Catch ex As Exception
            ErrorLog(ex)
            ValidateUser = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Runs the PLM update procedure for one client code. It returns True whenever no exception
    ''' occurs, because the procedure's own result is not examined.
    ''' </summary>
    Public Function SETPLM(ByVal sLoginID As String) As Boolean
        Try
            Dim ADO As clsADO = New clsADO
            With ADO
                .BuildNewSQLCommand(g_SP_Name_Proc_UpdatePLM)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sLoginID, ParameterDirection.Input)
                .ExecuteStoredProcedure(ConnectionString, Nothing)
            End With
            ADO = Nothing
            Return True
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the ZLOGINID column of the first row, converted implicitly to Integer. An empty
    ''' table, a Nothing table or a non-numeric value throws and yields 0, so 0 also stands for
    ''' "could not read".
    ''' </summary>
    Public Function ZoneRemarksValidateRequest(ByVal sLoginID As String) As Integer
        Try
            Dim ADO As clsADO = New clsADO
            ADO.BuildNewSQLCommand("PROC_ZONERMKRGHT")
            ADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LOGINID", sLoginID, ParameterDirection.Input)
            Dim _dtData As DataTable = ADO.GetDataTableFromSP(ConnectionString)
            ' With a row whose ZLOGINID is 5, the method returns 5.
            Return _dtData.Rows(0)("ZLOGINID")
        Catch ex As Exception
            ErrorLog(ex)
            Return 0
        End Try
    End Function
#End Region

#Region "Get Remarks"
    ''' <summary>
    ''' Loads the remarks list. bStatus is True only when at least one row comes back. Msg is empty
    ''' on every path, so callers must rely on bStatus alone.
    ''' </summary>
    Public Function GetRemarksData() As FuncResponse
        Try
            ' Declared as Nothing and then given field values, so any field not set below keeps
            ' its default.
            Dim oRes As FuncResponse = Nothing
            oRes.bStatus = False
            Dim ADO As New clsADO
            ADO.BuildNewSQLCommand(g_SP_Proc_GetRemarks)
            Dim DTRemarks As DataTable = ADO.GetDataTableFromSP(ConnectionString)
            ADO = Nothing
            If Not IsNothing(DTRemarks) Then
                If DTRemarks.Rows.Count >= 1 Then
                    oRes.Msg = ""
                    oRes.bStatus = True
                    oRes.oRetObject = DTRemarks
                Else
                    oRes.Msg = ""
                End If
            Else
                oRes.Msg = ""
            End If
            Return oRes
        Catch ex As Exception
            ErrorLog(ex)
            Dim oRes As New FuncResponse
            oRes.bStatus = False
            oRes.Msg = ""
            Return oRes
        End Try
    End Function
#End Region

#Region "Change Password"
    ''' <summary>
    ''' Calls the change-password procedure with the login, old and new password. bStatus True means
    ''' only that the procedure returned a row. Whether the password actually changed is told by
    ''' that row's Msg column, which is passed to the caller unchanged.
    ''' </summary>
    Public Function ChangePassword(ByVal sUserID As String, ByVal sOldPwd As String, ByVal sNewPwd As String) As FuncResponse
        Try
            Dim Res As New FuncResponse
            Dim oAdo As New clsADO
            With oAdo
                .BuildNewSQLCommand(g_SP_Name_Proc_ChangePWD)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", sUserID, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@OldPwd", sOldPwd, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@NewPwd", sNewPwd, ParameterDirection.Input)
                Dim dt As DataTable = .GetDataTableFromSP(ConnectionString)
                oAdo = Nothing
                Res.bStatus = False
                ' A Nothing table and an empty table both give the same " Unable to Change
                ' password " message with bStatus False.
                If Not IsNothing(dt) Then
                    If dt.Rows.Count >= 1 Then
                        Res.bStatus = True
                        Res.Msg = dt.Rows(0).Item("Msg")
                    Else
                        Res.Msg = " Unable to Change password "
                    End If
                Else
                    Res.Msg = " Unable to Change password "
                End If
                oAdo = Nothing
            End With
            Return Res
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = " Unable to Change password "}
        End Try
    End Function
#End Region

#Region "Get User Details"
    ''' <summary>
    ''' Fetches user details. Unlike the other lookups, any non-Nothing table counts as success, so
    ''' bStatus can be True with zero rows. Callers must check the row count themselves.
    ''' </summary>
    Public Function getUserDetails(ByVal sLoginId As String) As FuncResponse
        Try
            Dim Res As New FuncResponse
            Res.bStatus = False
            Dim oAdo As New clsADO

            oAdo.BuildNewSQLCommand(g_SP_PROC_getUserDetails)
            oAdo.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", sLoginId, ParameterDirection.Input)
            Dim dtUD As DataTable = oAdo.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtUD) Then
                Res.bStatus = True
                Res.oRetObject = dtUD
            Else
                Res.Msg = "Unable to Process Get User Details "
            End If
            oAdo = Nothing
            Return Res
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Error to Process Get User Details "}
        End Try
    End Function
#End Region

#Region "Fill Menu"
    ''' <summary>
    ''' Loads the login's rights used to build the menu. Success needs at least one row. Nothing and
    ''' empty results share the same failure message.
    ''' </summary>
    Public Function GetUsrMenu(ByVal pClientCode As String) As FuncResponse
        Const SPName = "Proc_GETUSERRIGHTS"
        Dim _dtData As New DataTable
        Try
            Dim oAdo As New clsADO
            With oAdo
                .BuildNewSQLCommand(SPName)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@LOGINID", pClientCode, ParameterDirection.Input)
                _dtData = .GetDataTableFromSP(ConnectionString)
                Dim oRes As New FuncResponse
                oRes.bStatus = False
                If Not IsNothing(_dtData) Then
                    If _dtData.Rows.Count >= 1 Then
                        oRes.bStatus = True
                        oRes.oRetObject = _dtData
                        oRes.Msg = ""
                    Else
                        oRes.Msg = "Unable to process User Menus "
                    End If
                Else
                    oRes.Msg = "Unable to process User Menus "
                End If
                oAdo = Nothing
                Return oRes
            End With
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Unable to process User Menus "}
        End Try
    End Function
#End Region

#Region "Get Email Details"
    ''' <summary>
    ''' Loads e-mail settings, which take no parameters. It uses the same one-row-minimum success
    ''' rule as GetUsrMenu.
    ''' </summary>
    Public Function GetEmailDetails() As FuncResponse
        Const SPName = "Proc_GETEmailDetails"
        Dim _dtData As New DataTable
        Try
            Dim oAdo As New clsADO
            With oAdo
                .BuildNewSQLCommand(SPName)
                _dtData = .GetDataTableFromSP(ConnectionString)
                Dim oRes As New FuncResponse
                oRes.bStatus = False
                If Not IsNothing(_dtData) Then
                    If _dtData.Rows.Count >= 1 Then
                        oRes.bStatus = True
                        oRes.oRetObject = _dtData
                        oRes.Msg = ""
                    Else
                        oRes.Msg = "Unable to process Email Details "
                    End If
                Else
                    oRes.Msg = "Unable to process Email Details "
                End If
                oAdo = Nothing
                Return oRes
            End With
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Unable to process Email Details "}
        End Try
    End Function
#End Region

#Region "Get Client Data"
    ''' <summary>
    ''' Both arguments are trimmed before binding. A Nothing argument makes Trim throw, which lands
    ''' in the catch with the "Error to" message.
    ''' </summary>
    Public Function GetClientDetailsData(ByVal sLoginID As String, ByVal sData As String) As FuncResponse
        Const SPName = "PROC_ClientDetailsData"
        Dim _dtData As New DataTable
        Try
            Dim oAdo As New clsADO
            With oAdo
                .BuildNewSQLCommand(SPName)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@LOGINID", sLoginID.Trim, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@sData", sData.Trim, ParameterDirection.Input)
                _dtData = .GetDataTableFromSP(ConnectionString)
                Dim oRes As New FuncResponse
                oRes.bStatus = False
                ' The messages separate an empty result ("No Client Data Found") from a Nothing
                ' table ("Unable to process"), so callers can tell "nothing matched" from "query
                ' failed".
                If Not IsNothing(_dtData) Then
                    If _dtData.Rows.Count >= 1 Then
                        oRes.bStatus = True
                        oRes.oRetObject = _dtData
                        oRes.Msg = ""
                    Else
                        oRes.Msg = "No Client Data Found "
                    End If
                Else
                    oRes.Msg = "Unable to process get Client Data"
                End If
                oAdo = Nothing
                Return oRes
            End With
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Error to process get Client Data"}
        End Try
    End Function
    Public Function GetClientMemoryData(ByVal sLoginId As String, ByVal DateInSec As Integer) As FuncResponse
        Try
            Const SPName = "PROC_ClientDetailsDataMemory"
            Dim _dtData As New DataTable
            Try
                Dim oAdo As New clsADO
                With oAdo
                    .BuildNewSQLCommand(SPName)
                    .AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", sLoginId.Trim, ParameterDirection.Input)
                    .AddParameterToSQLCommand(SqlDbType.Int, "@sTime", DateInSec, ParameterDirection.Input)
                    _dtData = .GetDataTableFromSP(ConnectionString)
                    Dim oRes As New FuncResponse
                    oRes.bStatus = False
                    If Not IsNothing(_dtData) Then
                        If _dtData.Rows.Count >= 1 Then
                            oRes.bStatus = True
                            oRes.oRetObject = _dtData
                            oRes.Msg = ""
                        Else
                            oRes.Msg = "No Client Data Found "
                        End If
                    Else
                        oRes.Msg = "Unable to process get Client Data"
                    End If
                    oAdo = Nothing
                    Return oRes
                End With
            Catch ex As Exception
                ErrorLog(ex)
                Return New FuncResponse() With {.bStatus = False, .Msg = "Error to process get Client Data"}
            End Try
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
#End Region

#Region "Get Expiry Dates"
    ''' <summary>
    ''' Loads every expiry date with no filter. Success needs at least one row. Empty and Nothing
    ''' results get different messages.
    ''' </summary>
    Public Function GetAllExpiry() As FuncResponse
        Const SPName = "PROC_GetAllExpiry"
        Dim _dtData As New DataTable
        Try
            Dim oAdo As New clsADO
            With oAdo
                .BuildNewSQLCommand(SPName)
                _dtData = .GetDataTableFromSP(ConnectionString)
                Dim oRes As New FuncResponse
                oRes.bStatus = False
                If Not IsNothing(_dtData) Then
                    If _dtData.Rows.Count >= 1 Then
                        oRes.bStatus = True
                        oRes.oRetObject = _dtData
                        oRes.Msg = ""
                    Else
                        oRes.Msg = "No Expiry Dates Found "
                    End If
                Else
                    oRes.Msg = "Unable to process get Expiry Date Data"
                End If
                oAdo = Nothing
                Return oRes
            End With
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Error to process get Expiry Date Data"}
        End Try
    End Function
#End Region

#Region "Fill ContextMenu Window"
    ''' <summary>
    ''' Loads context-menu rights. An empty table leaves bStatus unset and Msg empty, and only a
    ''' Nothing table sets the failure message.
    ''' </summary>
    Public Function GetContextMenuData() As FuncResponse
        Try
            Dim [OR] As New FuncResponse
            Dim sSPName As String = ""
            Dim DA As New clsADO
            DA.BuildNewSQLCommand("PROC_GetContextMenuRights")
            Dim dtResults As DataTable = DA.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dtResults) Then
                If dtResults.Rows.Count >= 1 Then
                    [OR].Msg = ""
                    [OR].bStatus = True
                    [OR].oRetObject = dtResults
                End If
            Else
                [OR].Msg = "Unable to process Get Context Menu Data"
            End If
            DA = Nothing
            Return [OR]
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Unable to process Get Context Menu Data"}
        End Try
    End Function
#End Region

#Region "Log Client activity"
    ''' <summary>
    ''' Writes one request-log row per call and returns nothing. Errors are logged and swallowed, so
    ''' a logging failure never interrupts the caller.
    ''' </summary>
    Public Sub CLIENTREQUESTLOGS(ByVal MsgCode As UShort, _
                                 ByVal MsgText As String, _
                                 ByVal SocketID As Integer, _
                                 ByVal LoginId As String, _
                                  ByVal iStartTime As Integer, _
                                  ByVal iEndtime As Integer)
        Try
            Dim sSPName As String = ""
            Dim DA As New clsADO
            DA.BuildNewSQLCommand(g_SP_ClientRequestLogs)
            ' MsgCode is a UShort widened into an Int parameter. Its range of 0 to 65535 always
            ' fits.
            DA.AddParameterToSQLCommand(SqlDbType.Int, "@MsgCode", MsgCode, ParameterDirection.Input)
            DA.AddParameterToSQLCommand(SqlDbType.VarChar, "@Msg", MsgText.Trim, ParameterDirection.Input)
            DA.AddParameterToSQLCommand(SqlDbType.Int, "@SocketId", SocketID, ParameterDirection.Input)
            DA.AddParameterToSQLCommand(SqlDbType.VarChar, "@Loginid", LoginId.Trim, ParameterDirection.Input)
            ' The start and end times arrive as integers but are bound as VarChar. The procedure
            ' therefore receives them as text.
            DA.AddParameterToSQLCommand(SqlDbType.VarChar, "@StTime", iStartTime, ParameterDirection.Input)
            DA.AddParameterToSQLCommand(SqlDbType.VarChar, "@Endtime", iEndtime, ParameterDirection.Input)
            DA.ExecuteStoredProcedure(ConnectionString, Nothing)
            DA = Nothing
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region

#Region "Get WhatsNew Data"
    ''' <summary>
    ''' Returns Feature, Title and Description of the newest WhatsNew entry for the current client
    ''' product. The newest entry is the highest SrNo among that product's rows, joined to its
    ''' feature rows.
    ''' </summary>
    Public Function GetWhtsNew() As FuncResponse
        GetWhtsNew = New FuncResponse
        Try
            GetWhtsNew.bStatus = False
            Dim DA As New clsADO
            Dim dtResults As New DataTable
            Dim strSql As String
            ' The product name is trimmed and every single quote is doubled before being placed
            ' inside the quoted literal. For example, Bob's becomes Bob''s, so the quote cannot
            ' end the string. NOLOCK lets the read skip locks, so it may see uncommitted rows.
            strSql = " SELECT Feature,Title,Description FROM WHATSNEW WN WITH(NOLOCK) INNER JOIN " & vbCrLf _
                & " WhatsNewFeatures WF WITH(NOLOCK) ON WN.SrNo=WF.SrNo AND WN.SrNo IN (SELECT MAX(SrNo) FROM " & vbCrLf _
                & " WhatsNew WI WITH(NOLOCK) WHERE WI.ProductName='" & g_sClientProductName.Trim.Replace("'", "''") & "')"
            ' Inline text query rather than a stored procedure, so this uses GetDataTable instead
            ' of GetDataTableFromSP.
            dtResults = DA.GetDataTable(strSql, ConnectionString)
            If Not IsNothing(dtResults) Then
                If dtResults.Rows.Count > 0 Then
                    GetWhtsNew.bStatus = True
                    GetWhtsNew.oRetObject = dtResults
                Else
                    GetWhtsNew.bStatus = False
                    GetWhtsNew.Msg = " No data "
                End If
            Else
                GetWhtsNew.bStatus = False
                GetWhtsNew.Msg = " No data "
            End If
            DA = Nothing
        Catch ex As Exception
            ErrorLog(ex)
            GetWhtsNew.bStatus = False
            ' On an exception, Msg carries the full exception text, including the stack trace,
            ' instead of a fixed message.
            GetWhtsNew.Msg = ex.ToString.Trim
        End Try
    End Function
#End Region

#Region "Get Relationship Managers Clients"
    ''' <summary>
    ''' Returns the clients linked to the given login exactly as the procedure returns them. An
    ''' empty table is passed through unchanged, and only an exception yields Nothing, so callers
    ''' must handle both cases.
    ''' </summary>
    Public Function GetRMClients(ByVal sUserID As String) As DataTable
        Try
            Dim ADO As clsADO = New clsADO
            ADO.BuildNewSQLCommand("Proc_GetCustOfEntity")
            ADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginCode", sUserID.Trim, ParameterDirection.Input)
            Dim dtRMClients As New DataTable
            dtRMClients = ADO.GetDataTableFromSP(ConnectionString)
            ADO = Nothing
            Return dtRMClients
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function
#End Region


End Class
