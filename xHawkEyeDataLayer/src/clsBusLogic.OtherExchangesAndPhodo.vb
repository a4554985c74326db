' Runs database lookups for the ICEX, ACE, SPOT and NCMB segments, the commodity combined M2M
' report, the MaalPhodo client lists and files, and the ageing report, and wraps each result in a
' FuncResponse. Each method builds its own clsADO command, binds input parameters, reads a
' DataTable using ConnectionString, and maps the outcome to one of three cases: rows found
' (bStatus True, table in oRetObject), an empty table, or no table, each with its own message.
' Most exceptions are logged through ErrorLog and returned as a failure response instead of being
' thrown. The only method that calls another is VelveFenPhodoFileData, which calls
' GetClientPosition4MaalPhodo once per client row and merges the results.
Imports ClassLibrary
Imports ClassLibrary.clsADO
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures.mdlStructures
Imports System.Windows.Forms

Partial Public Class clsBusLogic
    Inherits clsLimit

#Region "ICEX"

    ''' <summary>
    ''' Position lookup for one client and login. Both strings are trimmed before binding, so a
    ''' Nothing LoginID or ClientCode throws and ends in the generic failure response. A table with
    ''' at least one row is returned with an empty Msg. An empty table gives "not found", and no
    ''' table gives "Unable to get". The ACE, SPOT and NCMB versions below follow the same steps
    ''' with a different procedure constant and different messages.
    ''' </summary>
    Public Function GetICEXClientPositionwithBOD(ByVal stClBOD As ClientPositionDataRequest) As FuncResponse
        Dim oResponse As New FuncResponse
        Try
            ' Starts as a failure so every branch that does not set it stays False.
            oResponse.bStatus = False
            Dim dTable As DataTable
            Dim oADO As New clsADO

            oADO.BuildNewSQLCommand(g_SP_Proc_ICEXClientPosnBod)

            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClBOD.LoginID.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClBOD.ClientCode.Trim, ParameterDirection.Input)

            dTable = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dTable) Then
                If dTable.Rows.Count >= 1 Then
                    oResponse.bStatus = True
                    oResponse.Msg = ""
                    oResponse.oRetObject = dTable
                Else
                    oResponse.Msg = "ICEX Client Position Data With BOD Not found"
                End If
            Else
                oResponse.Msg = "Unable to get ICEX Client Position Details."
            End If

            Return oResponse
        Catch ex As Exception
            ErrorLog(ex)
            ' A new response is returned here, so any Msg set before the exception is discarded.
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Get ICEX Client Position details"}
        End Try
    End Function

    ''' <summary>
    ''' Returns the latest SPAN rows for one expiry and filter option through
    ''' g_SP_PROC_ICEXLatestSPAN. Only Expiry and Filter are read from the request.
    ''' </summary>
    Public Function GetICEXLATESTSPAN(ReqStru As ClientPosnRequest) As FuncResponse

        Try

            Dim resp As New FuncResponse
            resp.bStatus = False

            Dim dt As DataTable
            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_ICEXLatestSPAN)
            ' Expiry is bound as BigInt and Filter as Int, so both values must fit those SQL
            ' types.
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@ExpiryDt", ReqStru.Expiry, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Option", ReqStru.Filter, ParameterDirection.Input)
            dt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    resp.Msg = ""
                    resp.oRetObject = dt
                    resp.bStatus = True
                Else
                    resp.Msg = "ICEX LATEST SPAN not found"
                End If
            Else
                resp.Msg = "Unable to get LATEST ICEX SPAN Details"
            End If
            Return resp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process LATEST ICEX SPAN Request"}
        End Try

    End Function

    ''' <summary>
    ''' Takes no input and always runs the same fixed query, so there are no parameters to bind.
    ''' </summary>
    Public Function GetICEXSPANFileName() As FuncResponse

        Try
            Dim oResp As New FuncResponse
            oResp.bStatus = False

            Dim dtName As DataTable
            Dim oADO As New clsADO

            ' Top 1 with ORDER BY DataDt Desc returns at most one row, the most recent upload of
            ' type SPANICEX. WITH(NOLOCK) reads without taking shared locks, so the row may
            ' reflect uncommitted data.
            Dim sQry = " SELECT Top 1 FType,FName,DataDt FROM UploadFileName WITH(NOLOCK) WHERE FType='SPANICEX' ORDER BY DataDt Desc "
            dtName = oADO.GetDataTable(sQry, ConnectionString)

            If Not IsNothing(dtName) Then
                If dtName.Rows.Count >= 1 Then
                    oResp.bStatus = True
                    oResp.Msg = ""
                    oResp.oRetObject = dtName
                Else
                    oResp.Msg = "No Data For SPANICEX Details"
                End If
            Else
                oResp.Msg = "Error to Get SPANICEX Details "
            End If

            Return oResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For SPANICEX Details "}
        End Try

    End Function



