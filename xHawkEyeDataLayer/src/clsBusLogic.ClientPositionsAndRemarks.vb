' Adds to clsBusLogic a set of wrappers over stored procedures that save client remarks, fund
' amounts and stock updates, and that read client position data for several segments. The methods
' share one pattern. Each builds a command for a named procedure on a clsADO it creates itself,
' adds trimmed text inputs plus numeric ones where needed, and runs the command against
' ConnectionString. The outcome is then turned into a FuncResponse, a DataTable or a DataSet.
' Write methods take success from the Boolean that ExecuteStoredProcedure returns, while most read
' methods use bStatus and Msg to tell apart a missing table, an empty one and a filled one, and
' put the table in oRetObject. No exception leaves these methods: each is passed to ErrorLog and
' turned into a failure response or Nothing. The methods keep no fields of their own, so they need
' no call order.
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlConfigInfo
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary
Imports xHawkEyeDataLayer.mdlCommonData.mdlStructureData
Imports xHawkEyeDataLayer.mdlCommonData

Partial Public Class clsBusLogic
    Inherits clsLimit

#Region "Constructors"

#End Region

#Region "Developed "

    ''' <summary>
    ''' Saves a remark for a client in a segment by running the client-remark procedure with four
    ''' trimmed text inputs; the caller gets back only a status and a message, and oRetObject is
    ''' never filled.
    ''' </summary>
    Public Function ClientRemarks(ByVal ReqStru As stClientRemarksRequest) As FuncResponse
        Dim f_Ret As New FuncResponse
        Dim oFuncResp As New FuncResponse
        Dim cADO As clsADO
        Try
            cADO = New clsADO
            cADO.BuildNewSQLCommand(g_SP_Name_PROC_ClientRemark)
            ' Calling Trim on a request field that is Nothing throws here, before anything reaches
            ' the database, and the Catch below then returns f_Ret before bStatus or Msg has been
            ' assigned.
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", ReqStru.ClientCode.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Remark ", ReqStru.Remarks.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID ", ReqStru.LoginID.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment ", ReqStru.Segment.Trim, ParameterDirection.Input)
            ' Success comes only from the Boolean of ExecuteStoredProcedure; no rows or output
            ' values are read back, so a run that changes nothing is still reported as saved.
            If cADO.ExecuteStoredProcedure(ConnectionString) Then
                f_Ret.bStatus = True
                f_Ret.Msg = "Remark is Save Successfully"
            Else
                f_Ret.bStatus = False
                f_Ret.Msg = " Failed to Save the Data"
            End If
            cADO = Nothing
            Return f_Ret
        Catch ex As Exception
            ' The error is logged and not rethrown; because the status lines may not have run,
            ' callers get f_Ret with whatever fields it had when it was created.
            ErrorLog(ex)
            Return f_Ret
        End Try
    End Function
    Public Function FundUtilization(ByVal ReqStru As stClientRemarksRequest) As FuncResponse
        Dim f_Ret As New FuncResponse
        Dim oFuncResp As New FuncResponse
        Dim cADO As clsADO
        Try
            cADO = New clsADO
            cADO.BuildNewSQLCommand(g_SP_Name_PROC_FundUtilization)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", ReqStru.ClientCode.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Remark ", ReqStru.Remarks.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID ", ReqStru.LoginID.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment ", ReqStru.Segment.Trim, ParameterDirection.Input)
            ' As in ClientRemarks, the result rests only on the Boolean of ExecuteStoredProcedure;
            ' only the success message differs.
            If cADO.ExecuteStoredProcedure(ConnectionString) Then
                f_Ret.bStatus = True
                f_Ret.Msg = "Amount is Save Successfully"
            Else
                f_Ret.bStatus = False
                f_Ret.Msg = " Failed to Save the Data"
            End If
            cADO = Nothing
            Return f_Ret
        Catch ex As Exception
            ErrorLog(ex)
            Return f_Ret
        End Try
    End Function
    ''' <summary>
    ''' Updates a stock entry for a client through the stock-update procedure, sending four trimmed
    ''' text inputs together with an integer and a money value taken from the request unchanged.
    ''' </summary>
    Public Function StockUpdate(ByVal ReqStru As stStockUpdate) As FuncResponse
        Dim f_Ret As New FuncResponse
        Dim oFuncResp As New FuncResponse
        Dim cADO As clsADO
        Try
            cADO = New clsADO
            cADO.BuildNewSQLCommand(g_SP_Name_PROC_StockUpdate)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", ReqStru.ClientCode.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", ReqStru.ScripName.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", ReqStru.Type.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID ", ReqStru.LoginID.Trim, ParameterDirection.Input)
            ' bod and rate get no checks here, so any range limit on them is whatever clsADO and
            ' the procedure apply when the values are converted to Int and Money.
            cADO.AddParameterToSQLCommand(SqlDbType.Int, "@BOD ", ReqStru.bod, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.Money, "@Rate ", ReqStru.rate, ParameterDirection.Input)
            If cADO.ExecuteStoredProcedure(ConnectionString) Then
                f_Ret.bStatus = True
                f_Ret.Msg = "Stock is Update Successfully"
            Else
                f_Ret.bStatus = False
                f_Ret.Msg = " Failed to Update the Data"
            End If
            cADO = Nothing
            Return f_Ret
        Catch ex As Exception
            ErrorLog(ex)
            Return f_Ret
        End Try
    End Function
    ''' <summary>
    ''' Reads the amount details for one client, login and segment, and hands the table back in
    ''' oRetObject.
    ''' </summary>
    Public Function clientAmountDetails(ByVal ReqStru As stClientRemarksRequest) As FuncResponse
        Dim f_Ret As New FuncResponse
        Dim oFuncResp As New FuncResponse
        Dim cADO As clsADO
        Dim dt As DataTable
        Try
            cADO = New clsADO
            cADO.BuildNewSQLCommand(g_SP_Name_PROC_clientAmountDetails)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", ReqStru.ClientCode.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID ", ReqStru.LoginID.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment ", ReqStru.Segment.Trim, ParameterDirection.Input)
            dt = cADO.GetDataTableFromSP(ConnectionString)
            ' bStatus is set True before the table is inspected. A missing table and an empty one
            ' therefore both return True with Msg and oRetObject unset, and only a table with at
            ' least one row is attached. Callers must test oRetObject, not bStatus, to know
            ' whether data came back.
            f_Ret.bStatus = True
            If Not IsNothing(dt) Then
                If dt.Rows.Count < 1 Then
                Else
                    f_Ret.bStatus = True
                    f_Ret.Msg = ""
                    f_Ret.oRetObject = dt
                End If
                cADO = Nothing
            End If
            Return f_Ret
        Catch ex As Exception
            ErrorLog(ex)
            Return f_Ret
        End Try
    End Function
    Public Function GetScripNames(ByVal ReqStru As stClientRemarksRequest) As FuncResponse
        Dim f_Ret As New FuncResponse
        Dim oFuncResp As New FuncResponse
        Dim cADO As clsADO
        Dim dt As DataTable
        Try
            cADO = New clsADO
            cADO.BuildNewSQLCommand(g_SP_Name_PROC_GetScripNames)

            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID ", ReqStru.LoginID.Trim, ParameterDirection.Input)
            dt = cADO.GetDataTableFromSP(ConnectionString)
            ' As in clientAmountDetails, True here only means that the fetch did not throw; an
            ' empty or missing table leaves oRetObject unset.
            f_Ret.bStatus = True
            If Not IsNothing(dt) Then
                If dt.Rows.Count < 1 Then
                Else
                    f_Ret.bStatus = True
                    f_Ret.Msg = ""
                    f_Ret.oRetObject = dt
                End If
                cADO = Nothing
            End If
            Return f_Ret
        Catch ex As Exception
            ErrorLog(ex)
            Return f_Ret
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Reads the position rows for one client and packs the outcome into a new FuncResponse,
    ''' sending the trimmed code, segment and login along with the IsBod flag.
    ''' </summary>
    Public Function GetClientPositionData(ByVal stClPosnReq As ClientPositionDataRequest) As FuncResponse
        ' All the work, including the creation of clsADO, sits inside Try, so any failure yields
        ' the fixed failure response from the Catch rather than a partly filled FunResp.
        Try
            Dim dt As DataTable
            Dim cADO As clsADO
            Dim FunResp As New FuncResponse
            cADO = New clsADO
            cADO.BuildNewSQLCommand(g_SP_Proc_ClientPositionData)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClPosnReq.ClientCode.Trim, ParameterDirection.Input)
            ' IsBod is sent as a SmallInt, so the value in the request has to fit that type.
            cADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@IsBOD", stClPosnReq.IsBod, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClPosnReq.Segment.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClPosnReq.LoginID.Trim, ParameterDirection.Input)

            dt = cADO.GetDataTableFromSP(ConnectionString)
            ' bStatus starts False and becomes True only when the table has at least one row. Rows
            ' give True with the table in oRetObject. An empty table gives False with a not-found
            ' message, and Nothing gives False with an unable-to-get message. Callers can thus
            ' tell an absence of data from a failed fetch.
            FunResp.bStatus = False

            If Not IsNothing(dt) Then
                If Not dt.Rows.Count < 1 Then
                    FunResp.bStatus = True
                    FunResp.Msg = ""
                    FunResp.oRetObject = dt
                Else
                    FunResp.bStatus = False
                    FunResp.Msg = " Client Position Data Not found "
                End If
            Else
                FunResp.Msg = " Unable to Get Client Position Data."
            End If
            cADO = Nothing
            Return FunResp

        Catch ex As Exception
            ErrorLog(ex)
            ' A new response is built here because FunResp is declared inside the Try block and
            ' cannot be reached from the Catch.
            Return New FuncResponse With {
                .bStatus = False,
                .Msg = " Failed to Process Get Client Position Data."
            }
        End Try
    End Function


    Public Function GetNseCommClientPosition(ByVal stClPosnReq As ClientPositionDataRequest) As FuncResponse
        Try
            Dim dt As DataTable
            Dim cADO As clsADO
            Dim FunResp As New FuncResponse
            cADO = New clsADO
            cADO.BuildNewSQLCommand(g_SP_Proc_NseCommClientPosition)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClPosnReq.ClientCode.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@IsBOD", stClPosnReq.IsBod, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClPosnReq.Segment.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClPosnReq.LoginID.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", stClPosnReq.Filter.Trim, ParameterDirection.Input)

            dt = cADO.GetDataTableFromSP(ConnectionString)
            FunResp.bStatus = False

            If Not IsNothing(dt) Then
                If Not dt.Rows.Count < 1 Then
                    FunResp.bStatus = True
                    FunResp.Msg = ""
                    FunResp.oRetObject = dt
                Else
                    FunResp.bStatus = False
                    FunResp.Msg = " Client NseCommClientPosition Not found "
                End If
            Else
                FunResp.Msg = " Unable to Get NseCommClientPosition Data."
            End If
            cADO = Nothing
            Return FunResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {
                .bStatus = False,
                .Msg = " Failed to Process Get NseCommClientPosition Data."
            }
        End Try
    End Function

    ''' <summary>
    ''' Mirrors GetNseCommClientPosition for the BseCommClientPosition procedure: the inputs, the
    ''' row check and the three outcomes match, and only the procedure name and the message texts
    ''' differ.
    ''' </summary>
    Public Function GetBseCommClientPosition(ByVal stClPosnReq As ClientPositionDataRequest) As FuncResponse
        Try
            Dim dt As DataTable
            Dim cADO As clsADO
            Dim FunResp As New FuncResponse
            cADO = New clsADO
            cADO.BuildNewSQLCommand(g_SP_Proc_BseCommClientPosition)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClPosnReq.ClientCode.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@IsBOD", stClPosnReq.IsBod, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClPosnReq.Segment.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClPosnReq.LoginID.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Filter", stClPosnReq.Filter.Trim, ParameterDirection.Input)

            dt = cADO.GetDataTableFromSP(ConnectionString)
            FunResp.bStatus = False

            If Not IsNothing(dt) Then
                If Not dt.Rows.Count < 1 Then
                    FunResp.bStatus = True
                    FunResp.Msg = ""
                    FunResp.oRetObject = dt
                Else
                    FunResp.bStatus = False
                    FunResp.Msg = " Client BseCommClientPosition Not found "
                End If
            Else
                FunResp.Msg = " Unable to Get BseCommClientPosition Data."
            End If
            cADO = Nothing
            Return FunResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {
                .bStatus = False,
                .Msg = " Failed to Process Get bseCommClientPosition Data."
            }
        End Try
    End Function

    ''' <summary>
    ''' Same inputs and outcomes as GetClientPositionData, with the same message texts, so Msg alone
    ''' cannot show which of the two methods produced a not-found result; only the procedure
    ''' differs.
    ''' </summary>
    Public Function GetClientPositionSLBM(ByVal stClPosnReq As ClientPositionDataRequest) As FuncResponse
        Try
            Dim dt As DataTable
            Dim cADO As clsADO
            Dim FunResp As New FuncResponse
            cADO = New clsADO
            cADO.BuildNewSQLCommand(g_SP_Proc_ClientPositionSLBM)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClPosnReq.ClientCode.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@IsBOD", stClPosnReq.IsBod, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClPosnReq.Segment.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClPosnReq.LoginID.Trim, ParameterDirection.Input)

            dt = cADO.GetDataTableFromSP(ConnectionString)
            FunResp.bStatus = False

            If Not IsNothing(dt) Then
                If Not dt.Rows.Count < 1 Then
                    FunResp.bStatus = True
                    FunResp.Msg = ""
                    FunResp.oRetObject = dt
                Else
                    FunResp.bStatus = False
                    FunResp.Msg = " Client Position Data Not found "
                End If
            Else
                FunResp.Msg = " Unable to Get Client Position Data."
            End If
            cADO = Nothing
            Return FunResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {
                .bStatus = False,
                .Msg = " Failed to Process Get Client Position Data."
            }
        End Try
    End Function

    ''' <summary>
    ''' Repeats the GetClientPositionData flow against the g_SP_Proc_ClientPositionDataMCXSX
    ''' procedure, with the same four inputs and the same messages.
    ''' </summary>
    Public Function GetClientPositionMCXSXFNOData(ByVal stClPosnReq As ClientPositionDataRequest) As FuncResponse
        Try
            Dim dt As DataTable
            Dim cADO As clsADO
            Dim FunResp As New FuncResponse
            cADO = New clsADO
            cADO.BuildNewSQLCommand(g_SP_Proc_ClientPositionDataMCXSX)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stClPosnReq.ClientCode.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@IsBOD", stClPosnReq.IsBod, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", stClPosnReq.Segment.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stClPosnReq.LoginID.Trim, ParameterDirection.Input)

            dt = cADO.GetDataTableFromSP(ConnectionString)
            FunResp.bStatus = False

            If Not IsNothing(dt) Then
                If Not dt.Rows.Count < 1 Then
                    FunResp.bStatus = True
                    FunResp.Msg = ""
                    FunResp.oRetObject = dt
                Else
                    FunResp.bStatus = False
                    FunResp.Msg = " Client Position Data Not found "
                End If
            Else
                FunResp.Msg = " Unable to Get Client Position Data."
            End If
            cADO = Nothing
            Return FunResp

        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {
                .bStatus = False,
                .Msg = " Failed to Process Get Client Position Data."
            }
        End Try
    End Function

    ''' <summary>
    ''' Takes plain strings and a Boolean instead of a request structure, and uses IsBOD to pick one
    ''' of two procedures before the shared call.
    ''' </summary>
    Public Function getClientPositionCF(ByVal pClientCode As String, ByVal pLoginID As String, ByVal pSegment As String, ByVal IsBOD As Boolean) As FuncResponse
        Try
            Dim FunResp As New FuncResponse
            Dim cADO As New clsADO
            Dim stFundDetails As New stClientDetails
            Dim dt As DataTable
            Dim sp As String

            ' For example, IsBOD True runs g_SP_Name_Proc_ClientPositionBodCF and False runs
            ' g_SP_Proc_ClientPositionIntCF. Both receive the same three trimmed inputs, and no
            ' IsBOD parameter is sent because the choice is already carried by the procedure name.
            If IsBOD Then
                sp = g_SP_Name_Proc_ClientPositionBodCF
            Else
                sp = g_SP_Proc_ClientPositionIntCF
            End If

            cADO.BuildNewSQLCommand(sp)
            ' If any of the three strings is Nothing, Trim throws and the Catch returns its
            ' failure response.
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", pClientCode.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", pSegment.Trim, ParameterDirection.Input)
            cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", pLoginID.Trim, ParameterDirection.Input)

            dt = cADO.GetDataTableFromSP(ConnectionString)
            FunResp.bStatus = False

            If Not IsNothing(dt) Then
                If Not dt.Rows.Count < 1 Then
                    FunResp.bStatus = True
                    FunResp.Msg = ""

                    ' Unlike the other position readers, this one wraps the table in an
                    ' stClientDetails through its dtClientData field, so callers must read
                    ' oRetObject as stClientDetails rather than as a DataTable.
                    stFundDetails.dtClientData = dt
                    FunResp.oRetObject = stFundDetails
                Else
                    ' bStatus keeps the False set above, and only the message marks the empty
                    ' table.
                    FunResp.Msg = " Client Position Not found "
                End If
            Else
                FunResp.Msg = " Unable to get Client Position Details."
            End If
            cADO = Nothing
            Return FunResp
        Catch ex As Exception
            ErrorLog(ex)
            Return New FuncResponse With {
                .bStatus = False,
                .Msg = " Failed to Process get Client Position details."
            }
        End Try
    End Function


    ''' <summary>
    ''' Returns the table as fetched, including an empty one. It returns Nothing on a missing
    ''' table or any exception, and an exception is passed to ErrorLog first.
    ''' </summary>
    Public Function getMaalClientData(ByVal stDtDetails As ClientPosnRequest) As DataTable
        ' The procedure name is written out as a literal here, unlike the earlier methods, and
        ' only the login and the client code are sent.
        Try
            Dim dtA As New DataTable
            Dim cRMSADO As New clsADO
            Dim dt As DataTable
            Dim MaalClientData As String = ""
            Dim sqltext As String = ""

            cRMSADO.BuildNewSQLCommand("Proc_MaalPhodoClientDataAnalysisVal")
            cRMSADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)
            cRMSADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stDtDetails.ClientCode.Trim, ParameterDirection.Input)
            dt = cRMSADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dt) Then
                Return dt
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim fResp As New FuncResponse
            fResp.bStatus = False
            fResp.Msg = "Failed to Process Client Analysis Data"
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Works like getMaalClientData, with the same handling of empty tables and failures, but runs
    ''' the procedure whose name ends in Val1.
    ''' </summary>
    Public Function getMaalClientData1(ByVal stDtDetails As ClientPosnRequest) As DataTable
        Try
            Dim dtA As New DataTable
            Dim cRMSADO As New clsADO
            Dim dt As DataTable
            Dim MaalClientData As String = ""
            Dim sqltext As String = ""

            cRMSADO.BuildNewSQLCommand("Proc_MaalPhodoClientDataAnalysisVal1")
            cRMSADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDtDetails.LoginID.Trim, ParameterDirection.Input)
            cRMSADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stDtDetails.ClientCode.Trim, ParameterDirection.Input)
            dt = cRMSADO.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dt) Then
                Return dt
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Dim fResp As New FuncResponse
            fResp.bStatus = False
            fResp.Msg = "Failed to Process Client Analysis Data"
            Return Nothing
        End Try
    End Function

    Public Function getMaalPhodoFileData(ByVal stDTDetails As ClientPosnRequest) As DataSet
        Try
            Dim dtA As New DataTable
            Dim cRMSADO As New clsADO
            Dim ds As New DataSet
            Dim dt As DataTable
            Dim dt1 As DataTable
            Dim dt2 As DataTable
            Dim dt3 As DataTable
            Dim dt4 As DataTable
            Dim dt5 As DataTable
            Dim dt6 As DataTable
            Dim MaalClientData As String = ""
            Dim sqltext As String = ""

            ' One cRMSADO serves all seven calls. Each block starts with BuildNewSQLCommand and
            ' then adds its own @LoginID, and any new block should keep that build-then-add order.
            cRMSADO.BuildNewSQLCommand("Proc_T7ClientI")
            cRMSADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDTDetails.LoginID.Trim, ParameterDirection.Input)
            dt = cRMSADO.GetDataTableFromSP(ConnectionString)
            ' TableName is set directly on the result, so a call that yields Nothing throws here
            ' and the Catch returns Nothing for the whole set; a partly built DataSet never
            ' reaches the caller.
            dt.TableName = "BasketOrder"

            cRMSADO.BuildNewSQLCommand("Proc_T7ClientII")
            cRMSADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDTDetails.LoginID.Trim, ParameterDirection.Input)
            dt1 = cRMSADO.GetDataTableFromSP(ConnectionString)
            dt1.TableName = "T7-ClientSelection"

            cRMSADO.BuildNewSQLCommand("Proc_T7ClientIII")
            cRMSADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDTDetails.LoginID.Trim, ParameterDirection.Input)
            dt2 = cRMSADO.GetDataTableFromSP(ConnectionString)
            dt2.TableName = "T7-ClientStock"

            cRMSADO.BuildNewSQLCommand("Proc_T7ClientIV")
            cRMSADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDTDetails.LoginID.Trim, ParameterDirection.Input)
            dt3 = cRMSADO.GetDataTableFromSP(ConnectionString)
            dt3.TableName = "T7-ClientSummary"

            cRMSADO.BuildNewSQLCommand("Proc_T7ClientV")
            cRMSADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDTDetails.LoginID.Trim, ParameterDirection.Input)
            dt4 = cRMSADO.GetDataTableFromSP(ConnectionString)
            dt4.TableName = "BSEFORMAT"

            cRMSADO.BuildNewSQLCommand("Proc_T7ClientVI")
            cRMSADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDTDetails.LoginID.Trim, ParameterDirection.Input)
            dt5 = cRMSADO.GetDataTableFromSP(ConnectionString)
            dt5.TableName = "NSECash"

            cRMSADO.BuildNewSQLCommand("Proc_T7ClientVII")
            cRMSADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stDTDetails.LoginID.Trim, ParameterDirection.Input)
            dt6 = cRMSADO.GetDataTableFromSP(ConnectionString)
            dt6.TableName = "NFOtest"

            ' Tables are added in call order, so index 0 is BasketOrder and index 6 is NFOtest.
            ' The seven names are distinct, as a DataSet requires; a repeated name would make Add
            ' throw.
            ds.Tables.Add(dt)
            ds.Tables.Add(dt1)
            ds.Tables.Add(dt2)
            ds.Tables.Add(dt3)
            ds.Tables.Add(dt4)
            ds.Tables.Add(dt5)
            ds.Tables.Add(dt6)
            If Not IsNothing(ds) Then
                Return ds
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' A failure in any of the seven fetches or in the adds is logged once and reaches the
            ' caller only as Nothing.
            ErrorLog(ex)
            Dim fResp As New FuncResponse
            fResp.bStatus = False
            fResp.Msg = "Failed to Process Client Analysis Data"
            Return Nothing
        End Try
    End Function
End Class
