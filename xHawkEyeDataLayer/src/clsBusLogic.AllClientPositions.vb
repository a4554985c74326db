' Client position data is fetched by running a stored procedure through a clsADO object and
' wrapping the resulting DataTable in a FuncResponse. Every method follows the same path: pick a
' procedure name, normalise the segment code, build the command, add parameters, run it against
' Me.ConnectionString, and then turn the result into bStatus, Msg and oRetObject. The methods
' share no state beyond ConnectionString and ErrorLog, and no call order is required. A null
' table, an empty table and a populated table each give a different response. Any exception is
' logged and returned as a failed response rather than rethrown.
Imports System.Data.SqlClient
Imports ClassLibrary
Imports xHawkEyeStructures.mdlStructures

Partial Public Class clsBusLogic
    Inherits clsLimit

    ''' <summary>
    ''' Runs Proc_ClientPositionBodBseNseforho for one client and login, both trimmed before they
    ''' are sent. If ClientCode or LoginID is Nothing, the Trim call throws a
    ''' NullReferenceException, which the Catch below turns into a failed response.
    ''' </summary>
    Public Function getClientPositionIIforho(ByVal stClntReq As ClientPosnRequest) As FuncResponse
        Try
            Dim dt As DataTable
            Dim adoObj As clsADO
            Dim retFunc As FuncResponse = New FuncResponse()
            adoObj = New clsADO()
            Dim stClntDtls As New stClientDetails


            adoObj.BuildNewSQLCommand("Proc_ClientPositionBodBseNseforho")
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClntReq.ClientCode.Trim)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClntReq.LoginID.Trim)
            dt = adoObj.GetDataTableFromSP(Me.ConnectionString)

            ' bStatus starts False so that only the populated-table branch can make it True. The
            ' caller tells a null table apart from an empty one only by Msg.
            retFunc.bStatus = False
            If (Not IsNothing(dt)) Then
                If (dt.Rows.Count >= 1) Then
                    retFunc.bStatus = True
                    retFunc.Msg = ""
                    ' The DataTable is placed in a stClientDetails wrapper, and callers read the
                    ' rows back through oRetObject.dtClientData.
                    stClntDtls.dtClientData = dt
                    retFunc.oRetObject = stClntDtls
                Else
                    retFunc.Msg = " Client Position not found "
                End If
            Else
                retFunc.Msg = " Unable to get Client Position II Details."
            End If
            ' Clearing adoObj only drops this method's reference; nothing else is released here.
            adoObj = Nothing
            Return retFunc
        Catch ex As Exception
            ' Every exception from building, adding parameters or executing ends here. The caller
            ' gets bStatus False with a generic message, and the detail goes only to ErrorLog.
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get Client Position details."}
        End Try
    End Function

    Public Function getAllClientPositionCFUni(ByVal oAllposnfilter As Allposnfilter) As FuncResponse
        Try
            Dim dt As DataTable
            Dim adoObj As clsADO
            ' Only the exact value 1 counts as beginning-of-day. Values such as 0, 2 or -1 all
            ' fall to the intraday procedure.
            Dim IsBOD As Boolean = IIf(oAllposnfilter.IsBOD = 1, True, False)
            Dim retFunc As New FuncResponse
            adoObj = New clsADO()
            Dim stClntDtls As New stClientDetails
            Dim sqlcmdstr As String

            If (IsBOD) Then
                ' A login made only of spaces trims to "" and is treated the same as no login.
                If (oAllposnfilter.Loginid.Trim() = "") Then
                    sqlcmdstr = g_SP_Proc_AllClientPositionBodCF
                Else
                    sqlcmdstr = g_SP_Proc_AllClientPositionBodCFRM
                End If
            Else
                sqlcmdstr = g_SP_Proc_AllClientPositionIntCF
            End If

            ' In the filter-based overloads "FQ" is rewritten to "NF", while the string overloads
            ' rewrite it to "F". The comparison is case-sensitive, so "fq" passes through
            ' unchanged.
            Dim Segement As String = oAllposnfilter.Segement.Trim()
            If Segement.Trim() = "FQ" Then
                Segement = "NF"
            End If

            ' Each text filter is trimmed before it is sent. The procedure therefore receives ""
            ' rather than spaces for an unused filter, and a Nothing field throws into the Catch.
            Dim clientcode As String = oAllposnfilter.clientcode.Trim()
            Dim scripname As String = oAllposnfilter.ScripName.Trim()

            Dim OptionType As String = oAllposnfilter.OptionType.Trim()
            Dim strikeprice As Long = oAllposnfilter.StrikePrice
            Dim Expiry As Long = oAllposnfilter.Expiry


            adoObj.BuildNewSQLCommand(sqlcmdstr)
            ' The empty Then branch means @USERCODE is added only for a non-blank login. This
            ' applies even on the intraday path, so IntCF can receive @USERCODE when IsBOD is not
            ' 1.
            If (oAllposnfilter.Loginid.Trim() = "" OrElse oAllposnfilter.Loginid = "") Then
            Else
                adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@USERCODE", oAllposnfilter.Loginid.Trim)
            End If

            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", Segement.Trim)

            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", clientcode)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", scripname)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@OptionType", OptionType)
            ' StrikePrice and Expiry are sent as BigInt exactly as given, with no scaling or
            ' conversion.
            adoObj.AddParameterToSQLCommand(SqlDbType.BigInt, "@StrikePrice", strikeprice)
            adoObj.AddParameterToSQLCommand(SqlDbType.BigInt, "@Expiry", Expiry)

            dt = adoObj.GetDataTableFromSP(Me.ConnectionString)

            retFunc.bStatus = False
            If (Not IsNothing(dt)) Then
                If (dt.Rows.Count >= 1) Then
                    retFunc.bStatus = True
                    retFunc.Msg = ""
                    stClntDtls.dtClientData = dt
                    retFunc.oRetObject = stClntDtls
                Else
                    ' Reached when the procedure ran but returned zero rows. Msg differs from the
                    ' null-table case so callers can tell the two apart.
                    retFunc.Msg = " Client Position Not found "
                End If
            Else
                retFunc.Msg = " Unable to get Client Position Details."
            End If
            adoObj = Nothing
            Return retFunc
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Unable to get Client Position details."}
        End Try
    End Function

    ''' <summary>
    ''' Same flow as getAllClientPositionCFUni with a filter. The only difference is the
    ''' beginning-of-day, no-login case, which runs g_SP_Proc_AllClientPositionBodMCXSXCF. With a
    ''' login it still uses g_SP_Proc_AllClientPositionBodCFRM, and intraday still uses
    ''' g_SP_Proc_AllClientPositionIntCF.
    ''' </summary>
    Public Function getAllClientPositionCFMCXSXUni(ByVal oAllposnfilter As Allposnfilter) As FuncResponse
        Try
            Dim dt As DataTable
            Dim adoObj As clsADO
            Dim IsBOD As Boolean = IIf(oAllposnfilter.IsBOD = 1, True, False)
            Dim retFunc As New FuncResponse
            adoObj = New clsADO()
            Dim stClntDtls As New stClientDetails
            Dim sqlcmdstr As String

            If (IsBOD) Then
                If (oAllposnfilter.Loginid.Trim() = "") Then
                    sqlcmdstr = g_SP_Proc_AllClientPositionBodMCXSXCF
                Else
                    ' This branch shares its procedure with the non-MCXSX method, so both methods
                    ' return the same data when a login is supplied.
                    sqlcmdstr = g_SP_Proc_AllClientPositionBodCFRM
                End If
            Else
                sqlcmdstr = g_SP_Proc_AllClientPositionIntCF
            End If

            Dim Segement As String = oAllposnfilter.Segement.Trim()
            If Segement.Trim() = "FQ" Then
                Segement = "NF"
            End If

            Dim clientcode As String = oAllposnfilter.clientcode.Trim()
            Dim scripname As String = oAllposnfilter.ScripName.Trim()

            Dim OptionType As String = oAllposnfilter.OptionType.Trim()
            Dim strikeprice As Long = oAllposnfilter.StrikePrice
            Dim Expiry As Long = oAllposnfilter.Expiry


            adoObj.BuildNewSQLCommand(sqlcmdstr)
            ' As in the other filter overload, @USERCODE is added only when the trimmed login is
            ' non-empty.
            If (oAllposnfilter.Loginid.Trim() = "" OrElse oAllposnfilter.Loginid = "") Then
            Else
                adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@USERCODE", oAllposnfilter.Loginid.Trim)
            End If

            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", Segement.Trim)

            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", clientcode)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", scripname)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@OptionType", OptionType)
            adoObj.AddParameterToSQLCommand(SqlDbType.BigInt, "@StrikePrice", strikeprice)
            adoObj.AddParameterToSQLCommand(SqlDbType.BigInt, "@Expiry", Expiry)

            dt = adoObj.GetDataTableFromSP(Me.ConnectionString)

            retFunc.bStatus = False
            If (Not IsNothing(dt)) Then
                If (dt.Rows.Count >= 1) Then
                    retFunc.bStatus = True
                    retFunc.Msg = ""
                    stClntDtls.dtClientData = dt
                    retFunc.oRetObject = stClntDtls
                Else
                    retFunc.Msg = " Client Position Not found "
                End If
            Else
                retFunc.Msg = " Unable to get Client Position Details."
            End If
            adoObj = Nothing
            Return retFunc
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Unable to get Client Position details."}
        End Try
    End Function


    ''' <summary>
    ''' Takes the segment, BOD flag and scrip directly. It fixes client code and option type to ""
    ''' and strike and expiry to 0, so only segment and scrip narrow the result. No login is sent,
    ''' so the RM procedure is never chosen here.
    ''' </summary>
    Public Function getAllClientPositionCFUni(ByVal pSegment As String, ByVal IsBOD As Boolean, ByVal pScrip As String) As FuncResponse
        Try
            Dim dt As DataTable
            Dim adoObj As clsADO
            Dim retFunc As New FuncResponse
            adoObj = New clsADO()
            Dim stClntDtls As New stClientDetails
            Dim sqlcmdstr As String

            If (IsBOD) Then
                sqlcmdstr = g_SP_Proc_AllClientPositionBodCF
            Else
                sqlcmdstr = g_SP_Proc_AllClientPositionIntCF
            End If

            ' Unlike the filter overloads, "FQ" becomes "F" here. Callers that switch between
            ' overloads can get different segment codes for the same input.
            If pSegment.Trim() = "FQ" Then
                pSegment = "F"
            End If


            adoObj.BuildNewSQLCommand(sqlcmdstr)
            ' pSegment is trimmed again when sent, because a value other than "FQ" keeps its
            ' original padding up to this point.
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", pSegment.Trim)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", pScrip.Trim)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", "")
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@OptionType", "")
            adoObj.AddParameterToSQLCommand(SqlDbType.BigInt, "@StrikePrice", 0)
            adoObj.AddParameterToSQLCommand(SqlDbType.BigInt, "@Expiry", 0)
            dt = adoObj.GetDataTableFromSP(Me.ConnectionString)

            retFunc.bStatus = False
            If (Not IsNothing(dt)) Then
                If (dt.Rows.Count >= 1) Then
                    retFunc.bStatus = True
                    retFunc.Msg = ""
                    stClntDtls.dtClientData = dt
                    retFunc.oRetObject = stClntDtls
                Else
                    retFunc.Msg = " Client Position Not found "
                End If
            Else
                retFunc.Msg = " Unable to get Client Position Details."
            End If
            adoObj = Nothing
            Return retFunc
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Unable to get Client Position details."}
        End Try
    End Function

    ''' <summary>
    ''' Uses the same procedure selection, segment rewrite and fixed parameters as the string
    ''' overload of getAllClientPositionCFUni. For equal inputs it therefore makes the same database
    ''' call.
    ''' </summary>
    Public Function getAllClientPositionCFMCXSXUni(ByVal pSegment As String, ByVal IsBOD As Boolean, ByVal pScrip As String) As FuncResponse
        Try
            Dim dt As DataTable
            Dim adoObj As clsADO
            Dim retFunc As New FuncResponse
            adoObj = New clsADO()
            Dim stClntDtls As New stClientDetails
            Dim sqlcmdstr As String

            If (IsBOD) Then
                sqlcmdstr = g_SP_Proc_AllClientPositionBodCF
            Else
                sqlcmdstr = g_SP_Proc_AllClientPositionIntCF
            End If

            If pSegment.Trim() = "FQ" Then
                pSegment = "F"
            End If


            adoObj.BuildNewSQLCommand(sqlcmdstr)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", pSegment.Trim)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", pScrip.Trim)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", "")
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@OptionType", "")
            adoObj.AddParameterToSQLCommand(SqlDbType.BigInt, "@StrikePrice", 0)
            adoObj.AddParameterToSQLCommand(SqlDbType.BigInt, "@Expiry", 0)
            dt = adoObj.GetDataTableFromSP(Me.ConnectionString)

            retFunc.bStatus = False
            If (Not IsNothing(dt)) Then
                If (dt.Rows.Count >= 1) Then
                    retFunc.bStatus = True
                    retFunc.Msg = ""
                    stClntDtls.dtClientData = dt
                    retFunc.oRetObject = stClntDtls
                Else
                    retFunc.Msg = " Client Position Not found "
                End If
            Else
                retFunc.Msg = " Unable to get Client Position Details."
            End If
            adoObj = Nothing
            Return retFunc
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Unable to get Client Position details."}
        End Try
    End Function

    Public Function getAllClientPositionCF(ByVal oAllposnfilter As Allposnfilter) As FuncResponse
        Try
            Dim dt As DataTable
            Dim adoObj As clsADO
            ' As elsewhere, IsBOD must equal exactly 1 to select the beginning-of-day procedure.
            Dim IsBOD As Boolean = IIf(oAllposnfilter.IsBOD = 1, True, False)
            Dim retFunc As New FuncResponse
            adoObj = New clsADO()
            Dim stClntDtls As New stClientDetails
            Dim sqlcmdstr As String

            If (IsBOD) Then
                sqlcmdstr = g_SP_Proc_AllClientPositionBodCF
            Else
                sqlcmdstr = g_SP_Proc_AllClientPositionIntCF
            End If


            Dim Segement As String = oAllposnfilter.Segement.Trim()
            ' "FQ" is rewritten to "NF", which matches the other filter-based overloads.
            If Segement.Trim() = "FQ" Then
                Segement = "NF"
            End If

            Dim clientcode As String = oAllposnfilter.clientcode.Trim()
            Dim scripname As String = oAllposnfilter.ScripName.Trim()

            Dim OptionType As String = oAllposnfilter.OptionType.Trim()
            Dim strikeprice As Long = oAllposnfilter.StrikePrice
            Dim Expiry As Long = oAllposnfilter.Expiry


            adoObj.BuildNewSQLCommand(sqlcmdstr)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", Segement.Trim)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", clientcode)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", scripname)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@OptionType", OptionType)
            adoObj.AddParameterToSQLCommand(SqlDbType.BigInt, "@StrikePrice", strikeprice)
            adoObj.AddParameterToSQLCommand(SqlDbType.BigInt, "@Expiry", Expiry)

            dt = adoObj.GetDataTableFromSP(Me.ConnectionString)

            retFunc.bStatus = False
            If (Not IsNothing(dt)) Then
                If (dt.Rows.Count >= 1) Then
                    retFunc.bStatus = True
                    retFunc.Msg = ""
                    stClntDtls.dtClientData = dt
                    retFunc.oRetObject = stClntDtls
                Else
                    retFunc.Msg = " Client Position Not found "
                End If
            Else
                retFunc.Msg = " Unable to get Client Position Details."
            End If
            adoObj = Nothing
            Return retFunc
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Unable to get Client Position details."}
        End Try
    End Function

    Public Function getAllClientPositionCF(ByVal pSegment As String, ByVal IsBOD As Boolean, ByVal pScrip As String, Optional ByVal sLoginID As String = "", Optional ByVal ClientCode As String = "", Optional ByVal Scripname As String = "") As FuncResponse
        Try
            Dim dt As DataTable
            Dim adoObj As clsADO

            Dim retFunc As New FuncResponse
            adoObj = New clsADO()
            Dim stClntDtls As New stClientDetails
            Dim sqlcmdstr As String

            sqlcmdstr = g_SP_Proc_AllClientPositionBodCF

            ' Two separate rewrites apply: "FQ" becomes "F" and "CQ" becomes "C". For example, "
            ' CQ " fails the first test and passes the second, so "C" is sent. Other values such
            ' as "NF" are only trimmed.
            If pSegment.Trim() = "FQ" Then
                pSegment = "F"
            End If

            If pSegment.Trim() = "CQ" Then
                pSegment = "C"
            End If


            adoObj.BuildNewSQLCommand(sqlcmdstr)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", pSegment.Trim)
            ' The Boolean IsBOD goes into a SmallInt parameter rather than choosing the procedure
            ' name, which is why the procedure here does not depend on it.
            adoObj.AddParameterToSQLCommand(SqlDbType.SmallInt, "@IsBOD", IsBOD)
            ' Omitted optional arguments default to "", so the procedure receives empty strings
            ' for unused filters. Passing Nothing explicitly throws on Trim and ends in the Catch.
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", sLoginID.Trim)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", ClientCode.Trim)
            ' The scrip filter comes from the optional Scripname argument, and this is the only
            ' string overload that sends @Scripname.
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@Scripname", Scripname.Trim)

            dt = adoObj.GetDataTableFromSP(Me.ConnectionString)

            retFunc.bStatus = False
            If (Not IsNothing(dt)) Then
                If (dt.Rows.Count >= 1) Then
                    retFunc.bStatus = True
                    retFunc.Msg = ""
                    stClntDtls.dtClientData = dt
                    retFunc.oRetObject = stClntDtls
                Else
                    ' Zero rows yields a different message from the filter overloads, so callers
                    ' that match on Msg text must handle both wordings.
                    retFunc.Msg = " All Client Position Data Not found "
                End If
            Else
                retFunc.Msg = " Unable to get All Client Position Data."
            End If
            adoObj = Nothing
            Return retFunc
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get All Client Position Data."}
        End Try
    End Function

    Public Function getAllClientPositionCF1(ByVal pSegment As String, ByVal IsBOD As Boolean, ByVal pScrip As String, Optional ByVal sLoginID As String = "", Optional ByVal ClientCode As String = "") As FuncResponse
        Try
            Dim dt As DataTable
            Dim adoObj As clsADO

            Dim retFunc As New FuncResponse
            adoObj = New clsADO()
            Dim stClntDtls As New stClientDetails
            Dim sqlcmdstr As String

            sqlcmdstr = g_SP_Proc_AllClientPositionBodCF1

            ' Uses the same "FQ" to "F" and "CQ" to "C" rewrites as the other optional-argument
            ' methods.
            If pSegment.Trim() = "FQ" Then
                pSegment = "F"
            End If

            If pSegment.Trim() = "CQ" Then
                pSegment = "C"
            End If


            adoObj.BuildNewSQLCommand(sqlcmdstr)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", pSegment.Trim)
            adoObj.AddParameterToSQLCommand(SqlDbType.SmallInt, "@IsBOD", IsBOD)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", sLoginID.Trim)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", ClientCode.Trim)

            dt = adoObj.GetDataTableFromSP(Me.ConnectionString)

            retFunc.bStatus = False
            If (Not IsNothing(dt)) Then
                If (dt.Rows.Count >= 1) Then
                    retFunc.bStatus = True
                    retFunc.Msg = ""
                    stClntDtls.dtClientData = dt
                    retFunc.oRetObject = stClntDtls
                Else
                    retFunc.Msg = " All Client Position Data Not found "
                End If
            Else
                retFunc.Msg = " Unable to get All Client Position Data."
            End If
            adoObj = Nothing
            Return retFunc
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get All Client Position Data."}
        End Try
    End Function


    Public Function getAllClientPositionMCXSXCF(ByVal pSegment As String, ByVal IsBOD As Boolean, ByVal pScrip As String, Optional ByVal sLoginID As String = "", Optional ByVal ClientCode As String = "") As FuncResponse
        Try
            Dim dt As DataTable
            Dim adoObj As clsADO

            Dim retFunc As New FuncResponse
            adoObj = New clsADO()
            Dim stClntDtls As New stClientDetails
            Dim sqlcmdstr As String

            sqlcmdstr = g_SP_Proc_AllClientPositionBodMCXSXCF

            If pSegment.Trim() = "FQ" Then
                pSegment = "F"
            End If

            If pSegment.Trim() = "CQ" Then
                pSegment = "C"
            End If


            adoObj.BuildNewSQLCommand(sqlcmdstr)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", pSegment.Trim)
            ' The procedure receives the BOD flag as a parameter, so one stored procedure serves
            ' both modes for this method.
            adoObj.AddParameterToSQLCommand(SqlDbType.SmallInt, "@IsBOD", IsBOD)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", sLoginID.Trim)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", ClientCode.Trim)

            dt = adoObj.GetDataTableFromSP(Me.ConnectionString)

            retFunc.bStatus = False
            If (Not IsNothing(dt)) Then
                If (dt.Rows.Count >= 1) Then
                    retFunc.bStatus = True
                    retFunc.Msg = ""
                    stClntDtls.dtClientData = dt
                    retFunc.oRetObject = stClntDtls
                Else
                    retFunc.Msg = " All Client Position Data Not found "
                End If
            Else
                retFunc.Msg = " Unable to get All Client Position Data."
            End If
            adoObj = Nothing
            Return retFunc
        Catch ex As Exception
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get All Client Position Data."}
        End Try
    End Function

    ''' <summary>
    ''' Same parameter set and segment rewrites as getAllClientPositionCF1, but it always runs
    ''' g_SP_Proc_NBFCAllClientPositionBodCF. With the defaults, the login and client code go
    ''' through as empty strings.
    ''' </summary>
    Public Function getNBFCAllClientPositionCF(ByVal pSegment As String, ByVal IsBOD As Boolean, ByVal pScrip As String, Optional ByVal sLoginID As String = "", Optional ByVal ClientCode As String = "") As FuncResponse
        Try
            Dim dt As DataTable
            Dim adoObj As clsADO

            Dim retFunc As New FuncResponse
            adoObj = New clsADO()
            Dim stClntDtls As New stClientDetails
            Dim sqlcmdstr As String

            sqlcmdstr = g_SP_Proc_NBFCAllClientPositionBodCF

            If pSegment.Trim() = "FQ" Then
                pSegment = "F"
            End If

            If pSegment.Trim() = "CQ" Then
                pSegment = "C"
            End If


            adoObj.BuildNewSQLCommand(sqlcmdstr)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", pSegment.Trim)
            ' As in the sibling methods, beginning-of-day versus intraday is decided inside the
            ' procedure from @IsBOD.
            adoObj.AddParameterToSQLCommand(SqlDbType.SmallInt, "@IsBOD", IsBOD)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", sLoginID.Trim)
            adoObj.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", ClientCode.Trim)

            dt = adoObj.GetDataTableFromSP(Me.ConnectionString)

            ' The same three-way result mapping applies. A null table gives an "Unable" message,
            ' zero rows gives "Not found", and one or more rows returns the table inside
            ' stClientDetails with bStatus True.
            retFunc.bStatus = False
            If (Not IsNothing(dt)) Then
                If (dt.Rows.Count >= 1) Then
                    retFunc.bStatus = True
                    retFunc.Msg = ""
                    stClntDtls.dtClientData = dt
                    retFunc.oRetObject = stClntDtls
                Else
                    retFunc.Msg = " All Client Position Data Not found "
                End If
            Else
                retFunc.Msg = " Unable to get All Client Position Data."
            End If
            adoObj = Nothing
            Return retFunc
        Catch ex As Exception
            ' Exceptions are logged and returned as a failed response with the "Failed to Process"
            ' message, which matches the other optional-argument methods.
            Call ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process get All Client Position Data."}
        End Try
    End Function

End Class
