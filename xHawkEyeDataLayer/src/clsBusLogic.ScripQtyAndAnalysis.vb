' Fetches client, scrip and terminal position data by running one SQL Server stored procedure per
' call and packing the result into a FuncResponse. Each public function creates its own clsADO and
' calls it in a fixed order: BuildNewSQLCommand with the procedure name, then
' AddParameterToSQLCommand for each input, then GetDataTableFromSP against the instance's
' ConnectionString. A reply succeeds only when a non-null table with at least one row comes back,
' and a null table gets a different message from an empty one. Any exception goes to ErrorLog and
' becomes a failed response instead of propagating. Callers must know which shape oRetObject
' takes, because some functions wrap the table in an stClientDetails and the others return the
' DataTable itself.
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.mdlStructures
Imports System.Data.SqlClient
Imports xHawkEyeStructures


Partial Public Class clsBusLogic
    Inherits clsLimit


#Region "Client Position Tree"
    ''' <summary>
    ''' Runs the client BOD position tree procedure for one client code and, on success, returns the
    ''' rows wrapped in stClientDetails.dtClientData rather than as a bare table. If pClientCode is
    ''' Nothing, Trim throws, and the Catch turns that into the generic failure response.
    ''' </summary>
    Public Function getCombinedClPosnBOD(ByVal pClientCode As String) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim dtDetails As DataTable
            Dim objADO As ClassLibrary.clsADO
            Dim stFunRes As ClassLibrary.mdlStructure.FuncResponse
            stFunRes = New ClassLibrary.mdlStructure.FuncResponse
            objADO = New ClassLibrary.clsADO
            Dim stClientData As xHawkEyeStructures.mdlStructures.stClientDetails
            stClientData = New xHawkEyeStructures.mdlStructures.stClientDetails

            Dim strSPName As String = g_SP_Name_Proc_ClientPositionBODTree
            objADO.BuildNewSQLCommand(strSPName)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", pClientCode.Trim(), ParameterDirection.Input)
            ' The procedure runs against this instance's ConnectionString. Each call creates its
            ' own clsADO, so calls share nothing except that string.
            dtDetails = objADO.GetDataTableFromSP(Me.ConnectionString)
            ' Status starts False so that both the null-table and empty-table branches report
            ' failure without setting it again. Only the non-empty branch sets it to True.
            stFunRes.bStatus = False
            ' The two failure cases stay apart: Nothing from GetDataTableFromSP means no table was
            ' produced, while zero rows means the procedure ran but returned no position.
            If IsNothing(dtDetails) = False Then
                If dtDetails.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stClientData.dtClientData = dtDetails
                    ' oRetObject holds the stClientDetails, not the DataTable, so callers must
                    ' cast to stClientDetails and read dtClientData.
                    stFunRes.oRetObject = stClientData
                Else
                    stFunRes.Msg = " Client Position Not found "
                End If
            Else
                stFunRes.Msg = " Unable to get Client Position details."
            End If
            Return stFunRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Position details."}
        End Try

    End Function


    ''' <summary>
    ''' Returns scrip-wise quantity rows as a bare DataTable in oRetObject, not wrapped in
    ''' stClientDetails. The procedure depends on the trimmed segment, but the same three inputs are
    ''' sent to either one.
    ''' </summary>
    Public Function GetCashScripQty(ByVal stScripReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim dtDetails As DataTable
        Dim objADO As ClassLibrary.clsADO
        Dim stFunRes As ClassLibrary.mdlStructure.FuncResponse
        Dim strSPName As String

        Try
            stFunRes = New ClassLibrary.mdlStructure.FuncResponse
            ' strSPName starts empty but is always replaced by the If below before
            ' BuildNewSQLCommand runs.
            strSPName = ""
            objADO = New ClassLibrary.clsADO




            ' Segment "C" goes to the IntScripWiseQty procedure. Any other value, including an
            ' empty string after trimming, goes to the IntScripWiseQtyNSEBSE procedure.
            If stScripReq.Segment.Trim = "C" Then
                strSPName = g_SP_PROC_IntScripWiseQty
            Else
                strSPName = g_SP_PROC_IntScripWiseQtyNSEBSE
            End If

            objADO.BuildNewSQLCommand(strSPName)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stScripReq.Segment.Trim(), ParameterDirection.Input)
            ' The value sent as @ScripCode comes from the request's ClientCode field, so that
            ' field must carry the scrip code for this call.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripCode", stScripReq.ClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim(), ParameterDirection.Input)

            dtDetails = objADO.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            If IsNothing(dtDetails) = False Then
                If dtDetails.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    ' Here oRetObject is the DataTable itself, so casting it to stClientDetails,
                    ' as callers of getCombinedClPosnBOD do, would fail.
                    stFunRes.oRetObject = dtDetails
                Else
                    stFunRes.bStatus = False
                    stFunRes.Msg = " No Scrip Data Not found "
                End If
            Else
                stFunRes.Msg = " Unable to get Scrip Wise Qty details."
            End If
            Return stFunRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Scrip Wise Quantity details."}
        End Try
    End Function

    ''' <summary>
    ''' Follows the same flow and return shape as GetCashScripQty. Only non-"C" segments differ, and
    ''' they go to the ScripAnalysis procedure instead. Its messages reuse the scrip-wise quantity
    ''' wording, so a caller cannot tell the two functions apart by Msg.
    ''' </summary>
    Public Function GetScripAnalysis(ByVal stScripReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim dtDetails As DataTable
        Dim objADO As ClassLibrary.clsADO
        Dim stFunRes As ClassLibrary.mdlStructure.FuncResponse
        Dim strSPName As String

        Try
            stFunRes = New ClassLibrary.mdlStructure.FuncResponse
            strSPName = ""
            objADO = New ClassLibrary.clsADO




            ' For "C" this calls the same procedure with the same parameters as GetCashScripQty,
            ' so both functions return the same table for such a request.
            If stScripReq.Segment.Trim = "C" Then
                strSPName = g_SP_PROC_IntScripWiseQty
            Else
                strSPName = g_SP_PROC_ScripAnalysis
            End If

            objADO.BuildNewSQLCommand(strSPName)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stScripReq.Segment.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripCode", stScripReq.ClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim(), ParameterDirection.Input)

            dtDetails = objADO.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            If IsNothing(dtDetails) = False Then
                If dtDetails.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stFunRes.oRetObject = dtDetails
                Else
                    stFunRes.bStatus = False
                    stFunRes.Msg = " No Scrip Data Not found "
                End If
            Else
                stFunRes.Msg = " Unable to get Scrip Wise Qty details."
            End If
            Return stFunRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Scrip Wise Quantity details."}
        End Try
    End Function

    Public Function GetScripAnalysisDetail(ByVal stScripReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim dtDetails As DataTable
            Dim objADO As ClassLibrary.clsADO
            Dim stFunRes As ClassLibrary.mdlStructure.FuncResponse
            stFunRes = New ClassLibrary.mdlStructure.FuncResponse
            Dim stClientData As xHawkEyeStructures.mdlStructures.stClientDetails
            stClientData = New xHawkEyeStructures.mdlStructures.stClientDetails
            Dim strSPName As String = ""
            objADO = New ClassLibrary.clsADO
            strSPName = g_SP_PROC_ScripDetailsNSEBSE
            objADO.BuildNewSQLCommand(strSPName)
            ' The segment does not pick the procedure here, so it reaches the procedure only
            ' through this parameter.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stScripReq.Segment.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SymbolSeries", stScripReq.ClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim(), ParameterDirection.Input)
            dtDetails = objADO.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            If IsNothing(dtDetails) = False Then
                If dtDetails.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stClientData.dtClientData = dtDetails
                    stFunRes.oRetObject = stClientData
                Else
                    stFunRes.Msg = " No Client Wise Scrip details found. "
                End If
            Else
                stFunRes.Msg = " Unable to get Client Wise Scrip details."
            End If
            Return stFunRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Wise Scrip details."}
        End Try
    End Function


    ''' <summary>
    ''' MCXSX counterpart of GetCashScripQty. It takes the same request fields and returns a bare
    ''' DataTable in oRetObject on success.
    ''' </summary>
    Public Function GetMCXSXCashScripQty(ByVal stScripReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim dtDetails As DataTable
        Dim objADO As ClassLibrary.clsADO
        Dim stFunRes As ClassLibrary.mdlStructure.FuncResponse
        Dim strSPName As String

        Try
            stFunRes = New ClassLibrary.mdlStructure.FuncResponse
            strSPName = ""
            objADO = New ClassLibrary.clsADO




            ' Both branches pick IntScripWiseQtyMCXSX, so the segment affects the result only
            ' through the @Segment parameter added below.
            If stScripReq.Segment.Trim = "C" Then
                strSPName = g_SP_PROC_IntScripWiseQtyMCXSX
            Else
                strSPName = g_SP_PROC_IntScripWiseQtyMCXSX
            End If

            objADO.BuildNewSQLCommand(strSPName)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stScripReq.Segment.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripCode", stScripReq.ClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim(), ParameterDirection.Input)

            dtDetails = objADO.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            If IsNothing(dtDetails) = False Then
                If dtDetails.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stFunRes.oRetObject = dtDetails
                Else
                    stFunRes.bStatus = False
                    stFunRes.Msg = " No Scrip Data Not found "
                End If
            Else
                stFunRes.Msg = " Unable to get Scrip Wise Qty details."
            End If
            Return stFunRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Scrip Wise Quantity details."}
        End Try
    End Function

    ''' <summary>
    ''' Calls IntScripWiseQty for every segment with no branching, whereas GetCashScripQty sends
    ''' non-"C" segments to a different procedure. Returns a bare DataTable.
    ''' </summary>
    Public Function getFNOScripQty(ByVal stScripReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim dtDetails As DataTable
            Dim objADO As ClassLibrary.clsADO
            Dim stFunRes As ClassLibrary.mdlStructure.FuncResponse

            stFunRes = New ClassLibrary.mdlStructure.FuncResponse

            objADO = New ClassLibrary.clsADO

            objADO.BuildNewSQLCommand(g_SP_PROC_IntScripWiseQty)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stScripReq.Segment.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripCode", stScripReq.ClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim(), ParameterDirection.Input)
            dtDetails = objADO.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            If IsNothing(dtDetails) = False Then
                If dtDetails.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stFunRes.oRetObject = dtDetails
                Else
                    stFunRes.bStatus = False
                    stFunRes.Msg = " No Scrip Data Not found "
                End If
            Else
                stFunRes.Msg = " Unable to get Scrip Wise Qty details."
            End If
            Return stFunRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Scrip Wise Quantity details."}
        End Try
    End Function


    ''' <summary>
    ''' Same as getFNOScripQty but against the IntScripWiseQtyMCXSX procedure. For the same request
    ''' it gives the same response as GetMCXSXCashScripQty, since that function also always calls
    ''' this procedure with these three parameters.
    ''' </summary>
    Public Function getMCXSXFNOScripQty(ByVal stScripReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim dtDetails As DataTable
            Dim objADO As ClassLibrary.clsADO
            Dim stFunRes As ClassLibrary.mdlStructure.FuncResponse

            stFunRes = New ClassLibrary.mdlStructure.FuncResponse

            objADO = New ClassLibrary.clsADO

            objADO.BuildNewSQLCommand(g_SP_PROC_IntScripWiseQtyMCXSX)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stScripReq.Segment.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripCode", stScripReq.ClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim(), ParameterDirection.Input)
            dtDetails = objADO.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            If IsNothing(dtDetails) = False Then
                If dtDetails.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stFunRes.oRetObject = dtDetails
                Else
                    stFunRes.bStatus = False
                    stFunRes.Msg = " No Scrip Data Not found "
                End If
            Else
                stFunRes.Msg = " Unable to get Scrip Wise Qty details."
            End If
            Return stFunRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Scrip Wise Quantity details."}
        End Try
    End Function


    Public Function GetCashScripQtyDetail(ByVal stScripReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim dtDetails As DataTable
        Dim objADO As ClassLibrary.clsADO
        Dim stFunRes As ClassLibrary.mdlStructure.FuncResponse
        Dim stClientData As xHawkEyeStructures.mdlStructures.stClientDetails
        Dim strSPName As String
        Try
            stFunRes = New ClassLibrary.mdlStructure.FuncResponse
            stClientData = New xHawkEyeStructures.mdlStructures.stClientDetails
            strSPName = ""
            objADO = New ClassLibrary.clsADO
            If stScripReq.Segment.Trim = "C" OrElse stScripReq.Segment.Trim = "F" Then
                strSPName = g_SP_PROC_ScripDetails
            Else
                strSPName = g_SP_PROC_ScripDetailsNSEBSE
            End If
            objADO.BuildNewSQLCommand(strSPName)
            If stScripReq.Segment.Trim = "F" OrElse stScripReq.Segment.Trim = "C" Then
                ' PadRight(3) followed by Remove(2) keeps exactly the first two characters, and
                ' the padding ensures Remove never runs past the end. For example, "CE" stays
                ' "CE", "A" becomes "A " and "EQX" becomes "EQ", while an empty string becomes two
                ' spaces. A Nothing Series throws here and ends in the Catch.
                objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@OptType", stScripReq.Series.PadRight(3).Remove(2), ParameterDirection.Input)
            Else
                ' Applies the same two-character cut as the @OptType line, but sends the value as
                ' @Series for the non-"C"/"F" procedure.
                objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Series", stScripReq.Series.PadRight(3).Remove(2), ParameterDirection.Input)
            End If

            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SymbolSeries", stScripReq.ClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stScripReq.Segment.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim(), ParameterDirection.Input)
            dtDetails = objADO.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            If IsNothing(dtDetails) = False Then
                If dtDetails.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stClientData.dtClientData = dtDetails
                    stFunRes.oRetObject = stClientData
                Else
                    stFunRes.Msg = " No Client Wise Scrip details found. "
                End If
            Else
                stFunRes.Msg = " Unable to get Client Wise Scrip details."
            End If
            Return stFunRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Wise Scrip details."}
        End Try

    End Function

    ''' <summary>
    ''' MCXSX counterpart of GetCashScripQtyDetail with identical parameter handling. Only the
    ''' procedure pair changes: ScripDetailsMCXSX for "C" or "F", and ScripDetailsNSEBSEMCXSX
    ''' otherwise.
    ''' </summary>
    Public Function GetMCXSXCashScripQtyDetail(ByVal stScripReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Dim dtDetails As DataTable
        Dim objADO As ClassLibrary.clsADO
        Dim stFunRes As ClassLibrary.mdlStructure.FuncResponse
        Dim stClientData As xHawkEyeStructures.mdlStructures.stClientDetails
        Dim strSPName As String
        Try
            stFunRes = New ClassLibrary.mdlStructure.FuncResponse
            stClientData = New xHawkEyeStructures.mdlStructures.stClientDetails
            strSPName = ""
            objADO = New ClassLibrary.clsADO
            If stScripReq.Segment.Trim = "C" OrElse stScripReq.Segment.Trim = "F" Then
                strSPName = g_SP_PROC_ScripDetailsMCXSX
            Else
                strSPName = g_SP_PROC_ScripDetailsNSEBSEMCXSX
            End If
            objADO.BuildNewSQLCommand(strSPName)
            If stScripReq.Segment.Trim = "F" OrElse stScripReq.Segment.Trim = "C" Then
                ' Series is not trimmed before the cut, so leading spaces count toward the two
                ' kept characters, and " A" is sent as " A".
                objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@OptType", stScripReq.Series.PadRight(3).Remove(2), ParameterDirection.Input)
            Else
                objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Series", stScripReq.Series.PadRight(3).Remove(2), ParameterDirection.Input)
            End If

            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SymbolSeries", stScripReq.ClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stScripReq.Segment.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim(), ParameterDirection.Input)
            dtDetails = objADO.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            If IsNothing(dtDetails) = False Then
                If dtDetails.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stClientData.dtClientData = dtDetails
                    stFunRes.oRetObject = stClientData
                Else
                    stFunRes.Msg = " No Client Wise Scrip details found. "
                End If
            Else
                stFunRes.Msg = " Unable to get Client Wise Scrip details."
            End If
            Return stFunRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Wise Scrip details."}
        End Try

    End Function

    Public Function GetCircuitObservationDetails(ByVal stScripReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim dtDetails As DataTable
            Dim objADO As ClassLibrary.clsADO
            Dim stFunRes As ClassLibrary.mdlStructure.FuncResponse
            stFunRes = New ClassLibrary.mdlStructure.FuncResponse
            Dim stClientData As xHawkEyeStructures.mdlStructures.stClientDetails
            stClientData = New xHawkEyeStructures.mdlStructures.stClientDetails
            Dim strSPName As String = ""
            objADO = New ClassLibrary.clsADO
            strSPName = g_SP_PROC_ScripDetails
            objADO.BuildNewSQLCommand("Proc_CircuitObservationDetails")
            ' This is the only function in the file that reads ScripName, so a request built for
            ' the other scrip functions must also fill this field before being reused here.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@SymbolSeries", stScripReq.ScripName.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim(), ParameterDirection.Input)
            ' Filter1 is passed through unchanged as an Int, and no range check is made on it
            ' here.
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@Filter1", stScripReq.Filter1, ParameterDirection.Input)

            dtDetails = objADO.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            If IsNothing(dtDetails) = False Then
                If dtDetails.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stClientData.dtClientData = dtDetails
                    stFunRes.oRetObject = stClientData
                Else
                    stFunRes.Msg = " No Client Observation Details found. "
                End If
            Else
                stFunRes.Msg = " Unable to get Client Observation Details."
            End If
            Return stFunRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Observation Details."}
        End Try
    End Function
#End Region

#Region "FNO Scrip Market Posn"

    ''' <summary>
    ''' Returns derivative scrip market position rows as a bare DataTable. The rows are selected
    ''' only by login, expiry, contract type and a show-all flag, with no scrip or client code.
    ''' </summary>
    Public Function GetFNOScripMktPosn(ByVal stScripReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim dtDetails As DataTable
            Dim objADO As ClassLibrary.clsADO
            Dim stFunRes As ClassLibrary.mdlStructure.FuncResponse

            stFunRes = New ClassLibrary.mdlStructure.FuncResponse

            objADO = New ClassLibrary.clsADO

            objADO.BuildNewSQLCommand(g_SP_PROC_DerivativeScripMktPosn)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim(), ParameterDirection.Input)
            ' Expiry is sent as BigInt, ContractType comes from the DataWithZero field and ShowAll
            ' from bSearchByDate. Callers must fill those request fields with these meanings for
            ' this call.
            objADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@Expiry", stScripReq.Expiry, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@ContractType", stScripReq.DataWithZero, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Bit, "@ShowAll", stScripReq.bSearchByDate, ParameterDirection.Input)
            dtDetails = objADO.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            If IsNothing(dtDetails) = False Then
                If dtDetails.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stFunRes.oRetObject = dtDetails
                Else
                    stFunRes.bStatus = False
                    stFunRes.Msg = " No Scrip Wise Data Not found "
                End If
            Else
                stFunRes.Msg = " Unable to Get Scrip Wise Data "
            End If
            Return stFunRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process Get Scrip Wise Data "}
        End Try
    End Function

    Public Function GetFNOScripMktPosnDetails(ByVal stScripReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim dtDetails As DataTable
            Dim objADO As ClassLibrary.clsADO
            Dim stFunRes As ClassLibrary.mdlStructure.FuncResponse

            stFunRes = New ClassLibrary.mdlStructure.FuncResponse

            objADO = New ClassLibrary.clsADO

            objADO.BuildNewSQLCommand(g_SP_PROC_DerivativeScripMktPosnDetails)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", stScripReq.ClientCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stScripReq.LoginID.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@Expiry", stScripReq.Expiry, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Int, "@ContractType", stScripReq.DataWithZero, ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.Bit, "@ShowAll", stScripReq.bSearchByDate, ParameterDirection.Input)
            dtDetails = objADO.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            If IsNothing(dtDetails) = False Then
                If dtDetails.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stFunRes.oRetObject = dtDetails
                Else
                    stFunRes.bStatus = False
                    stFunRes.Msg = " No Scrip Wise Data Not found "
                End If
            Else
                stFunRes.Msg = " Unable to Get Scrip Wise Data "
            End If
            Return stFunRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process Get Scrip Wise Data "}
        End Try
    End Function
#End Region

#Region "Client Terminal Position"
    ''' <summary>
    ''' Fetches intraday terminal positions for a dealer and branch in one segment and returns the
    ''' rows in stClientDetails. The segment comes as a separate argument rather than from the
    ''' request. DealerID, BranchCode and pSegment are each trimmed, so a Nothing in any of them
    ''' leads to the failure response from the Catch.
    ''' </summary>
    Public Function GetClIntraTerminalPosn(ByVal stDataReq As stDealerIDRequest, ByVal pSegment As String) As ClassLibrary.mdlStructure.FuncResponse
        Try
            Dim dtDetails As DataTable
            Dim objADO As ClassLibrary.clsADO
            Dim stFunRes As ClassLibrary.mdlStructure.FuncResponse
            stFunRes = New ClassLibrary.mdlStructure.FuncResponse

            objADO = New ClassLibrary.clsADO
            Dim stClientData As xHawkEyeStructures.mdlStructures.stClientDetails
            stClientData = New xHawkEyeStructures.mdlStructures.stClientDetails

            Dim strSPName As String = g_SP_Proc_ClientIntradayTerminal
            objADO.BuildNewSQLCommand(strSPName)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@DealerID", stDataReq.DealerID.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@BranchCode", stDataReq.BranchCode.Trim(), ParameterDirection.Input)
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", pSegment.Trim(), ParameterDirection.Input)

            dtDetails = objADO.GetDataTableFromSP(Me.ConnectionString)
            stFunRes.bStatus = False
            ' An empty result reports "Client Position Not found", while a Nothing table reports
            ' the unable-to-get message. The caller sees bStatus False in both cases.
            If IsNothing(dtDetails) = False Then
                If dtDetails.Rows.Count >= 1 Then
                    stFunRes.bStatus = True
                    stFunRes.Msg = ""
                    stClientData.dtClientData = dtDetails
                    stFunRes.oRetObject = stClientData
                Else
                    stFunRes.Msg = " Client Position Not found "
                End If
            Else
                stFunRes.Msg = " Unable to get Client Position Details."
            End If
            Return stFunRes
        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Position details."}
        End Try
    End Function


#End Region
End Class