#End Region

#Region "ACE"

    ''' <summary>
    ''' Mirrors GetICEXClientPositionwithBOD but runs g_SP_Proc_ACEClientPosnBod, with ACE in its
    ''' messages.
    ''' </summary>
    Public Function GetACEClientPositionwithBOD(ByVal stClBOD As ClientPositionDataRequest) As FuncResponse
        Dim oResponse As New FuncResponse
        Try
            oResponse.bStatus = False
            Dim dTable As DataTable
            Dim oADO As New clsADO

            oADO.BuildNewSQLCommand(g_SP_Proc_ACEClientPosnBod)

            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClBOD.LoginID.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClBOD.ClientCode.Trim, ParameterDirection.Input)

            dTable = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dTable) Then
                If dTable.Rows.Count >= 1 Then
                    oResponse.bStatus = True
                    oResponse.Msg = ""
                    oResponse.oRetObject = dTable
                Else
                    oResponse.Msg = "ACE Client Position Data With BOD Not found"
                End If
            Else
                oResponse.Msg = "Unable to get ACE Client Position Details."
            End If

            Return oResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Get ACE Client Position details"}
        End Try
    End Function

    ''' <summary>
    ''' Same expiry and option binding as GetICEXLATESTSPAN, but against the ACE procedure.
    ''' </summary>
    Public Function GetACELATESTSPAN(ReqStru As ClientPosnRequest) As FuncResponse

        Try

            Dim resp As New FuncResponse
            resp.bStatus = False

            Dim dt As DataTable
            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_ACELatestSPAN)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@ExpiryDt", ReqStru.Expiry, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Option", ReqStru.Filter, ParameterDirection.Input)
            dt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    resp.Msg = ""
                    resp.oRetObject = dt
                    resp.bStatus = True
                Else
                    resp.Msg = "ACE LATEST SPAN not found"
                End If
            Else
                resp.Msg = "Unable to get LATEST ACE SPAN Details"
            End If
            Return resp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process LATEST ACE SPAN Request"}
        End Try

    End Function
    ''' <summary>
    ''' Same single newest-row lookup as GetICEXSPANFileName, filtered on FType 'SPANACE'.
    ''' </summary>
    Public Function GetACESPANFileName() As FuncResponse

        Try
            Dim oResp As New FuncResponse
            oResp.bStatus = False

            Dim dtName As DataTable
            Dim oADO As New clsADO

            Dim sQry = " SELECT Top 1 FType,FName,DataDt FROM UploadFileName WITH(NOLOCK) WHERE FType='SPANACE' ORDER BY DataDt Desc "
            dtName = oADO.GetDataTable(sQry, ConnectionString)

            If Not IsNothing(dtName) Then
                If dtName.Rows.Count >= 1 Then
                    oResp.bStatus = True
                    oResp.Msg = ""
                    oResp.oRetObject = dtName
                Else
                    oResp.Msg = "No Data For SPANACE Details"
                End If
            Else
                oResp.Msg = "Error to Get SPANACE Details "
            End If

            Return oResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For SPANACE Details "}
        End Try

    End Function

#End Region

