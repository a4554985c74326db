' Serves commodity risk, ageing, client-remark and Maal Phodo report data by running stored
' procedures or fixed SELECT statements through a new ClassLibrary.clsADO on each call, against
' Me.ConnectionString. Each method reads the fields it needs from a ClientPosnRequest, which is
' usually LoginID and sometimes ClientCode, Segment, ScripName, Series, Filter or Amt. It passes
' them as VarChar input parameters and fetches one DataTable. Methods typed As DataTable return
' that table or Nothing. GetRiskHeaders, GetClientRemarks and GetAgeingTradesData wrap the table
' in a FuncResponse whose bStatus is True only when rows came back, while the two Proc methods
' report success whenever the procedure ran without throwing. No object is kept between calls, and
' each Catch logs through mdlCommon.ErrorLog before returning its failure value.
Imports System.Collections.Generic
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary
Partial Public Class clsBusLogic
    Inherits clsLimit

#Region "Get Commodity MTF Report"

    ''' <summary>
    ''' Runs Proc_CommodityMTFReport for the caller's LoginID and returns the table it produces. It
    ''' follows the order used throughout this file: name the command, add its parameters, then
    ''' execute it.
    ''' </summary>
    Public Function GetCommMTFData(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            ' A fresh clsADO per call means no command text or parameters from an earlier report
            ' can leak into this one.
            Dim oClientData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtClientData, odtResult As DataTable
            odtClientData = New DataTable
            Dim strTable, strClient As String
            strTable = "" : strClient = ""
            oClientData.BuildNewSQLCommand("Proc_CommodityMTFReport")
            ' Trim sends a padded login such as " u1 " as "u1". If LoginID is Nothing, Trim throws
            ' and the Catch below turns that into a Nothing result.
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            odtResult = oClientData.GetDataTableFromSP(Me.ConnectionString)
            ' IIf evaluates both arms and yields odtResult in either case, so the caller receives
            ' the procedure's table or Nothing.
            Return IIf(Not IsNothing(odtResult), odtResult, Nothing)
        Catch ex As Exception
            ' The exception is logged and swallowed, and the FuncResponse built below is not
            ' returned. A caller therefore gets Nothing for both a failure and a procedure that
            ' produced no table, and cannot tell them apart.
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False
            stru.Msg = "Failed to Process Commodity MTF Report"
            Return Nothing
        End Try

    End Function

#End Region


#Region "Get Commodity Risk Management Report"

    ''' <summary>
    ''' Runs Proc_RiskManagement with only the trimmed LoginID and returns its table, or Nothing if
    ''' anything throws.
    ''' </summary>
    Public Function GetRiskManagement(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClientData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtClientData, odtResult As DataTable
            odtClientData = New DataTable
            Dim strTable, strClient As String
            strTable = "" : strClient = ""
            oClientData.BuildNewSQLCommand("Proc_RiskManagement")
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            odtResult = oClientData.GetDataTableFromSP(Me.ConnectionString)
            Return IIf(Not IsNothing(odtResult), odtResult, Nothing)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False
            stru.Msg = "Failed to Process Commodity MTF Report"
            Return Nothing
        End Try

    End Function

#End Region

#Region "Get MCX Scrip Details"
    ''' <summary>
    ''' Returns the MCX scrip name list from an inline query. The request argument is not read, so
    ''' every caller gets the same list.
    ''' </summary>
    Public Function GetMCXScrips(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClientData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtClientData = New DataTable
            Dim strTable, strQuery As String
            strTable = "" : strQuery = ""
            ' DISTINCT applies to the whole select list, not just Name, despite the parentheses.
            ' Because SrNo is the constant 1, the result is still one row per distinct Name. For
            ' example, three rows named A and one named B give two rows, (A,1) and (B,1). The
            ' NOLOCK hint reads without shared locks, so rows from uncommitted transactions can
            ' appear.
            strQuery = "select distinct(Name),1 SrNo from ScripMasterMCX(nolock)"
            ' GetDataTable runs plain SQL text, unlike the GetDataTableFromSP calls used for the
            ' stored procedures in this file.
            odtClientData = oClientData.GetDataTable(strQuery, ConnectionString)
            Return odtClientData
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False
            stru.Msg = "Failed to Process MCX Scrips Data"
            Return Nothing
        End Try
    End Function
#End Region

#Region "Get MCX Expiry"
    ''' <summary>
    ''' Returns the MCX expiry list as display strings. The request argument is not read.
    ''' </summary>
    Public Function GetMCXExpiry(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClientData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtClientData = New DataTable
            Dim strTable, strQuery As String
            strTable = "" : strQuery = ""
            ' Style 106 of CONVERT renders the value from dbo.ntod as day, abbreviated month and
            ' year separated by spaces, which is 11 characters and fits varchar(12). Replace then
            ' turns the spaces into hyphens, and the column keeps the alias NREXPIRY. There is no
            ' ORDER BY, so row order is whatever the server returns.
            strQuery = "select Replace(convert(varchar(12),dbo.ntod(NREXPIRY),106),' ','-')NREXPIRY,1 SrNo from MCXEXPIRY(nolock)"
            odtClientData = oClientData.GetDataTable(strQuery, ConnectionString)
            Return odtClientData
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False
            stru.Msg = "Failed to Process MCX Expiry Data"
            Return Nothing
        End Try
    End Function
#End Region

#Region "Get NCDEX Expiry"
    ''' <summary>
    ''' Returns NCDEX expiries in the same two-column shape and hyphenated date format as
    ''' GetMCXExpiry, so a caller can handle both exchanges alike. The request argument is not read.
    ''' </summary>
    Public Function GetNCDEXExpiry(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClientData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtClientData = New DataTable
            Dim strTable, strQuery As String
            strTable = "" : strQuery = ""
            strQuery = "select Replace(convert(varchar(12),dbo.ntod(NREXPIRY),106),' ','-')NREXPIRY,1 SrNo from NCDEXEXPIRY(nolock)"
            odtClientData = oClientData.GetDataTable(strQuery, ConnectionString)
            Return odtClientData
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False
            stru.Msg = "Failed to Process NCDEX Expiry Data"
            Return Nothing
        End Try
    End Function
#End Region


#Region "Add/Update Risk Mgmt Headers"

    ''' <summary>
    ''' Loads the DispName header captions ordered by SrNo and returns them in a FuncResponse.
    ''' bStatus becomes True, with the table in oRetObject, only when at least one row exists. An
    ''' empty table leaves bStatus False with Msg and oRetObject untouched.
    ''' </summary>
    Public Function GetRiskHeaders(ByVal stDtDetails As ClientPosnRequest) As FuncResponse
        Try
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False

            Dim oRiskData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtRiskHeaders As DataTable
            Dim strQuery As String
            strQuery = "select DispName from DispHeader(nolock) Order By SrNo"

            odtRiskHeaders = oRiskData.GetDataTable(strQuery, Me.ConnectionString)
            ' The table is named before the Nothing check. If GetDataTable returned Nothing, this
            ' line throws and the Catch supplies the failure response.
            odtRiskHeaders.TableName = "DispHeader"
            If (Not IsNothing(odtRiskHeaders)) Then
                If (odtRiskHeaders.Rows.Count >= 1) Then
                    stru.bStatus = True
                    stru.Msg = ""
                    stru.oRetObject = odtRiskHeaders
                Else
                End If
            Else
            End If

            Return stru
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' This failure response carries only bStatus False and no Msg, unlike GetClientRemarks
            ' and GetAgeingTradesData.
            Return New FuncResponse() With {.bStatus = False}
        End Try
    End Function

#End Region

#Region "Get Commodity Risk Observation Report Scrip list"

    ''' <summary>
    ''' Runs Proc_ApprovedScripList for the trimmed LoginID and returns the scrip list table, or
    ''' Nothing on any exception.
    ''' </summary>
    Public Function GetRiskObserv1(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClientData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtClientData, odtResult As DataTable
            odtClientData = New DataTable
            Dim strTable, strSql As String
            strTable = "" : strSql = ""
            oClientData.BuildNewSQLCommand("Proc_ApprovedScripList")
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            odtResult = oClientData.GetDataTableFromSP(Me.ConnectionString)
            Return IIf(Not IsNothing(odtResult), odtResult, Nothing)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False
            stru.Msg = "Failed to Process Risk Observation Report"
            Return Nothing
        End Try

    End Function
#End Region


#Region "Get Commodity Risk Observation Report Data"

    Public Function GetRiskObserv2(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClientData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtClientData, odtResult As DataTable
            odtClientData = New DataTable
            Dim strTable, strSql As String
            strTable = "" : strSql = ""
            oClientData.BuildNewSQLCommand("")
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            odtResult = oClientData.GetDataTableFromSP(Me.ConnectionString)
            Return IIf(Not IsNothing(odtResult), odtResult, Nothing)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False
            stru.Msg = "Failed to Process Risk Observation Report"
            Return Nothing
        End Try

    End Function
#End Region

#Region "Get Commodity Risk Observation Report Data"

    ''' <summary>
    ''' Follows the same steps and failure handling as GetRiskObserv2, returning the fetched table
    ''' or Nothing.
    ''' </summary>
    Public Function GetRiskObserv3(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClientData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtClientData, odtResult As DataTable
            odtClientData = New DataTable
            Dim strTable, strSql As String
            strTable = "" : strSql = ""
            oClientData.BuildNewSQLCommand("")
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            odtResult = oClientData.GetDataTableFromSP(Me.ConnectionString)
            Return IIf(Not IsNothing(odtResult), odtResult, Nothing)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False
            stru.Msg = "Failed to Process Risk Observation Report"
            Return Nothing
        End Try

    End Function
#End Region


#Region "Get Commodity Risk Observation Report Data"

    ''' <summary>
    ''' Follows the same steps and failure handling as GetRiskObserv2, returning the fetched table
    ''' or Nothing.
    ''' </summary>
    Public Function GetRiskObserv4(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClientData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtClientData, odtResult As DataTable
            odtClientData = New DataTable
            Dim strTable, strSql As String
            strTable = "" : strSql = ""
            oClientData.BuildNewSQLCommand("")
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            odtResult = oClientData.GetDataTableFromSP(Me.ConnectionString)
            Return IIf(Not IsNothing(odtResult), odtResult, Nothing)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False
            stru.Msg = "Failed to Process Risk Observation Report"
            Return Nothing
        End Try

    End Function
#End Region

#Region "Get NCDEX Scrip Details"
    ''' <summary>
    ''' Returns the NCDEX scrip name list in the same (Name, SrNo = 1) shape as GetMCXScrips.
    ''' DISTINCT again yields one row per name. The request argument is not read.
    ''' </summary>
    Public Function GetNCDEXScrips(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClientData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtClientData = New DataTable
            Dim strTable, strQuery As String
            strTable = "" : strQuery = ""
            strQuery = "select distinct(Name),1 SrNo from ScripMasterNCDEX(nolock)"
            odtClientData = oClientData.GetDataTable(strQuery, ConnectionString)
            Return odtClientData
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False
            stru.Msg = "Failed to Process NCDEX Scrips Data"
            Return Nothing
        End Try
    End Function
#End Region

#Region "Get Client Remarks"

    ''' <summary>
    ''' Runs Proc_DispClientRemarks for a login and client and returns the raw table.
    ''' GetClientRemarks calls the same procedure but wraps the result in a FuncResponse.
    ''' </summary>
    Public Function GetClientRemark(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClientData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtClientData, odtResult As DataTable
            odtClientData = New DataTable
            Dim strTable, strSql As String
            strTable = "" : strSql = ""
            oClientData.BuildNewSQLCommand("Proc_DispClientRemarks")
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            ' ClientCode is passed untrimmed here, while LoginID is trimmed. GetClientRemarks
            ' trims both, so the same request can send different client strings through the two
            ' methods.
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stDtDetails.ClientCode, ParameterDirection.Input)
            odtResult = oClientData.GetDataTableFromSP(Me.ConnectionString)
            Return IIf(Not IsNothing(odtResult), odtResult, Nothing)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False
            stru.Msg = "Failed to Process Client Remarks"
            Return Nothing
        End Try

    End Function

#End Region

#Region "Get Ageing Data"

    ''' <summary>
    ''' Runs Proc_NewAgeingReport with LoginID, ClientCode and Segment, each trimmed. If any of the
    ''' three is Nothing, its Trim throws and the method returns Nothing.
    ''' </summary>
    Public Function GetAgeingData(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClientData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtClientData, odtResult As DataTable
            odtClientData = New DataTable
            Dim strTable, strSql As String
            strTable = "" : strSql = ""
            oClientData.BuildNewSQLCommand("Proc_NewAgeingReport")
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stDtDetails.ClientCode.Trim(), ParameterDirection.Input)
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stDtDetails.Segment.Trim(), ParameterDirection.Input)
            odtResult = oClientData.GetDataTableFromSP(Me.ConnectionString)
            Return IIf(Not IsNothing(odtResult), odtResult, Nothing)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False
            stru.Msg = "Failed to Process Ageing Data"
            Return Nothing
        End Try

    End Function

#End Region

#Region "Get/Set Client Remarks"

    ''' <summary>
    ''' Fetches client remarks and classifies the outcome. If rows come back, bStatus is True and
    ''' the table is in oRetObject. An empty table gives bStatus False with "No Client Remarks
    ''' found". A Nothing table gives "Unable to get Client Remarks". An exception gives "Failed to
    ''' Process Client Remarks". For example, if the procedure returns zero rows, Rows.Count is 0
    ''' and the second message is used.
    ''' </summary>
    Public Function GetClientRemarks(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False

            Dim oCPOSN As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtCPOSN As DataTable
            oCPOSN.BuildNewSQLCommand("Proc_DispClientRemarks")
            oCPOSN.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            oCPOSN.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", ReqStru.ClientCode.Trim(), ParameterDirection.Input)
            odtCPOSN = oCPOSN.GetDataTableFromSP(Me.ConnectionString)

            If (Not IsNothing(odtCPOSN)) Then
                ' The check is Rows.Count >= 1, so a single row is enough for success, and callers
                ' can rely on oRetObject holding a non-empty DataTable whenever bStatus is True.
                If (odtCPOSN.Rows.Count >= 1) Then
                    stru.bStatus = True
                    stru.Msg = ""
                    stru.oRetObject = odtCPOSN
                Else
                    stru.Msg = "No Client Remarks found"
                End If
            Else
                stru.Msg = "Unable to get Client Remarks"
            End If

            Return stru
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Client Remarks"}
        End Try
    End Function

#End Region

#Region "Get Ageing Lower Grid Data"

    ''' <summary>
    ''' Fetches the ageing lower-grid trades for one client and scrip and reports the outcome in the
    ''' same three-way pattern as GetClientRemarks, with ageing-specific messages.
    ''' </summary>
    Public Function GetAgeingTradesData(ByVal ReqStru As ClientPosnRequest) As FuncResponse
        Try
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False

            Dim oCPOSN As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtCPOSN As DataTable
            oCPOSN.BuildNewSQLCommand("PROC_AgeingLowerGrid")
            oCPOSN.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", ReqStru.LoginID.Trim(), ParameterDirection.Input)
            oCPOSN.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", ReqStru.ClientCode.Trim(), ParameterDirection.Input)
            ' The request's ScripName is sent as @ScripCode, and on the next line Series is sent
            ' as @DataDt. Callers must therefore place the scrip and the date value in those two
            ' fields.
            oCPOSN.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripCode", ReqStru.ScripName.Trim(), ParameterDirection.Input)
            oCPOSN.AddParameterToSQLCommand(SqlDbType.VarChar, "@DataDt", ReqStru.Series.Trim(), ParameterDirection.Input)
            odtCPOSN = oCPOSN.GetDataTableFromSP(Me.ConnectionString)

            If (Not IsNothing(odtCPOSN)) Then
                If (odtCPOSN.Rows.Count >= 1) Then
                    stru.bStatus = True
                    stru.Msg = ""
                    stru.oRetObject = odtCPOSN
                Else
                    stru.Msg = "No Ageing Data found"
                End If
            Else
                stru.Msg = "Unable to get Ageing Data"
            End If

            Return stru
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New FuncResponse() With {.bStatus = False, .Msg = "Failed to Process Ageing Data"}
        End Try
    End Function

#End Region

#Region "Get Ageing Ledger Data"
    ''' <summary>
    ''' Runs Proc_AgeingLedgerWiseData with trimmed LoginID and ClientCode and returns the table, or
    ''' Nothing on any exception.
    ''' </summary>
    Public Function GetAgeingLedger(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClientData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtClientData, odtResult As DataTable
            odtClientData = New DataTable
            Dim strTable, strSql As String
            strTable = "" : strSql = ""
            oClientData.BuildNewSQLCommand("Proc_AgeingLedgerWiseData")
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stDtDetails.ClientCode.Trim(), ParameterDirection.Input)
            odtResult = oClientData.GetDataTableFromSP(Me.ConnectionString)
            Return IIf(Not IsNothing(odtResult), odtResult, Nothing)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False
            stru.Msg = "Failed to Process Ageing Ledger Data"
            Return Nothing
        End Try

    End Function
#End Region

#Region "Get Ageing M2M Data"
    ''' <summary>
    ''' Sends the same procedure name and parameters as GetAgeingLedger, so for equal requests the
    ''' two methods issue identical commands.
    ''' </summary>
    Public Function GetAgeingM2M(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClientData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtClientData, odtResult As DataTable
            odtClientData = New DataTable
            Dim strTable, strSql As String
            strTable = "" : strSql = ""
            oClientData.BuildNewSQLCommand("Proc_AgeingLedgerWiseData")
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stDtDetails.ClientCode.Trim(), ParameterDirection.Input)
            odtResult = oClientData.GetDataTableFromSP(Me.ConnectionString)
            Return IIf(Not IsNothing(odtResult), odtResult, Nothing)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False
            stru.Msg = "Failed to Process Ageing Ledger Data"
            Return Nothing
        End Try

    End Function
#End Region

#Region "Get Upper Grid I - Client Data"
    ''' <summary>
    ''' Runs Proc_MaalPhodoClientDataDisplay for the trimmed LoginID. The result is given the
    ''' TableName T7_Upper_, which is the name consumers see when the table is serialised or placed
    ''' in a DataSet.
    ''' </summary>
    Public Function GetMaalDtFileData(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClientData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtClientData, odtResult As DataTable
            odtClientData = New DataTable
            Dim strTable, strSql As String
            strTable = "" : strSql = ""
            oClientData.BuildNewSQLCommand("Proc_MaalPhodoClientDataDisplay")
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            odtResult = oClientData.GetDataTableFromSP(Me.ConnectionString)
            ' This runs before the Nothing test in IIf. A Nothing result therefore throws here,
            ' and the Catch returns Nothing.
            odtResult.TableName = "T7_Upper_"
            Return IIf(Not IsNothing(odtResult), odtResult, Nothing)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False
            stru.Msg = "Failed to Process Client Data"
            Return Nothing
        End Try

    End Function
#End Region

#Region "Get M2M Data"
    ''' <summary>
    ''' Runs PROC_MaalPhodoM2M with only the request's Filter, passed untrimmed. LoginID is not
    ''' sent, so the result does not vary by caller login.
    ''' </summary>
    Public Function GetMaalPhodoM2MData(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClientData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtClientData, odtResult As DataTable
            odtClientData = New DataTable
            Dim strTable, strSql As String
            strTable = "" : strSql = ""
            oClientData.BuildNewSQLCommand("PROC_MaalPhodoM2M")
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", stDtDetails.Filter, ParameterDirection.Input)
            odtResult = oClientData.GetDataTableFromSP(Me.ConnectionString)
            Return IIf(Not IsNothing(odtResult), odtResult, Nothing)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False
            stru.Msg = "Failed to Process M2M Data"
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Runs PROC_MaalPhodoM2M1 with no parameters. The request argument is ignored, and every call
    ''' asks the procedure for the same data.
    ''' </summary>
    Public Function GetMaalPhodoM2M1Data(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim oClientData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtClientData, odtResult As DataTable
            odtClientData = New DataTable
            Dim strTable, strSql As String
            strTable = "" : strSql = ""
            oClientData.BuildNewSQLCommand("PROC_MaalPhodoM2M1")
            odtResult = oClientData.GetDataTableFromSP(Me.ConnectionString)
            Return IIf(Not IsNothing(odtResult), odtResult, Nothing)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Dim stru As FuncResponse = New FuncResponse()
            stru.bStatus = False
            stru.Msg = "Failed to Process M2M Data"
            Return Nothing
        End Try
    End Function
#End Region

#Region "Get Proc 1 Data"
    ''' <summary>
    ''' Runs Proc_MaalPhodoClientData with the trimmed LoginID and Amt and discards the returned
    ''' table. bStatus True only means the call completed without an exception, not that any rows
    ''' were produced.
    ''' </summary>
    Public Function GetMaalProc1Data(ByVal stDtDetails As ClientPosnRequest) As FuncResponse
        Try
            Dim oClientData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtClientData = New DataTable
            Dim strTable, strSql As String
            strTable = "" : strSql = ""
            oClientData.BuildNewSQLCommand("Proc_MaalPhodoClientData")
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            ' Amt is declared as a VarChar parameter, so the value in the request is handed to the
            ' procedure as text.
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@Amt", stDtDetails.Amt, ParameterDirection.Input)
            odtClientData = oClientData.GetDataTableFromSP(Me.ConnectionString)
            Return New FuncResponse() With {.bStatus = True, .Msg = ""}
        Catch ex As Exception
            ' After logging, control leaves the Catch and reaches End Function without a Return.
            ' The function therefore yields the default value of FuncResponse instead of an
            ' explicit failure response.
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function
#End Region

#Region "Get Proc 2 Data"
    ''' <summary>
    ''' Runs Proc_MaalPhodo_Process_T7 for the trimmed LoginID and ignores its table. It reports
    ''' success whenever the call does not throw.
    ''' </summary>
    Public Function GetMaalProc2Data(ByVal stDtDetails As ClientPosnRequest) As FuncResponse
        Try
            Dim oClientData As ClassLibrary.clsADO = New ClassLibrary.clsADO()
            Dim odtClientData = New DataTable
            Dim strTable, strSql As String
            strTable = "" : strSql = ""
            oClientData.BuildNewSQLCommand("Proc_MaalPhodo_Process_T7")
            oClientData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            odtClientData = oClientData.GetDataTableFromSP(Me.ConnectionString)
            Return New FuncResponse() With {.bStatus = True, .Msg = ""}
        Catch ex As Exception
            ' As in GetMaalProc1Data, execution falls through to End Function after logging, and
            ' the result is the default FuncResponse value.
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function
#End Region


End Class
