' Reads report tables for a login from SQL Server stored procedures and plain queries, and empties
' one client table. Each method creates its own clsADO, names a procedure with BuildNewSQLCommand,
' adds input parameters, then fetches a DataTable with GetDataTableFromSP or runs
' ExecuteStoredProcedure, always against the inherited ConnectionString. Most methods wrap the
' table in a FuncResponse whose bStatus is True only when at least one row came back, with Msg
' telling a missing table apart from an empty one. Some methods return the DataTable itself
' instead. Every method catches its exceptions, passes them to ErrorLog and returns Nothing, False
' or a failure response.
#Region "Imports"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.mdlStructures

#End Region

Partial Public Class clsBusLogic
    Inherits clsLimit


    ''' <summary>
    ''' Runs Proc_OpenInterestComm for the trimmed login and returns the table as it came back. The
    ''' result is Nothing when the fetch yields no table or throws, and otherwise a table that may
    ''' have zero rows, so callers check both Nothing and Rows.Count.
    ''' </summary>
    Public Function GetCommOpenInterest(ByVal strreq As ClientPosnRequest) As DataTable
        Try

            Dim dtOut As DataTable
            Dim oDBEngine As ClassLibrary.clsADO
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            oDBEngine = New ClassLibrary.clsADO
            Dim stDBClientDetails As New stClientDetails

            ' The procedure is named before its parameter is added, and every stored-procedure
            ' method here keeps that order before fetching.
            oDBEngine.BuildNewSQLCommand("Proc_OpenInterestComm")
            ' A Nothing LoginID makes Trim throw, so the Catch logs it and the caller gets
            ' Nothing.
            oDBEngine.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", strreq.LoginID.Trim, ParameterDirection.Input) ''Pass session-loginId
            dtOut = oDBEngine.GetDataTableFromSP(ConnectionString)

            RetResp.bStatus = False
            ' Three outcomes: no table gives the "Unable" text, zero rows give the "Not found"
            ' text, and one or more rows set bStatus True with the table as oRetObject.
            If Not IsNothing(dtOut) = True Then
                If dtOut.Rows.Count >= 1 Then
                    RetResp.bStatus = True
                    RetResp.Msg = ""
                    RetResp.oRetObject = dtOut
                Else
                    RetResp.Msg = " Commodity Open Interest Data Not found "
                End If
            Else
                RetResp.Msg = " Unable to get Commodity Open Interest Report "
            End If

            oDBEngine = Nothing
            Return dtOut
        Catch ex As Exception
            ErrorLog(ex)
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            RetResp.bStatus = False
            RetResp.Msg = " Failed to Process Commodity Open Interest "
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same flow as GetCommOpenInterest against Proc_CDispJMReport. It returns the DataTable
    ''' itself, which is Nothing after an exception and possibly empty otherwise.
    ''' </summary>
    Public Function GetJMRiskReport(ByVal strreq As ClientPosnRequest) As DataTable
        Try

            Dim dtOut As DataTable
            Dim oDBEngine As ClassLibrary.clsADO
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            oDBEngine = New ClassLibrary.clsADO
            Dim stDBClientDetails As New stClientDetails

            oDBEngine.BuildNewSQLCommand("Proc_CDispJMReport")
            ' The login is trimmed before binding, so " ABC " and "ABC" reach the procedure as the
            ' same value.
            oDBEngine.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", strreq.LoginID.Trim, ParameterDirection.Input) ''Pass session-loginId
            dtOut = oDBEngine.GetDataTableFromSP(ConnectionString)

            RetResp.bStatus = False
            If Not IsNothing(dtOut) = True Then
                If dtOut.Rows.Count >= 1 Then
                    RetResp.bStatus = True
                    RetResp.Msg = ""
                    RetResp.oRetObject = dtOut
                Else
                    RetResp.Msg = " JM Risk Report Data Not found "
                End If
            Else
                RetResp.Msg = " Unable to get JM Risk Report "
            End If

            oDBEngine = Nothing
            Return dtOut
        Catch ex As Exception
            ErrorLog(ex)
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            RetResp.bStatus = False
            RetResp.Msg = " Failed to Process JM Risk Report "
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Overload of GetJMRiskReport that takes the login as a string and returns a FuncResponse
    ''' around the Proc_CDispJMReport table. With one or more rows bStatus is True and oRetObject
    ''' holds the table; with zero rows bStatus stays False. Its Catch returns Nothing rather than a
    ''' response, so callers test for Nothing before reading bStatus.
    ''' </summary>
    Public Function GetJMRiskReport(ByVal pLoginID As String) As FuncResponse
        Try
            Dim dtOut As DataTable

            Dim oDBEngine As ClassLibrary.clsADO
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            oDBEngine = New ClassLibrary.clsADO

            Dim stDBClientDetails As New stClientDetails

            oDBEngine.BuildNewSQLCommand("Proc_CDispJMReport")
            ' A Nothing pLoginID throws NullReferenceException at Trim, which leads to the Nothing
            ' result.
            oDBEngine.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim, ParameterDirection.Input) ''Pass session-loginId
            dtOut = oDBEngine.GetDataTableFromSP(ConnectionString)

            RetResp.bStatus = False
            If Not IsNothing(dtOut) = True Then
                If dtOut.Rows.Count >= 1 Then
                    RetResp.bStatus = True
                    RetResp.Msg = ""
                    RetResp.oRetObject = dtOut
                Else
                    RetResp.Msg = " Stock Pledge Report IV Not found "
                End If
            Else
                RetResp.Msg = " Unable to get Stock Pledge IV Report "
            End If

            oDBEngine = Nothing
            Return RetResp
        Catch ex As Exception
            ErrorLog(ex)
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            RetResp.bStatus = False
            RetResp.Msg = " Failed to Process get Stock Pledge Report IV "
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same flow as the string overload of GetJMRiskReport, with the procedure name taken from
    ''' g_SP_Proc_PledgeReportIV. Success, empty and missing tables map to bStatus and Msg in the
    ''' same way, and an exception yields Nothing instead of a response.
    ''' </summary>
    Public Function GetPledgeReportIV(ByVal pLoginID As String) As FuncResponse
        Try
            Dim dtOut As DataTable

            Dim oDBEngine As ClassLibrary.clsADO
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            oDBEngine = New ClassLibrary.clsADO

            Dim stDBClientDetails As New stClientDetails

            oDBEngine.BuildNewSQLCommand(g_SP_Proc_PledgeReportIV)
            oDBEngine.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim, ParameterDirection.Input) ''Pass session-loginId
            dtOut = oDBEngine.GetDataTableFromSP(ConnectionString)

            RetResp.bStatus = False
            ' Example: a table with 3 rows gives bStatus True, an empty Msg and the table in
            ' oRetObject; a table with 0 rows gives bStatus False and the "Not found" text.
            If Not IsNothing(dtOut) = True Then
                If dtOut.Rows.Count >= 1 Then
                    RetResp.bStatus = True
                    RetResp.Msg = ""
                    RetResp.oRetObject = dtOut
                Else
                    RetResp.Msg = " Stock Pledge Report IV Not found "
                End If
            Else
                RetResp.Msg = " Unable to get Stock Pledge IV Report "
            End If

            oDBEngine = Nothing
            Return RetResp
        Catch ex As Exception
            ErrorLog(ex)
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            RetResp.bStatus = False
            RetResp.Msg = " Failed to Process get Stock Pledge Report IV "
            Return Nothing
        End Try
    End Function

    'to display data in naked sell grid
    Public Function GetNakedSellData(ByVal stDtDetails As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse

        Try
            ' The success path returns this response and the Catch builds a new one with bStatus
            ' False, so a caller of GetNakedSellData never receives Nothing and needs only to test
            ' bStatus.
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            RetResp.bStatus = False
            Dim oDBEngine As New ClassLibrary.clsADO

            ' PROC_DISPLAYNAKEDSELL receives only the login; the rest of stDtDetails is not sent.
            oDBEngine.BuildNewSQLCommand("PROC_DISPLAYNAKEDSELL")

            oDBEngine.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input) ''Pass session-loginId
            Dim odt As DataTable
            odt = oDBEngine.GetDataTableFromSP(ConnectionString)

            ' A missing table and an empty table both leave bStatus False; only the Msg text tells
            ' them apart.
            If Not IsNothing(odt) = True Then
                If odt.Rows.Count >= 1 Then
                    RetResp.bStatus = True
                    RetResp.Msg = ""
                    RetResp.oRetObject = odt
                Else
                    RetResp.Msg = "No Naked Sell data found"
                End If
            Else
                RetResp.Msg = "Unable to get Naked Sell data"
            End If
            Return RetResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Naked Sell data"}
        End Try
    End Function

    'to display data in dorlalixdualreport grid
    Public Function GetDorlalixDualReq(ByVal stDtDetails As ClientPosnRequest, ByVal perc As String) As ClassLibrary.mdlStructure.FuncResponse

        Try
            ' Fetches the lower grid from PROC_DorlalixDualReportLowergrid with two parameters,
            ' the login from stDtDetails and the percentage. Unlike GetDorlalixDualReqthread, it
            ' sends no @amount or @onofffilter.
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            RetResp.bStatus = False
            Dim oDBEngine As New ClassLibrary.clsADO

            oDBEngine.BuildNewSQLCommand("PROC_DorlalixDualReportLowergrid")

            oDBEngine.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)
            ' perc goes through as trimmed text under a Float type, with no CDbl step as in
            ' GetDorlalixDualReqUpper. A Nothing perc makes Trim throw, and the method then
            ' returns the failure response.
            oDBEngine.AddParameterToSQLCommand(SqlDbType.Float, "@Percentage", perc.Trim, ParameterDirection.Input)

            ''Pass session-loginId
            Dim odt As DataTable
            odt = oDBEngine.GetDataTableFromSP(ConnectionString)

            ' The row check matches the other response methods: at least one row sets bStatus True
            ' and puts the table in oRetObject.
            If Not IsNothing(odt) = True Then
                If odt.Rows.Count >= 1 Then
                    RetResp.bStatus = True
                    RetResp.Msg = ""
                    RetResp.oRetObject = odt
                Else
                    RetResp.Msg = "No  data found"
                End If
            Else
                RetResp.Msg = "Unable to get  data"
            End If
            Return RetResp
        Catch ex As Exception
            ' The failure response carries a fixed Msg, so callers can tell an exception apart
            ' from the not-found and missing-table texts.
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process  data"}
        End Try
    End Function

    ''' <summary>
    ''' Runs the same lower-grid procedure as GetDorlalixDualReq with four parameters, taking the
    ''' login from the LoginID argument rather than from stDtDetails. Unlike GetDorlalixDualReq, a
    ''' missing table leaves Msg unset, and the Catch returns bStatus False with no Msg, so callers
    ''' of this method can rely only on bStatus.
    ''' </summary>
    Public Function GetDorlalixDualReqthread(ByVal stDtDetails As ClientPosnRequest, ByVal perc As String, ByVal LoginID As String, ByVal amount As Integer, ByVal onofffilter As Integer) As ClassLibrary.mdlStructure.FuncResponse

        Try
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            RetResp.bStatus = False
            Dim oDBEngine As New ClassLibrary.clsADO

            oDBEngine.BuildNewSQLCommand("PROC_DorlalixDualReportLowergrid")

            ' A Nothing LoginID or perc throws at Trim, and control goes to the Catch before the
            ' procedure runs.
            oDBEngine.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", LoginID.Trim, ParameterDirection.Input)
            oDBEngine.AddParameterToSQLCommand(SqlDbType.Float, "@Percentage", perc.Trim, ParameterDirection.Input)
            ' amount and onofffilter are bound unchanged as Int parameters; this method makes no
            ' range check on them.
            oDBEngine.AddParameterToSQLCommand(SqlDbType.Int, "@amount", amount, ParameterDirection.Input)
            oDBEngine.AddParameterToSQLCommand(SqlDbType.Int, "@onofffilter", onofffilter, ParameterDirection.Input)

            ''Pass session-loginId
            Dim odt As DataTable
            odt = oDBEngine.GetDataTableFromSP(ConnectionString)

            ' When the fetch yields no table, the response keeps bStatus False and whatever Msg a
            ' new FuncResponse holds.
            If Not IsNothing(odt) = True Then
                If odt.Rows.Count >= 1 Then
                    RetResp.bStatus = True
                    RetResp.Msg = ""
                    RetResp.oRetObject = odt
                Else
                    RetResp.Msg = "No  data found"
                End If
            End If
            Return RetResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False}
        End Try
    End Function
    ''' <summary>
    ''' Records the SMS entry through PROC_DorlalixDualReportSMS. Returns True once the procedure
    ''' ran without throwing. Returns False after logging any exception, including one raised by
    ''' Trim on a Nothing field.
    ''' </summary>
    Public Function setDorlalixDualReqsms(ByVal stDtDetails As ClientPosnRequest) As Boolean
        Try
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            RetResp.bStatus = False
            Dim oDBEngine As New ClassLibrary.clsADO

            oDBEngine.BuildNewSQLCommand("PROC_DorlalixDualReportSMS")

            ' LoginID, ClientCode and DealerID are trimmed, so any of them being Nothing throws
            ' before the procedure runs. DealerID fills the @Type parameter.
            oDBEngine.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)
            oDBEngine.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stDtDetails.ClientCode.Trim, ParameterDirection.Input)
            oDBEngine.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", stDtDetails.DealerID.Trim, ParameterDirection.Input)
            ' Filter is bound as given, without Trim, so a Nothing Filter does not throw at this
            ' line.
            oDBEngine.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", stDtDetails.Filter, ParameterDirection.Input)
            ' No result set or output value is read here, unlike the Get methods that call
            ' GetDataTableFromSP.
            oDBEngine.ExecuteStoredProcedure(ConnectionString, Nothing)

            Return True
        Catch ex As Exception
            ErrorLog(ex)
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            RetResp.bStatus = False
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Upper-grid counterpart of GetDorlalixDualReqthread; the login again comes from the LoginId
    ''' argument, not from stDtDetails.
    ''' </summary>
    Public Function GetDorlalixDualReqUpper(ByVal stDtDetails As ClientPosnRequest, ByVal perc As String, ByVal LoginId As String, ByVal amount As Integer, ByVal onofffilter As Integer) As ClassLibrary.mdlStructure.FuncResponse

        Try
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            RetResp.bStatus = False
            Dim oDBEngine As New ClassLibrary.clsADO

            oDBEngine.BuildNewSQLCommand("PROC_DorlalixDualReportuppergrid")

            oDBEngine.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", LoginId.Trim, ParameterDirection.Input)
            ' CDbl converts perc using the current culture before binding, so "1.5" becomes 1.5
            ' where "." is the decimal separator. Non-numeric text such as "abc" raises
            ' InvalidCastException, which the Catch turns into a bStatus False response.
            oDBEngine.AddParameterToSQLCommand(SqlDbType.Float, "@Percentage", CDbl(perc), ParameterDirection.Input)
            oDBEngine.AddParameterToSQLCommand(SqlDbType.Int, "@amount", amount, ParameterDirection.Input)
            ' The four parameters are added in the same order as in GetDorlalixDualReqthread and
            ' bound by name.
            oDBEngine.AddParameterToSQLCommand(SqlDbType.Int, "@onofffilter", onofffilter, ParameterDirection.Input)
            ''Pass session-loginId
            Dim odt As DataTable
            odt = oDBEngine.GetDataTableFromSP(ConnectionString)

            ' Zero rows and a missing table both leave bStatus False; only Msg differs.
            If Not IsNothing(odt) = True Then
                If odt.Rows.Count >= 1 Then
                    RetResp.bStatus = True
                    RetResp.Msg = ""
                    RetResp.oRetObject = odt
                Else
                    RetResp.Msg = "No  data found"
                End If
            Else
                RetResp.Msg = "Unable to get  data"
            End If
            Return RetResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Naked Sell data"}
        End Try
    End Function


    ''' <summary>
    ''' Empties dorlalixdualreportclients. Returns Nothing after the truncate succeeds and a
    ''' response with bStatus False when it throws, so a non-Nothing result marks the exception
    ''' path.
    ''' </summary>
    Public Function ResetDB() As FuncResponse
        Try
            Dim RetResp As New FuncResponse

            RetResp.bStatus = False

            Dim oDBEngine As New ClassLibrary.clsADO

            ' The SQL text runs as written, with no parameters. TRUNCATE removes every row at
            ' once, and SQL Server refuses it while a foreign key references the table, an error
            ' that would land in the Catch.
            oDBEngine.ExecuteNonQuery("Truncate table dorlalixdualreportclients", ConnectionString)

            Return Nothing
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = ""}
        End Try

    End Function


    ''' <summary>
    ''' Runs the procedure named by g_SP_PROC_OptionGreeksDetails without parameters and wraps its
    ''' table in a FuncResponse. One or more rows set bStatus True, zero rows give "No Data For
    ''' List", and a missing table gives "Unable to Get List".
    ''' </summary>
    Public Function GetOptionGreeksDetailsData(ByVal stSendReq As stEVNOBEXDataRequest) As FuncResponse
        Dim strStatus As String = ""

        Try
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            Dim strSP = ""
            ' The procedure name comes from a shared constant, and GetOptionGreeksPortfolioData
            ' reads the same constant, so changing it changes both methods.
            strSP = g_SP_PROC_OptionGreeksDetails
            RetResp.bStatus = False

            Dim oDBEngine As New ClassLibrary.clsADO
            oDBEngine.BuildNewSQLCommand(strSP)

            Dim odt As DataTable
            ' With no parameters added, the rows returned depend only on the procedure and the
            ' database state.
            odt = oDBEngine.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(odt) = True Then
                If odt.Rows.Count >= 1 Then
                    RetResp.bStatus = True
                    RetResp.Msg = ""
                    RetResp.oRetObject = odt
                Else
                    RetResp.Msg = "No Data For List "
                End If
            Else
                RetResp.Msg = "Unable to Get List "
            End If

            Return RetResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For List "}
        End Try
    End Function

    ''' <summary>
    ''' Builds its command from the same g_SP_PROC_OptionGreeksDetails constant as
    ''' GetOptionGreeksDetailsData, again without parameters, and applies the same row check and
    ''' messages.
    ''' </summary>
    Public Function GetOptionGreeksPortfolioData(ByVal stSendReq As stEVNOBEXDataRequest) As FuncResponse
        Dim strStatus As String = ""

        Try
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            Dim strSP = ""
            strSP = g_SP_PROC_OptionGreeksDetails
            RetResp.bStatus = False

            Dim oDBEngine As New ClassLibrary.clsADO
            oDBEngine.BuildNewSQLCommand(strSP)

            Dim odt As DataTable
            odt = oDBEngine.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(odt) = True Then
                If odt.Rows.Count >= 1 Then
                    RetResp.bStatus = True
                    RetResp.Msg = ""
                    RetResp.oRetObject = odt
                Else
                    RetResp.Msg = "No Data For List "
                End If
            Else
                RetResp.Msg = "Unable to Get List "
            End If

            Return RetResp

        Catch ex As Exception
            ' An exception returns a new response with bStatus False and its own Msg, so this
            ' method never returns Nothing.
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For List "}
        End Try
    End Function

    Public Function GetOpenPosition(ByVal stSendReq As stEVNOBEXDataRequest) As FuncResponse
        Dim strStatus As String = ""

        Try
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            Dim strSP = ""
            strSP = g_SP_PROC_OpenPosition
            RetResp.bStatus = False

            Dim oDBEngine As New ClassLibrary.clsADO
            oDBEngine.BuildNewSQLCommand(strSP)

            ' Only FilterType is read from the request. It is the single parameter, so different
            ' filter values are the only way callers change the rows.
            oDBEngine.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", stSendReq.FilterType, ParameterDirection.Input)

            Dim odt As DataTable
            odt = oDBEngine.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(odt) = True Then
                If odt.Rows.Count >= 1 Then
                    RetResp.bStatus = True
                    RetResp.Msg = ""
                    RetResp.oRetObject = odt
                Else
                    RetResp.Msg = "No Data For open Position "
                End If
            Else
                RetResp.Msg = "Unable to Get open Position "
            End If

            Return RetResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For open Position "}
        End Try
    End Function

    ''' <summary>
    ''' Runs g_SP_Proc_WelvinorHoldingReport for the trimmed login. The table reaches oRetObject
    ''' only when it has at least one row, and the Catch returns a new response, so the result is
    ''' never Nothing.
    ''' </summary>
    Public Function GetWelvinorHoldingReportData(ByVal ReqStru As ClientPosnRequest, ByVal sClientType As String) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            RetResp.bStatus = False

            Dim oDBEngine As New ClassLibrary.clsADO

            oDBEngine.BuildNewSQLCommand(g_SP_Proc_WelvinorHoldingReport)
            ' A Nothing LoginID throws at Trim and yields the failure response built in the Catch.
            oDBEngine.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input) ''Pass session-loginId
            Dim odt As DataTable
            odt = oDBEngine.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(odt) = True Then
                If odt.Rows.Count >= 1 Then
                    RetResp.bStatus = True
                    RetResp.Msg = ""
                    RetResp.oRetObject = odt
                Else
                    RetResp.Msg = "Welvinor Holding Data Not found"
                End If
            Else
                RetResp.Msg = "Unable to get Welvinor Holding Data"
            End If
            Return RetResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process get Welvinor Holding Data"}
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as GetWelvinorHoldingReportData, with the procedure from
    ''' g_SP_Proc_WelvinorCOReport; only the procedure and the not-found and missing-table texts
    ''' differ.
    ''' </summary>
    Public Function GetWelvinorCOReportData(ByVal ReqStru As ClientPosnRequest, ByVal sClientType As String) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            RetResp.bStatus = False

            Dim oDBEngine As New ClassLibrary.clsADO

            oDBEngine.BuildNewSQLCommand(g_SP_Proc_WelvinorCOReport)
            oDBEngine.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input) ''Pass session-loginId
            Dim odt As DataTable
            odt = oDBEngine.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(odt) = True Then
                If odt.Rows.Count >= 1 Then
                    RetResp.bStatus = True
                    RetResp.Msg = ""
                    RetResp.oRetObject = odt
                Else
                    RetResp.Msg = "Welvinor CO Data Not found"
                End If
            Else
                RetResp.Msg = "Unable to get Welvinor CO Data"
            End If
            Return RetResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process get Welvinor Holding Data"}
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as GetWelvinorHoldingReportData, with the procedure from
    ''' g_SP_Proc_WelvinorBOReport and its own not-found and missing-table texts.
    ''' </summary>
    Public Function GetWelvinorBOReportData(ByVal ReqStru As ClientPosnRequest, ByVal sClientType As String) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            RetResp.bStatus = False

            Dim oDBEngine As New ClassLibrary.clsADO

            oDBEngine.BuildNewSQLCommand(g_SP_Proc_WelvinorBOReport)
            oDBEngine.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim, ParameterDirection.Input)
            Dim odt As DataTable
            odt = oDBEngine.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(odt) = True Then
                If odt.Rows.Count >= 1 Then
                    RetResp.bStatus = True
                    RetResp.Msg = ""
                    RetResp.oRetObject = odt
                Else
                    RetResp.Msg = "Welvinor BO Data Not found"
                End If
            Else
                RetResp.Msg = "Unable to get Welvinor BO Data"
            End If
            Return RetResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process get Welvinor Holding Data"}
        End Try
    End Function

    ''' <summary>
    ''' Returns the raw table from g_SP_Proc_WelvinorPositionConversion. The result is Nothing on
    ''' failure or exception and may be empty otherwise.
    ''' </summary>
    Public Function GetWelvinorPositionConversionreportData(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim dtOut As DataTable
            Dim oDBEngine As ClassLibrary.clsADO
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            oDBEngine = New ClassLibrary.clsADO
            Dim stDBClientDetails As New stClientDetails

            oDBEngine.BuildNewSQLCommand(g_SP_Proc_WelvinorPositionConversion)
            ' A Nothing LoginID throws at Trim, which the Catch turns into the Nothing result.
            oDBEngine.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input) ''Pass session-loginId
            dtOut = oDBEngine.GetDataTableFromSP(ConnectionString)

            RetResp.bStatus = False
            If Not IsNothing(dtOut) = True Then
                If dtOut.Rows.Count >= 1 Then
                    RetResp.bStatus = True
                    RetResp.Msg = ""
                    RetResp.oRetObject = dtOut
                Else
                    RetResp.Msg = " Welvinor Position Conversion Report Not found "
                End If
            Else
                RetResp.Msg = " Unable to get Welvinor Position Conversion report"
            End If

            oDBEngine = Nothing
            Return dtOut
        Catch ex As Exception
            ErrorLog(ex)
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            RetResp.bStatus = False
            RetResp.Msg = " Failed to Process get Welvinor Holding Report "
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the distinct pairs of Parameter and SrNo from CustomerTrade, read with the NOLOCK
    ''' hint, which takes no shared locks and may see uncommitted rows. DISTINCT applies to the
    ''' whole select list, so rows (A,1), (A,1) and (A,2) give two pairs, not one Parameter. The
    ''' result is the table from GetDataTable, or Nothing after an exception.
    ''' </summary>
    Public Function GetCustomerTrade(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oDBEngine As New ClassLibrary.clsADO
            ' The new DataTable is replaced by whatever GetDataTable returns, so a Nothing from
            ' that call passes straight to the caller.
            Dim dtOut As New DataTable
            Dim strMsg As String = ""
            Dim sSql As String = "select distinct(Parameter), SrNo from CustomerTrade(nolock)"

            With oDBEngine
                dtOut = .GetDataTable(sSql, ConnectionString)
            End With

            Return dtOut
        Catch ex As Exception
            ErrorLog(ex)
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            RetResp.bStatus = False
            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' Reads every Tag and Param pair from GlobalValue with the NOLOCK hint and no filter, so the
    ''' caller receives all rows. An exception yields Nothing.
    ''' </summary>
    Public Function GetParamRequest(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oDBEngine As New ClassLibrary.clsADO
            Dim dtOut As New DataTable
            Dim strMsg As String = ""
            ' ORDER BY Tag sorts the rows by Tag; rows that share a Tag come back in no fixed
            ' order.
            Dim sSql As String = "select Tag,Param from GlobalValue(nolock) Order By Tag"

            With oDBEngine
                dtOut = .GetDataTable(sSql, ConnectionString)
            End With

            Return dtOut
        Catch ex As Exception
            ErrorLog(ex)
            Dim RetResp As ClassLibrary.mdlStructure.FuncResponse = New FuncResponse
            RetResp.bStatus = False
            Return Nothing

        End Try
    End Function
End Class