#Region "SPOT"

    ''' <summary>
    ''' Same expiry and option binding as the ICEX and ACE versions, but against
    ''' g_SP_PROC_SPOTLatestSPAN.
    ''' </summary>
    Public Function GetSPOTLATESTSPAN(ReqStru As ClientPosnRequest) As FuncResponse

        Try

            Dim resp As New FuncResponse
            resp.bStatus = False

            Dim dt As DataTable
            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_SPOTLatestSPAN)
            oADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@ExpiryDt", ReqStru.Expiry, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Option", ReqStru.Filter, ParameterDirection.Input)
            dt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    resp.Msg = ""
                    resp.oRetObject = dt
                    resp.bStatus = True
                Else
                    resp.Msg = "SPOT LATEST SPAN not found"
                End If
            Else
                resp.Msg = "Unable to get LATEST SPOT SPAN Details"
            End If
            Return resp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process LATEST SPOT SPAN Request"}
        End Try

    End Function
    ''' <summary>
    ''' Newest UploadFileName row for FType 'SPANSPOT', using the same Top 1 / DataDt ordering as
    ''' the other file name lookups.
    ''' </summary>
    Public Function GetSPOTSPANFileName() As FuncResponse

        Try
            Dim oResp As New FuncResponse
            oResp.bStatus = False

            Dim dtName As DataTable
            Dim oADO As New clsADO

            Dim sQry = " SELECT Top 1 FType,FName,DataDt FROM UploadFileName WITH(NOLOCK) WHERE FType='SPANSPOT' ORDER BY DataDt Desc "
            dtName = oADO.GetDataTable(sQry, ConnectionString)

            If Not IsNothing(dtName) Then
                If dtName.Rows.Count >= 1 Then
                    oResp.bStatus = True
                    oResp.Msg = ""
                    oResp.oRetObject = dtName
                Else
                    oResp.Msg = "No Data For SPANSPOT Details"
                End If
            Else
                oResp.Msg = "Error to Get SPANSPOT Details "
            End If

            Return oResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process For SPANSPOT Details "}
        End Try

    End Function

    ''' <summary>
    ''' Same login and client binding and the same three outcomes as the ICEX version, using
    ''' g_SP_PROC_SPOTClientPosnBod.
    ''' </summary>
    Public Function GetSPOTClientPositionwithBOD(ByVal stClBOD As ClientPositionDataRequest) As FuncResponse
        Dim oResponse As New FuncResponse
        Try
            oResponse.bStatus = False
            Dim dTable As DataTable
            Dim oADO As New clsADO

            oADO.BuildNewSQLCommand(g_SP_PROC_SPOTClientPosnBod)

            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClBOD.LoginID.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClBOD.ClientCode.Trim, ParameterDirection.Input)

            dTable = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dTable) Then
                If dTable.Rows.Count >= 1 Then
                    oResponse.bStatus = True
                    oResponse.Msg = ""
                    oResponse.oRetObject = dTable
                Else
                    oResponse.Msg = "SPOT Client Position Data With BOD Not found"
                End If
            Else
                oResponse.Msg = "Unable to get SPOT Client Position Details."
            End If

            Return oResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Get SPOT Client Position details"}
        End Try
    End Function

#End Region

