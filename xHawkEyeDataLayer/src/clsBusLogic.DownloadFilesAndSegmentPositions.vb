' Reads per-login and per-client report and position data for the business layer. Each request
' runs a SQL stored procedure through clsADO against Me.ConnectionString. Every method follows the
' same sequence on a new clsADO: name the procedure with BuildNewSQLCommand, add its input
' parameters, then fetch a DataTable with GetDataTableFromSP. The two file-download methods run
' four procedures in turn and gather the results into one DataSet under fixed table names, while
' the report methods return a bare DataTable or Nothing. The position and summary methods wrap the
' outcome in a FuncResponse whose bStatus, Msg and oRetObject tell a caller whether rows came
' back, no rows came back, no table came back, or an exception was logged.
Imports ClassLibrary
Imports ClassLibrary.clsADO
Imports ClassLibrary.mdlCommon
Imports xHawkEyeDataLayer.clsDataLayer
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlStructure

Partial Public Class clsBusLogic
    Inherits clsLimit

    ''' <summary>
    ''' Builds a four-table DataSet for one LoginID from Proc_MTMClientI to IV, in that order,
    ''' naming the tables BSEFORMAT, NSECash, NFOtest and BasketOrder. Callers look tables up by
    ''' these names, so renaming one changes what they find. If any step throws, the exception is
    ''' logged and the function ends without a Return. In Visual Basic that yields Nothing, so no
    ''' partial DataSet is handed back.
    ''' </summary>
    Public Function getDownldMTMFileData(ByVal stDTDetails As ClientPosnRequest) As DataSet
        Try
            Dim objADO As New clsADO
            Dim objMTMData As New System.Data.DataSet
            Dim dtMTM1, dtMTM2, dtMTM3, dtMTM4 As DataTable
            ' The same clsADO runs all four procedures. Each block starts a new command before
            ' adding its @LoginID, so each parameter goes onto the command just built. LoginID is
            ' not trimmed here, unlike in the report methods below.
            objADO.BuildNewSQLCommand("Proc_MTMClientI")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDTDetails.LoginID, ParameterDirection.Input)
            dtMTM1 = objADO.GetDataTableFromSP(Me.ConnectionString)
            ' Setting TableName on a Nothing result throws a NullReferenceException, which lands
            ' in the Catch. A missing table from any procedure therefore fails the whole call
            ' rather than producing a DataSet with a gap.
            dtMTM1.TableName = "BSEFORMAT"

            objADO.BuildNewSQLCommand("Proc_MTMClientII")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDTDetails.LoginID, ParameterDirection.Input)
            dtMTM2 = objADO.GetDataTableFromSP(Me.ConnectionString)
            dtMTM2.TableName = "NSECash"

            objADO.BuildNewSQLCommand("Proc_MTMClientIII")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDTDetails.LoginID, ParameterDirection.Input)
            dtMTM3 = objADO.GetDataTableFromSP(Me.ConnectionString)
            dtMTM3.TableName = "NFOtest"

            objADO.BuildNewSQLCommand("Proc_MTMClientIV")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDTDetails.LoginID, ParameterDirection.Input)
            dtMTM4 = objADO.GetDataTableFromSP(Me.ConnectionString)
            dtMTM4.TableName = "BasketOrder"

            objMTMData.Tables.Add(dtMTM1)
            objMTMData.Tables.Add(dtMTM2)
            objMTMData.Tables.Add(dtMTM3)
            objMTMData.Tables.Add(dtMTM4)
            If Not IsNothing(objMTMData) Then
                Return objMTMData
            Else
                Return Nothing
            End If

        Catch ex As System.Exception
            Dim fnResp As New ClassLibrary.mdlStructure.FuncResponse
            fnResp.bStatus = False
            fnResp.Msg = "Failed to Process Data for MTM Files"
            ' After logging, execution leaves the Catch and reaches End Function with no value
            ' set, so the caller receives Nothing.
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Same shape as getDownldMTMFileData but fed by Proc_ReverseClientI to IV. The four tables get
    ''' the same four names, so a caller can read either DataSet with the same table-name lookups.
    ''' </summary>
    Public Function getDownldReverseFileData(ByVal stDTDetails As ClientPosnRequest) As DataSet
        Try
            Dim objADO As New clsADO
            Dim objRevData As New System.Data.DataSet
            Dim dtRev1, dtRev2, dtRev3, dtRev4 As DataTable
            objADO.BuildNewSQLCommand("Proc_ReverseClientI")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDTDetails.LoginID, ParameterDirection.Input)
            dtRev1 = objADO.GetDataTableFromSP(Me.ConnectionString)
            dtRev1.TableName = "BSEFORMAT"

            objADO.BuildNewSQLCommand("Proc_ReverseClientII")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDTDetails.LoginID, ParameterDirection.Input)
            dtRev2 = objADO.GetDataTableFromSP(Me.ConnectionString)
            dtRev2.TableName = "NSECash"

            objADO.BuildNewSQLCommand("Proc_ReverseClientIII")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDTDetails.LoginID, ParameterDirection.Input)
            dtRev3 = objADO.GetDataTableFromSP(Me.ConnectionString)
            dtRev3.TableName = "NFOtest"

            objADO.BuildNewSQLCommand("Proc_ReverseClientIV")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDTDetails.LoginID, ParameterDirection.Input)
            dtRev4 = objADO.GetDataTableFromSP(Me.ConnectionString)
            dtRev4.TableName = "BasketOrder"

            ' All four procedures must succeed before anything is added. A failure on the third,
            ' for example, discards the first two tables and returns Nothing through the Catch.
            objRevData.Tables.Add(dtRev1)
            objRevData.Tables.Add(dtRev2)
            objRevData.Tables.Add(dtRev3)
            objRevData.Tables.Add(dtRev4)
            If Not IsNothing(objRevData) Then
                Return objRevData
            Else
                Return Nothing
            End If

        Catch ex As System.Exception
            Dim fnResp As New ClassLibrary.mdlStructure.FuncResponse
            fnResp.bStatus = False
            fnResp.Msg = "Failed to Process Data for Reverse Files"
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the table from the client analysis procedure for one login and client code, or
    ''' Nothing on any failure. Exceptions here are passed to ErrorLog, so this method writes a
    ''' log entry when it fails.
    ''' </summary>
    Public Function getMaalClientAnalysisData(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim obj As New clsADO
            Dim dtPositions, dtMessage As DataTable
            dtPositions = New DataTable
            Dim sclntCode, strMessage As String
            sclntCode = ""
            strMessage = ""

            obj.BuildNewSQLCommand("Proc_MaalPhodoClientDataAnalysisVal1")
            ' Both inputs are trimmed, so " ABC " and "ABC" select the same rows. A Nothing
            ' LoginID or ClientCode makes Trim throw, which is logged and yields Nothing.
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stDtDetails.ClientCode.Trim(), ParameterDirection.Input)
            ' The table is returned as the procedure produced it. Zero rows is a normal result
            ' here, unlike in the FuncResponse methods, so callers check Rows.Count themselves.
            dtMessage = obj.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dtMessage) Then
                Return dtMessage
            Else
                Return Nothing
            End If

        Catch ex As System.Exception
            Dim fnResp As New ClassLibrary.mdlStructure.FuncResponse
            fnResp.bStatus = False
            fnResp.Msg = "Failed to Process Client Analysis Data"
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the unpledge report for one login. No client code is sent, so the rows are scoped
    ''' only by the login and the four numeric inputs. Returns Nothing on any failure, after
    ''' logging.
    ''' </summary>
    Public Function getUnPledgeReportI(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim obj As New clsADO
            Dim dtPositions, dtMessage As DataTable
            dtPositions = New DataTable
            Dim sclntCode, strMessage As String
            sclntCode = ""
            strMessage = ""
            obj.BuildNewSQLCommand("Proc_UnPledgeReportI")
            ' Only LoginID is trimmed. Amt, percent, Filter and Filter1 are passed unchanged and
            ' typed as SqlDbType.Int for @MaxAmt, @Perc, @Filter and @Filter1.
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim(), ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.Int, "@MaxAmt", stDtDetails.Amt, ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.Int, "@Perc", stDtDetails.percent, ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", stDtDetails.Filter, ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.Int, "@Filter1", stDtDetails.Filter1, ParameterDirection.Input)
            ' An empty table is returned as is. Nothing comes back either when GetDataTableFromSP
            ' gives Nothing or after an exception is logged.
            dtMessage = obj.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dtMessage) Then
                Return dtMessage
            Else
                Return Nothing
            End If

        Catch ex As System.Exception
            Dim fnResp As New ClassLibrary.mdlStructure.FuncResponse
            fnResp.bStatus = False
            fnResp.Msg = "Failed to Process UnPledgeReport I Report"
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Detail rows for one client code under the given Filter. LoginID is not sent. Returns Nothing
    ''' on any failure, after logging.
    ''' </summary>
    Public Function getUnPledgeReportIDetails(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim obj As New clsADO
            Dim dtPositions, dtMessage As DataTable
            dtPositions = New DataTable
            Dim sclntCode, strMessage As String
            sclntCode = ""
            strMessage = ""

            obj.BuildNewSQLCommand("Proc_UnPledgeReportIDetails")
            ' ClientCode is trimmed while Filter goes through unchanged; together they are the
            ' only inputs that select the detail rows.
            obj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stDtDetails.ClientCode.Trim(), ParameterDirection.Input)
            obj.AddParameterToSQLCommand(SqlDbType.Int, "@Filter", stDtDetails.Filter, ParameterDirection.Input)
            dtMessage = obj.GetDataTableFromSP(Me.ConnectionString)

            If Not IsNothing(dtMessage) Then
                Return dtMessage
            Else
                Return Nothing
            End If

        Catch ex As System.Exception
            Dim fnResp As New ClassLibrary.mdlStructure.FuncResponse
            fnResp.bStatus = False
            fnResp.Msg = "Failed to Process UnPledgeReport I Report"
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fetches the DGCX client summary from proc_DGCXSUMMARYDETAILS. Unlike the position methods
    ''' below, oRetObject holds the DataTable itself rather than an stClientDetails wrapper, so a
    ''' caller casts it straight to DataTable. sExchange is declared before the Try so the Catch can
    ''' build its message from it.
    ''' </summary>
    Public Function getDGCXDETAILS(ByVal pClientCode As String, ByVal pLoginID As String) As FuncResponse
        Dim sExchange As String = "DGCX"
        Try
            Dim fnResp As New FuncResponse
            Dim objADO As New clsADO
            ' bStatus starts False and is set True only on the path that has rows, so every other
            ' exit reports failure.
            fnResp.bStatus = False
            Dim varSPName As String
            Dim dtClientData As DataTable
            varSPName = ""
            varSPName = "proc_DGCXSUMMARYDETAILS"
            objADO.BuildNewSQLCommand(varSPName)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", pClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim(), ParameterDirection.Input)
            dtClientData = objADO.GetDataTableFromSP(Me.ConnectionString)
            If (Not IsNothing(dtClientData)) Then
                ' Msg tells three outcomes apart. One or more rows gives bStatus True and an empty
                ' Msg. Zero rows gives "No DGCX Client Summary found". A Nothing table gives
                ' "Unable to get DGCX Client Summary".
                If (dtClientData.Rows.Count >= 1) Then
                    fnResp.bStatus = True
                    fnResp.Msg = ""
                    fnResp.oRetObject = dtClientData
                Else
                    fnResp.Msg = "No " & sExchange.Trim() & " Client Summary found"
                End If
            Else
                fnResp.Msg = "Unable to get " & sExchange.Trim() & " Client Summary"
            End If
            Return fnResp
        Catch ex As System.Exception
            ' Exceptions, such as Trim on a Nothing pClientCode, are logged and turned into a
            ' failed FuncResponse, so this method returns a response object on every path instead
            ' of throwing.
            ErrorLog(ex)
            Dim objResp As New FuncResponse
            objResp.bStatus = False
            objResp.Msg = "Failed to Process " & sExchange.Trim() & " Client Summary"
            Return objResp
        End Try
    End Function


    ''' <summary>
    ''' Reads one client's currency positions for a segment through the procedure named by
    ''' g_SP_Name_Proc_RTCurr. The rows go into the dtClientData field of an stClientDetails value,
    ''' and that value becomes oRetObject. Callers therefore cast oRetObject to stClientDetails and
    ''' read dtClientData.
    ''' </summary>
    Public Function getRTCurr(ByVal pClientCode As String, ByVal pLoginID As String, ByVal pSegment As String, ByVal IsBOD As Boolean) As FuncResponse

        Try
            Dim objADO As New clsADO
            Dim objResp As New FuncResponse
            objResp.bStatus = False
            Dim varSPName As String
            Dim dtClientData As DataTable
            Dim stData As stClientDetails

            varSPName = g_SP_Name_Proc_RTCurr
            objADO.BuildNewSQLCommand(varSPName)
            ' Three trimmed inputs are sent: ClientCode, Segment and LoginID. A Nothing value in
            ' any of them throws on Trim and ends in the Catch.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", pClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", pSegment.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim(), ParameterDirection.Input)
            dtClientData = objADO.GetDataTableFromSP(Me.ConnectionString)
            If (Not IsNothing(dtClientData)) Then
                ' An empty result and a missing table produce different Msg text, with bStatus
                ' False in both, so callers can tell "nothing to show" from "no table returned".
                If (dtClientData.Rows.Count >= 1) Then
                    objResp.bStatus = True
                    objResp.Msg = ""
                    ' stData is filled only on this branch; on the other branches oRetObject is
                    ' left unset.
                    stData.dtClientData = dtClientData
                    objResp.oRetObject = stData
                Else
                    objResp.Msg = " Client Position Currency Not found "
                End If
            Else
                objResp.Msg = " Unable to get Client Position Currency Details."
            End If
            objADO = Nothing
            Return objResp

        Catch ex As System.Exception
            ErrorLog(ex)
            Dim objResp As New FuncResponse
            objResp.bStatus = False
            objResp.Msg = " Failed to Process get Client Position Currency details."
            Return objResp
        End Try
    End Function

    ''' <summary>
    ''' Same flow as getRTCurr, but it runs the procedure named by g_SP_Name_Proc_RTComm and uses
    ''' commodity wording in Msg. The result is again wrapped in stClientDetails.
    ''' </summary>
    Public Function getRTComm(ByVal pClientCode As String, ByVal pLoginID As String, ByVal pSegment As String, ByVal IsBOD As Boolean) As FuncResponse

        Try
            Dim objADO As New clsADO
            Dim objResp As New FuncResponse
            objResp.bStatus = False
            Dim varSPName As String
            Dim dtClientData As DataTable
            Dim stData As stClientDetails

            varSPName = g_SP_Name_Proc_RTComm
            objADO.BuildNewSQLCommand(varSPName)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", pClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", pSegment.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim(), ParameterDirection.Input)
            dtClientData = objADO.GetDataTableFromSP(Me.ConnectionString)
            If (Not IsNothing(dtClientData)) Then
                If (dtClientData.Rows.Count >= 1) Then
                    objResp.bStatus = True
                    objResp.Msg = ""
                    stData.dtClientData = dtClientData
                    objResp.oRetObject = stData
                Else
                    objResp.Msg = " Client Position commodity Not found "
                End If
            Else
                objResp.Msg = " Unable to get Client Position commodity Details."
            End If
            objADO = Nothing
            Return objResp

        Catch ex As System.Exception
            ErrorLog(ex)
            Dim objResp As New FuncResponse
            objResp.bStatus = False
            objResp.Msg = " Failed to Process get Client Position commodity details."
            Return objResp
        End Try
    End Function


    ''' <summary>
    ''' Reads client positions with a procedure picked by IsBOD. True runs the one named by
    ''' g_SP_Name_Proc_ClientPositionBodMCXSXCF; False runs g_SP_Proc_ClientPositionIntCF. Both
    ''' receive the same ClientCode, Segment and LoginID inputs, so the two procedures must accept
    ''' the same parameter names.
    ''' </summary>
    Public Function getClientPositionCFMCXSX(ByVal pClientCode As String, ByVal pLoginID As String, ByVal pSegment As String, ByVal IsBOD As Boolean) As FuncResponse

        Try
            Dim objADO As New clsADO
            Dim objResp As New FuncResponse
            objResp.bStatus = False
            Dim varSPName As String
            Dim dtClientData As DataTable
            Dim stData As stClientDetails

            ' A call with IsBOD = False, for example, takes the Int procedure. One of the two
            ' branches always assigns varSPName before BuildNewSQLCommand uses it.
            If (IsBOD = True) Then
                varSPName = g_SP_Name_Proc_ClientPositionBodMCXSXCF
            Else
                varSPName = g_SP_Proc_ClientPositionIntCF
            End If
            objADO.BuildNewSQLCommand(varSPName)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", pClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", pSegment.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim(), ParameterDirection.Input)
            dtClientData = objADO.GetDataTableFromSP(Me.ConnectionString)
            If (Not IsNothing(dtClientData)) Then
                If (dtClientData.Rows.Count >= 1) Then
                    objResp.bStatus = True
                    objResp.Msg = ""
                    stData.dtClientData = dtClientData
                    objResp.oRetObject = stData
                Else
                    objResp.Msg = " Client Position Not found "
                End If
            Else
                objResp.Msg = " Unable to get Client Position Details."
            End If
            objADO = Nothing
            Return objResp

        Catch ex As System.Exception
            ErrorLog(ex)
            Dim objResp As New FuncResponse
            objResp.bStatus = False
            objResp.Msg = " Failed to Process get Client Position details."
            Return objResp
        End Try
    End Function

    ''' <summary>
    ''' Reads MCX commodity positions through g_SP_Name_Proc_ClientPositionMCXComm. Only ClientCode
    ''' and LoginID are sent to the procedure. The outcome follows the same bStatus, Msg and
    ''' stClientDetails pattern as the methods above.
    ''' </summary>
    Public Function getClientPositionMCXComm(ByVal pClientCode As String, ByVal pLoginID As String, ByVal pSegment As String, ByVal IsBOD As Boolean) As FuncResponse

        Try
            Dim objADO As New clsADO
            Dim objResp As New FuncResponse
            objResp.bStatus = False
            Dim varSPName As String
            Dim dtClientData As DataTable
            Dim stData As stClientDetails

            varSPName = g_SP_Name_Proc_ClientPositionMCXComm
            objADO.BuildNewSQLCommand(varSPName)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", pClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim(), ParameterDirection.Input)
            dtClientData = objADO.GetDataTableFromSP(Me.ConnectionString)
            If (Not IsNothing(dtClientData)) Then
                If (dtClientData.Rows.Count >= 1) Then
                    objResp.bStatus = True
                    objResp.Msg = ""
                    stData.dtClientData = dtClientData
                    objResp.oRetObject = stData
                Else
                    objResp.Msg = " Client Position Not found "
                End If
            Else
                objResp.Msg = " Unable to get Client Position Details."
            End If
            objADO = Nothing
            Return objResp

        Catch ex As System.Exception
            ErrorLog(ex)
            Dim objResp As New FuncResponse
            objResp.bStatus = False
            objResp.Msg = " Failed to Process get Client Position details."
            Return objResp
        End Try
    End Function

    ''' <summary>
    ''' Same as getClientPositionMCXComm but runs g_SP_Name_Proc_ClientPositionNCDEXComm. Again only
    ''' ClientCode and LoginID reach the procedure. The response messages are identical to the MCX
    ''' ones, so Msg alone does not show which exchange was queried.
    ''' </summary>
    Public Function getClientPositionNCDEXComm(ByVal pClientCode As String, ByVal pLoginID As String, ByVal pSegment As String, ByVal IsBOD As Boolean) As FuncResponse

        Try
            Dim objADO As New clsADO
            Dim objResp As New FuncResponse
            objResp.bStatus = False
            Dim varSPName As String
            Dim dtClientData As DataTable
            Dim stData As stClientDetails

            varSPName = g_SP_Name_Proc_ClientPositionNCDEXComm
            objADO.BuildNewSQLCommand(varSPName)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", pClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim(), ParameterDirection.Input)
            dtClientData = objADO.GetDataTableFromSP(Me.ConnectionString)
            If (Not IsNothing(dtClientData)) Then
                If (dtClientData.Rows.Count >= 1) Then
                    objResp.bStatus = True
                    objResp.Msg = ""
                    stData.dtClientData = dtClientData
                    objResp.oRetObject = stData
                Else
                    objResp.Msg = " Client Position Not found "
                End If
            Else
                objResp.Msg = " Unable to get Client Position Details."
            End If
            objADO = Nothing
            Return objResp

        Catch ex As System.Exception
            ErrorLog(ex)
            Dim objResp As New FuncResponse
            objResp.bStatus = False
            objResp.Msg = " Failed to Process get Client Position details."
            Return objResp
        End Try
    End Function

    ''' <summary>
    ''' Reads MCX currency positions through g_SP_Proc_MCXCurrencyClientPosnBod with trimmed
    ''' ClientCode and LoginID. On success the rows come back wrapped in stClientDetails; otherwise
    ''' the result is a failed FuncResponse with a Msg.
    ''' </summary>
    Public Function getClientPositionMCXCUrr(ByVal pClientCode As String, ByVal pLoginID As String) As FuncResponse

        Try
            Dim objADO As New clsADO
            Dim objResp As New FuncResponse
            objResp.bStatus = False
            Dim dtClientData As DataTable
            Dim stData As stClientDetails

            objADO.BuildNewSQLCommand(g_SP_Proc_MCXCurrencyClientPosnBod)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", pClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim(), ParameterDirection.Input)
            dtClientData = objADO.GetDataTableFromSP(Me.ConnectionString)
            If (Not IsNothing(dtClientData)) Then
                If (dtClientData.Rows.Count >= 1) Then
                    objResp.bStatus = True
                    objResp.Msg = ""
                    stData.dtClientData = dtClientData
                    objResp.oRetObject = stData
                Else
                    objResp.Msg = " Client Position Not found "
                End If
            Else
                objResp.Msg = " Unable to get Client Position Details."
            End If
            objADO = Nothing
            Return objResp

        Catch ex As System.Exception
            ErrorLog(ex)
            Dim objResp As New FuncResponse
            objResp.bStatus = False
            objResp.Msg = " Failed to Process get Client Position details."
            Return objResp
        End Try
    End Function

    ''' <summary>
    ''' Counterpart of getClientPositionMCXCUrr that runs g_SP_Proc_CUClientPosnBod. Inputs,
    ''' outcomes and messages are the same; only the procedure differs.
    ''' </summary>
    Public Function getClientPositionNSECUrr(ByVal pClientCode As String, ByVal pLoginID As String) As FuncResponse

        Try
            Dim objADO As New clsADO
            Dim objResp As New FuncResponse
            objResp.bStatus = False
            Dim dtClientData As DataTable
            Dim stData As stClientDetails

            objADO.BuildNewSQLCommand(g_SP_Proc_CUClientPosnBod)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", pClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim(), ParameterDirection.Input)
            dtClientData = objADO.GetDataTableFromSP(Me.ConnectionString)
            If (Not IsNothing(dtClientData)) Then
                If (dtClientData.Rows.Count >= 1) Then
                    objResp.bStatus = True
                    objResp.Msg = ""
                    stData.dtClientData = dtClientData
                    objResp.oRetObject = stData
                Else
                    objResp.Msg = " Client Position Not found "
                End If
            Else
                objResp.Msg = " Unable to get Client Position Details."
            End If
            objADO = Nothing
            Return objResp

        Catch ex As System.Exception
            ErrorLog(ex)
            Dim objResp As New FuncResponse
            objResp.bStatus = False
            objResp.Msg = " Failed to Process get Client Position details."
            Return objResp
        End Try
    End Function

    ''' <summary>
    ''' Runs Proc_CUBSECurrClientPosnBod, named inline rather than through a global. Its
    ''' empty-result and missing-table messages refer to a BSE-SX M2M Summary, while the Catch
    ''' message keeps the generic client position wording.
    ''' </summary>
    Public Function getClientPositionBSECUrr(ByVal pClientCode As String, ByVal pLoginID As String) As FuncResponse

        Try
            Dim objADO As New clsADO
            Dim objResp As New FuncResponse
            objResp.bStatus = False
            Dim dtClientData As DataTable
            Dim stData As stClientDetails

            objADO.BuildNewSQLCommand("Proc_CUBSECurrClientPosnBod")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", pClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim(), ParameterDirection.Input)
            dtClientData = objADO.GetDataTableFromSP(Me.ConnectionString)
            If (Not IsNothing(dtClientData)) Then
                If (dtClientData.Rows.Count >= 1) Then
                    objResp.bStatus = True
                    objResp.Msg = ""
                    stData.dtClientData = dtClientData
                    objResp.oRetObject = stData
                Else
                    objResp.Msg = "BSE-SX M2M Summary Not found "
                End If
            Else
                objResp.Msg = " Unable to get BSE-SX M2M Summary Details."
            End If
            objADO = Nothing
            Return objResp

        Catch ex As System.Exception
            ErrorLog(ex)
            Dim objResp As New FuncResponse
            objResp.bStatus = False
            objResp.Msg = " Failed to Process get Client Position details."
            Return objResp
        End Try
    End Function

    ''' <summary>
    ''' Takes a ClientPosnRequest instead of separate strings and reads positions through
    ''' g_SP_Proc_ClientPositionBodBseNse. Only the ClientCode and LoginID fields are used, both
    ''' trimmed.
    ''' </summary>
    Public Function getClientPositionII(ByVal stClntReq As ClientPosnRequest) As FuncResponse
        Try

            Dim objADO As New clsADO
            Dim objResp As New FuncResponse
            objResp.bStatus = False
            Dim dtClientData As DataTable
            Dim stData As stClientDetails

            objADO.BuildNewSQLCommand(g_SP_Proc_ClientPositionBodBseNse)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClntReq.ClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClntReq.LoginID.Trim(), ParameterDirection.Input)
            dtClientData = objADO.GetDataTableFromSP(Me.ConnectionString)
            If (Not IsNothing(dtClientData)) Then
                If (dtClientData.Rows.Count >= 1) Then
                    objResp.bStatus = True
                    objResp.Msg = ""
                    stData.dtClientData = dtClientData
                    objResp.oRetObject = stData
                Else
                    objResp.Msg = " Client Position not found "
                End If
            Else
                ' The missing-table message names Client Position II, unlike the empty-result
                ' message, so a reader of Msg can tell which of the two failures occurred.
                objResp.Msg = " Unable to get Client Position II Details."
            End If
            objADO = Nothing
            Return objResp

        Catch ex As System.Exception
            ' As elsewhere, the exception is logged and turned into a failed response. oRetObject
            ' stays unset, so callers test bStatus before reading it.
            ErrorLog(ex)
            Dim objResp As New FuncResponse
            objResp.bStatus = False
            objResp.Msg = " Failed to Process get Client Position details."
            Return objResp
        End Try
    End Function


End Class