#Region "NCMB"

    ''' <summary>
    ''' Same pattern as the other BOD lookups, using g_SP_PROC_NCMBClientPosnBod.
    ''' </summary>
    Public Function GetNCMBClientPositionwithBOD(ByVal stClBOD As ClientPositionDataRequest) As FuncResponse
        Dim oResponse As New FuncResponse
        Try
            oResponse.bStatus = False
            Dim dTable As DataTable
            Dim oADO As New clsADO

            oADO.BuildNewSQLCommand(g_SP_PROC_NCMBClientPosnBod)

            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClBOD.LoginID.Trim, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClBOD.ClientCode.Trim, ParameterDirection.Input)

            dTable = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dTable) Then
                If dTable.Rows.Count >= 1 Then
                    oResponse.bStatus = True
                    oResponse.Msg = ""
                    oResponse.oRetObject = dTable
                Else
                    oResponse.Msg = "NCMB Client Position Data With BOD Not found"
                End If
            Else
                oResponse.Msg = "Unable to get NCMB Client Position Details."
            End If

            Return oResponse
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process Get NCMB Client Position details"}
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Only LoginID is read from the request and trimmed. The other request fields do not affect
    ''' the result.
    ''' </summary>
    Public Function CommodityCombinedM2MData(sCientType As ClientPosnRequest) As FuncResponse

        Try
            Dim resp As New FuncResponse
            resp.bStatus = False

            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand(g_SP_PROC_Dorlalix_CommodityCombinedM2M)
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", sCientType.LoginID.Trim, ParameterDirection.Input)

            Dim dt As DataTable = oADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    resp.bStatus = True
                    resp.Msg = ""
                    resp.oRetObject = dt
                Else
                    ' Setting False again does not change anything, because the flag was already
                    ' False here.
                    resp.bStatus = False
                    ' These messages begin with a space, unlike the messages in the segment
                    ' methods, so callers that compare Msg text must allow for it.
                    resp.Msg = " Commodity Combined M2M report Data not found "
                End If
            Else
                resp.Msg = " Unable to get Commodity Combined M2M report Data."
            End If

            Return resp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = " Failed to Process to get Commodity Combined M2M report."}
        End Try

    End Function

    Public Function VelveFenPhodoBrClDetails(iTo As Integer, iFrom As Integer) As FuncResponse
        Try
            Dim resp As New FuncResponse
            resp.bStatus = False

            Dim dt As DataTable
            Dim oADO As New clsADO
            ' The procedure name is a literal string here, while the segment methods use g_
            ' constants.
            oADO.BuildNewSQLCommand("PROC_VelveFenPhodoBrClDetails")
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@To", iTo, ParameterDirection.Input)
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@From", iFrom, ParameterDirection.Input)
            dt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    resp.bStatus = True
                    resp.Msg = ""
                    resp.oRetObject = dt

                Else
                    resp.Msg = "No Data Found for MaalPhodo Clients "
                End If
            Else
                resp.Msg = "Unable to get Data for MaalPhodo Clients"
            End If
            Return resp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process for MaalPhodo Clients"}
        End Try
    End Function
    ''' <summary>
    ''' Takes no parameters and returns the T30 client list. Its messages are identical to those of
    ''' VelveFenPhodoBrClDetails and the T7 variant, so Msg alone does not tell them apart.
    ''' </summary>
    Public Function VelveFenPhodoBrCl_T30_Details() As FuncResponse
        Try
            Dim resp As New FuncResponse
            resp.bStatus = False

            Dim dt As DataTable
            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand("PROC_VelveFenPhodoBrCl_T30_Details")
            dt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    resp.bStatus = True
                    resp.Msg = ""
                    resp.oRetObject = dt

                Else
                    resp.Msg = "No Data Found for MaalPhodo Clients "
                End If
            Else
                resp.Msg = "Unable to get Data for MaalPhodo Clients"
            End If
            Return resp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process for MaalPhodo Clients"}
        End Try
    End Function
    ''' <summary>
    ''' Same as the T30 variant but runs PROC_VelveFenPhodoBrCl_T7_Details.
    ''' </summary>
    Public Function VelveFenPhodoBrCl_T7_Details() As FuncResponse
        Try
            Dim resp As New FuncResponse
            resp.bStatus = False

            Dim dt As DataTable
            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand("PROC_VelveFenPhodoBrCl_T7_Details")
            dt = oADO.GetDataTableFromSP(ConnectionString)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    resp.bStatus = True
                    resp.Msg = ""
                    resp.oRetObject = dt

                Else
                    resp.Msg = "No Data Found for MaalPhodo Clients "
                End If
            Else
                resp.Msg = "Unable to get Data for MaalPhodo Clients"
            End If
            Return resp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process for MaalPhodo Clients"}
        End Try
    End Function
    ''' <summary>
    ''' Builds one combined table by fetching each client's MaalPhodo position and merging it into
    ''' dtFinal. dtClient must have ClientCode and TypeOfRequest columns, and every TypeOfRequest
    ''' must convert with CInt. Otherwise the exception ends the whole call with the failure
    ''' response. A client that yields no rows does not stop the loop; its code is logged to a file
    ''' and the next client is processed.
    ''' </summary>
    Public Function VelveFenPhodoFileData(etype As xHawkEyeStructures.mdlStructures.eSegment1, dtClient As DataTable) As FuncResponse
        Try
            ' Selects which procedure GetClientPosition4MaalPhodo runs. Any segment other than BSE
            ' uses 4 (Proc_MaalFodoClientPositionValtavoNEAT), and BSE uses 6
            ' (Proc_MaalFodoClientPositionValtavoBSE). Both of those branches bind TypeOfRequest
            ' as @MaalPhodoType.
            Dim iMaalfodoType As Integer = 4
            If etype = xHawkEyeStructures.mdlStructures.eSegment1.BSE Then
                iMaalfodoType = 6
            End If
            Dim resp As New FuncResponse
            resp.bStatus = False

            Dim dt As DataTable
            Dim dtFinal As DataTable
            Dim oADO As New clsADO
            ' Starts with no columns. The first Merge brings in the schema of the first client's
            ' table, and later merges add their rows to it.
            dtFinal = New DataTable
            For iRow As Integer = 0 To dtClient.Rows.Count - 1

                ' The identifier column restarts at 0 for each client, so in the merged table it
                ' is unique only within one client's rows. For example, two clients with 2 rows
                ' each give identifiers 0,1,0,1.
                dt = GetClientPosition4MaalPhodo(dtClient.Rows(iRow)("ClientCode").ToString, iMaalfodoType, CInt(dtClient.Rows(iRow)("TypeOfRequest")))
                If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                    dtFinal.Merge(dt)
                Else
                    Dim FIO As New ClassLibrary.clsFileIO
                    ' Appends the client code followed by CR LF to Logs\MaalPhodoError.txt under
                    ' the application's startup folder. This happens both when the lookup returned
                    ' Nothing and when it returned zero rows.
                    FIO.WriteToFile(Application.StartupPath & "\Logs\MaalPhodoError.txt", dtClient.Rows(iRow)("ClientCode").ToString & Chr(13) & Chr(10), False)
                End If
            Next


            ' dtFinal is created above and never set to Nothing, so success depends only on
            ' whether any client contributed rows.
            If Not IsNothing(dtFinal) Then
                If dtFinal.Rows.Count >= 1 Then
                    resp.bStatus = True
                    resp.Msg = ""
                    resp.oRetObject = dtFinal
                Else
                    resp.Msg = "No Data Found for MaalPhodo File "
                End If
            Else
                resp.Msg = "Unable to get Data for MaalPhodo File"
            End If
            Return resp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {.bStatus = False, .Msg = "Failed to Process for MaalPhodo File"}
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing on any failure, never a failure response. Callers must test for Nothing, as
    ''' VelveFenPhodoFileData does.
    ''' </summary>
    Public Function GetClientPosition4MaalPhodo(sClientCode As String, iMaalFodoType As Integer, iTypeofRequest As Integer) As DataTable
        Try
            Dim ds As DataTable
            Dim oADO As New clsADO
            ' Chooses the procedure from iMaalFodoType: 1 is intraday, 5 is the five-days-debit
            ' procedure, 4 is the NEAT procedure and 6 is the BSE procedure. Any other value falls
            ' back to Proc_MaalFodoClientPosition. Only types 4 and 6 pass iTypeofRequest; the
            ' other branches ignore it.
            If iMaalFodoType = 1 Then
                oADO.BuildNewSQLCommand("Proc_MaalFodoClientPositionIntraDay")
            ElseIf iMaalFodoType = 5 Then
                oADO.BuildNewSQLCommand("proc_maalfodoclientposition5daysdebit")
            ElseIf iMaalFodoType = 4 Then
                oADO.BuildNewSQLCommand("Proc_MaalFodoClientPositionValtavoNEAT")
                oADO.AddParameterToSQLCommand(SqlDbType.Int, "@MaalPhodoType", iTypeofRequest, ParameterDirection.Input)
            ElseIf iMaalFodoType = 6 Then
                oADO.BuildNewSQLCommand("Proc_MaalFodoClientPositionValtavoBSE")
                oADO.AddParameterToSQLCommand(SqlDbType.Int, "@MaalPhodoType", iTypeofRequest, ParameterDirection.Input)
            Else
                oADO.BuildNewSQLCommand("Proc_MaalFodoClientPosition")
            End If

            ' Bound after the branch, so every procedure variant receives @ClientCode. A Nothing
            ' sClientCode throws on Trim and makes the method return Nothing.
            oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientCode.Trim, ParameterDirection.Input)

            ds = oADO.GetDataTableFromSP(ConnectionString)
            ' Overwrites the identifier column with each row's position, so three rows get 0, 1
            ' and 2. The result must contain an identifier column. If it does not, or no table
            ' comes back, the exception path returns Nothing.
            For iRow As Integer = 0 To ds.Rows.Count - 1
                ds.Rows(iRow)("identifier") = iRow
            Next

            Return ds
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' resp is created before the Try, so it is returned on every path. On success Msg is left
    ''' unset. After an exception bStatus stays False and Msg is also unset, so callers see no
    ''' message in either case.
    ''' </summary>
    Public Function GetAgeingReportData(stReq As stAgeingRequest) As FuncResponse
        Dim resp As New FuncResponse
        resp.bStatus = False
        Try

            Dim oADO As New clsADO
            With oADO
                .BuildNewSQLCommand("PROC_AgeingData")
                ' The request fields map to differently named parameters: iBalanceMoreThanDays is
                ' sent as @BalanceInfo, iNotTradedDays as @TradesInfo, and iBalancesRs as
                ' @BalanceRs.
                .AddParameterToSQLCommand(SqlDbType.Int, "@BalanceType", stReq.iBalanceType, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.Int, "@ClientType", stReq.iClientType, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.Int, "@BalanceInfo", stReq.iBalanceMoreThanDays, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.Int, "@TradesInfo", stReq.iNotTradedDays, ParameterDirection.Input)
                ' iBalancesRs is bound as Decimal even though its name begins with i. sColData
                ' below is trimmed, so it must not be Nothing.
                .AddParameterToSQLCommand(SqlDbType.Decimal, "@BalanceRs", stReq.iBalancesRs, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@ColData", stReq.sColData.Trim, ParameterDirection.Input)
                Dim dtData As DataTable = .GetDataTableFromSP(ConnectionString)

                ' A missing table and an empty table both return the same "No Data Found" message.
                If Not IsNothing(dtData) AndAlso dtData.Rows.Count > 0 Then
                    resp.bStatus = True
                    resp.oRetObject = dtData

                Else
                    resp.Msg = "No Data Found"
                End If

            End With

        Catch ex As Exception
            ErrorLog(ex)
        End Try

        Return resp

    End Function

End Class
