' The form lets a user edit the priority, value and amount unit of each PledgeCompany row, save
' all rows in one transaction, and start the stored procedures for the pledge, unpledge, MTF
' pledge, wipe-out and revert processes. On load, GetData binds the grid to dtNew and GetStatus
' shows the latest PledgeProcess time from XtremLog. btnUpdate reads the edited values back from
' dtNew, because the grid edits that same table, and checks them before it writes anything. The
' pledge, unpledge and MTF buttons call GetStatus after they run so the label shows the newest log
' entry.
Imports System.Data.SqlClient
Imports xHawkEyeDataLayer
Imports ClassLibrary
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures.mdlStructures

Public Class frmPledgeSettings

    ''' <summary>
    ''' dt receives GetData's return value, which is the same DataTable object as dtNew, or Nothing
    ''' if loading failed.
    ''' </summary>
    Dim dt As DataTable
    Dim dtNew As New DataTable
    ''' <summary>
    ''' Receives its connection string through the ConnectionString property setter.
    ''' </summary>
    Public g_oClsUser As New clsUser

   
    Private Sub frmPledgeSettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            g_oMDIRiskPert.mnuTools_PledgeSettings.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmPledgeSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' For client type "SHI" the two extra checkboxes are shown, controls are moved down
            ' and the form is enlarged to make room. Those checkboxes supply @Filter and @Filter1
            ' in btnProc1_Click.
            If gblVar.ClientType = "SHI" Then
                chkCredit.Visible = True
                chkDebitAll.Visible = True

                btnUpdate.Location = New System.Drawing.Point(9, 219)
                btnUpdate.Location = New System.Drawing.Point(105, 219)
                btnProc1.Location = New System.Drawing.Point(9, 250)
                btnProc1.Location = New System.Drawing.Point(105, 250)
                btnProc1.Location = New System.Drawing.Point(9, 279)
                lblStatus.Location = New System.Drawing.Point(10, 311)
                Me.Size = New System.Drawing.Size(254, 371)
            End If

            ' The unit choices stored in each row's AmountIn column; GetData then selects the unit
            ' of the first row.
            cmb_ValuesIn.Items.Add("Crore")
            cmb_ValuesIn.Items.Add("Lakh")
            cmb_ValuesIn.Items.Add("10Thousand")

            ' GetData must run first, because it binds the grid and sets the unit combo before the
            ' status label is filled.
            dt = GetData()
            FillBaseCapitalData(dt)
            GetStatus()

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Function GetData() As DataTable
        Try

            Dim oClsADO As New clsADO

            Dim strSql As String = ""
            ' Sorting by Priority fixes the row order of dtNew, and btnUpdate_Click walks the grid
            ' rows by that same index.
            strSql = "SELECT CompanyName,CompanyNo,Priority,AmountIn,Value FROM PledgeCompany WITH(NOLOCK) ORDER BY Priority"
            dtNew = oClsADO.GetDataTable(strSql, g_sConnStr)

            ' The columns are cleared and the grid is bound to an empty table first, so the
            ' columns are rebuilt from the schema of dtNew.
            GridView1.Columns.Clear()
            GridView1.PopulateColumns(New Object)

            grdPledgeSettings.DataSource = New DataTable
            grdPledgeSettings.RefreshDataSource()
            grdPledgeSettings.ShowOnlyPredefinedDetails = False

            grdPledgeSettings.DataSource = dtNew

            GridView1.BestFitColumns()

            ' Every column is made editable so that user edits are written into the bound dtNew
            ' rows.
            For iCtr As Integer = 0 To GridView1.Columns.Count - 1
                Me.GridView1.OptionsBehavior.Editable = True
                Me.GridView1.Columns(iCtr).OptionsColumn.AllowEdit = True
            Next

            ' Only the first row's AmountIn is shown. If the table is empty, Rows(0) throws, the
            ' error is logged and Nothing is returned, while the grid stays bound to the empty
            ' dtNew.
            cmb_ValuesIn.Text = CStr(dtNew.Rows(0).Item("AmountIn"))
            Return dtNew

        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Private Function FillBaseCapitalData(ByVal dt As DataTable) As Boolean
        Try

            ' VB array bounds are inclusive, so (2, 1) gives three rows of two entries, one row
            ' each for CompanyName, Priority and Value.
            Dim arrCol(2, 1) As Object
            arrCol(0, 0) = "CompanyName"
            arrCol(0, 1) = "CompanyName"
            arrCol(1, 0) = "Priority"
            arrCol(1, 1) = "Priority"
            arrCol(2, 0) = "Value"
            arrCol(2, 1) = "Value"

            DrawGrid(arrCol)


            If Not dt Is Nothing Then

                With grdPledgeSettings

                End With

            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    Private Function DrawGrid(ByVal arrCol(,) As Object) As Boolean
        Try

            With grdPledgeSettings

            End With

        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The connection and transaction are opened before the loop so that the updates for all rows
    ''' commit together or are rolled back together.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Dim sqlconn As New SqlConnection(g_sConnStr)
        sqlconn.Open()
        Dim trans As SqlTransaction
        trans = sqlconn.BeginTransaction
        Dim sqlcmd As SqlCommand
        Try

            Dim oCP As ClientPosnRequest
            sqlcmd = sqlconn.CreateCommand
            sqlcmd.Connection = sqlconn
            sqlcmd.Transaction = trans

            With grdPledgeSettings

                Dim dtm1 As Double
                ' The loop indexes dtNew by grid row number, which assumes the grid shows the rows
                ' in the same order as dtNew.
                For RowCtr As Integer = 0 To GridView1.RowCount - 1

                    Dim dText As Double
                    ' A blank Value passes this check, but the Double conversion of that row
                    ' further down then throws, and the catch rolls back every row already
                    ' updated. On the "numbers only" exit the transaction is never committed, and
                    ' disposing the connection in Finally discards it.
                    If Double.TryParse(dtNew.Rows(RowCtr).Item("Value").ToString(), dText) = False Then
                        If dtNew.Rows(RowCtr).Item("Value").ToString() <> "" Then
                            MsgBox("Please Enter Numbers Only")
                            Exit Sub
                        End If
                    End If

                    Dim strCompName As String = ""

                    strCompName = CStr(dtNew.Rows(RowCtr).Item("CompanyName")).Trim

                    ' Each row's priority is compared with every earlier row. The rows were loaded in
                    ' Priority order, so equal priorities are normally next to each other. dtm1
                    ' starts at 0, so a first row with priority 0 is also rejected.
                    If dtm1 = CDbl(dtNew.Rows(RowCtr).Item("Priority")) Then
                        MsgBox("You Cannot Assign Same Priority")
                        trans.Rollback()
                        Exit Sub
                    End If
                    ' Example: priorities 1, 2, 1. The third row is compared with rows 0 and 1,
                    ' matches row 0, and the whole update is rolled back.
                    For PrevCtr As Integer = 0 To RowCtr - 1
                        If CDbl(dtNew.Rows(PrevCtr).Item("Priority")) = CDbl(dtNew.Rows(RowCtr).Item("Priority")) Then
                            MsgBox("You Cannot Assign Same Priority")
                            trans.Rollback()
                            Exit Sub
                        End If
                    Next
                    ' dtm1 keeps this row's priority for the next row's check and for the UPDATE
                    ' below.
                    dtm1 = dtNew.Rows(RowCtr).Item("Priority")

                    Dim CompVal As Double = dtNew.Rows(RowCtr).Item("Value")

                    Dim oCADO As New clsADO
                    Dim FR As New FuncResponse
                    FR.oRetObject = Nothing
                    FR.bStatus = False
                    ' Every row is written with the same AmountIn taken from the combo. Rows are
                    ' matched by trimmed CompanyName, and single quotes are doubled inside the
                    ' literals.
                    Dim sSQL As String = " Update PledgeCompany SET  AmountIn='" & cmb_ValuesIn.Text.Replace("'", "''") & "', Priority='" & dtm1 & "' ,Value='" & CompVal & "' WHERE CompanyName='" & strCompName.Replace("'", "''") & "'"

                    sqlcmd.CommandText = sSQL
                    sqlcmd.ExecuteNonQuery()
                    FR.bStatus = True

                Next

            End With

            ' The DataTable edits are marked as saved just before the transaction commits.
            dtNew.AcceptChanges()
            trans.Commit()

            MsgBox("Data Updated")

        Catch ex As Exception
            ' Any error in the loop undoes the updates already sent in this transaction.
            trans.Rollback()
            ErrorLog(ex)
        Finally
            sqlconn.Dispose()
        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Turns the radio buttons and checkboxes into 0/1 flags on a ClientPosnRequest, checks
    ''' XtremLog for a PledgeProcess entry dated today, and asks before running again.
    ''' </summary>
    Private Sub btnProc1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProc1.Click


        Try
            Dim oClsADO As New clsADO
            Dim oPR As New xHawkEyeStructures.mdlStructures.ClientPosnRequest

            ' If neither radio button is checked, iFromDate keeps its default value. It is sent as
            ' @PortfolioLimit, and iToDate is sent as @Source.
            If rbPortfolioLimit.Checked = True Then
                oPR.iFromDate = 0
            ElseIf rbNoScripLimit.Checked = True Then
                oPR.iFromDate = 1
            End If

            If rbManual.Checked = True Then
                oPR.iToDate = 0
            ElseIf rbSoftware.Checked = True Then
                oPR.iToDate = 1
            End If

            If chbBenUnPledge.Checked = True Then
                oPR.DP = 1
            Else
                oPR.DP = 0
            End If

            If chbPledgeConsider.Checked = True Then
                oPR.Eth = 1
            Else
                oPR.Eth = 0
            End If

            If chbCompLimit.Checked = True Then
                oPR.percent = 1
            Else
                oPR.percent = 0
            End If

            ' The filter flags are set only for "SHI", which is also the only case where they are
            ' sent to the procedure.
            If gblVar.ClientType = "SHI" Then
                If chkCredit.Checked = True Then
                    oPR.Filter = 1
                Else
                    oPR.Filter = 0
                End If

                If chkDebitAll.Checked = True Then
                    oPR.Filter1 = 1
                Else
                    oPR.Filter1 = 0
                End If

            End If
            Dim sSQL As String

            ' Both dates are converted to style 106 (dd mon yyyy) strings, so the time of day is
            ' ignored and only today's log rows are counted.
            sSQL = "SELECT Count(*) from XtremLog(nolock) where LogName='PledgeProcess' and CONVERT(VARCHAR,DataDt,106) = CONVERT(VARCHAR,GETDATE(),106)"
            Dim iCount As Integer
            iCount = oClsADO.ExecuteScalarQuery(sSQL, g_sConnStr)

            Dim BuildProcess As Integer = 0
            ' Any nonzero count leads to the confirmation prompt. Answering Yes sets BuildProcess
            ' to 1, and No leaves it at 0, so the procedure is skipped.
            If iCount > 0 Then
                Dim answer = MsgBox("1st Allocation Process Already Done", MsgBoxStyle.YesNo)
                If answer = MsgBoxResult.Yes Then
                    BuildProcess = 1
                Else
                    BuildProcess = 0
                End If
            ElseIf iCount > 1 Then
                Dim answer = MsgBox("1st Allocation Process Already Done", MsgBoxStyle.YesNo)
                If answer = MsgBoxResult.Yes Then
                    BuildProcess = 1
                Else
                    BuildProcess = 0
                End If

            End If
            ' The value of the date picker is converted by D2N. It is sent as @Dt only for clients
            ' other than "SHI".
            oPR.DataWithZero = D2N(dtpProcDate.Value)

            ' The procedure runs when no run was logged today or when the user confirmed a repeat
            ' run.
            If BuildProcess = 1 Or iCount = 0 Then
                With oClsADO
                    ' "SHI" clients send only the two filter parameters. Other clients send the
                    ' date and the four flag parameters.
                    .BuildNewSQLCommand("Proc_PledgePROCESS0")
                    If gblVar.ClientType = "SHI" Then
                        .AddParameterToSQLCommand(SqlDbType.SmallInt, "@Filter", oPR.Filter, ParameterDirection.Input)
                        .AddParameterToSQLCommand(SqlDbType.SmallInt, "@Filter1", oPR.Filter1, ParameterDirection.Input)
                    Else
                        .AddParameterToSQLCommand(SqlDbType.Int, "@Dt", oPR.DataWithZero, ParameterDirection.Input)
                        .AddParameterToSQLCommand(SqlDbType.Int, "@UnPledged", oPR.DP, ParameterDirection.Input)
                        .AddParameterToSQLCommand(SqlDbType.Int, "@Pledged", oPR.Eth, ParameterDirection.Input)
                        .AddParameterToSQLCommand(SqlDbType.Int, "@CompLimit", oPR.percent, ParameterDirection.Input)
                        .AddParameterToSQLCommand(SqlDbType.Int, "@Source", oPR.iToDate, ParameterDirection.Input)
                        .AddParameterToSQLCommand(SqlDbType.Int, "@PortfolioLimit", oPR.iFromDate, ParameterDirection.Input)
                    End If
                    ' The returned table is not used; the call only executes the procedure.
                    .GetDataTableFromSP(g_sConnStr)
                End With

                MsgBox("Pledge Process Completed")
                GetStatus()
            Else
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox("ERROR")
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The setter also passes the value to g_oClsUser. The queries in this form use g_sConnStr
    ''' instead.
    ''' </summary>
    Private _ConnectionString As String
    Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
        Set(ByVal Value As String)
            _ConnectionString = Value
            g_oClsUser.ConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads the latest DataDt logged for PledgeProcess. Style 113 gives "dd mon yyyy
    ''' hh:mi:ss:mmm", and VARCHAR(20) cuts it to the first 20 characters, "dd mon yyyy hh:mi:ss".
    ''' On success bStatus is True; on failure Msg is set and the label keeps its previous text.
    ''' </summary>
    Public Function GetStatus() As FuncResponse
        Dim oFrOutput As New FuncResponse
        Try
            Dim sLastRunTime As String
            Dim oClsADO As New clsADO

            Dim sSQL As String = "SELECT CONVERT(VARCHAR(20),MAX(Datadt),113) FROM XtremLog WHERE LogName = 'PledgeProcess'"

            sLastRunTime = oClsADO.ExecuteScalarQuery(sSQL, g_sConnStr)
            oFrOutput.bStatus = True

            lblStatus.Text = " LAST RUNTIME : " & sLastRunTime

        Catch Err As Exception
            oFrOutput.Msg = " NOT UPDATED "
        End Try
        Return oFrOutput
    End Function

    Private Sub btnClose_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs Proc_UnPledgePROCESS0 by name, with no parameters and no confirmation, then refreshes
    ''' the last-run label.
    ''' </summary>
    Private Sub btnUnpledge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnpledge.Click
        Try

            Dim oClsADO As New clsADO
            Dim sSQL As String

            sSQL = "Proc_UnPledgePROCESS0"
            oClsADO.ExecuteNonQuery(sSQL, g_sConnStr)
            MsgBox("UnPledge Process Completed")
            GetStatus()

        Catch ex As Exception
            MsgBox("ERROR")
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs Proc_MTFPledgePROCESS0 the same way, with no parameters and no confirmation, then
    ''' refreshes the status label.
    ''' </summary>
    Private Sub btnProcMTF_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnProcMTF.Click
        Try
            Dim oClsADO As New clsADO
            Dim sSQL As String

            sSQL = "Proc_MTFPledgePROCESS0"
            oClsADO.ExecuteNonQuery(sSQL, g_sConnStr)
            MsgBox("MTF Pledge Process Completed")
            GetStatus()

        Catch ex As Exception
            MsgBox("ERROR")
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then passes LoginID from a newly created ClientPosnRequest rather
    ''' than from g_oClsUser. The status label is not refreshed afterwards.
    ''' </summary>
    Private Sub btnWipeOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWipeOut.Click
        Try
            Dim oCP As New ClientPosnRequest
            Dim oClsADO As New clsADO
            If MsgBox("Do you want to WipeOut Data ? ", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                With oClsADO
                    .BuildNewSQLCommand("Proc_PledgeWipeOut")
                    .AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", oCP.LoginID, ParameterDirection.Input)
                    .GetDataTableFromSP(g_sConnStr)
                End With
                MsgBox("Data is Wiped Out")

            Else
                Exit Sub
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation and runs Proc_RevertPledgeProcess with the same LoginID source as the
    ''' wipe-out, without refreshing the status label.
    ''' </summary>
    Private Sub btnRevert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRevert.Click
        Try
            Dim oCP As New ClientPosnRequest
            Dim oClsADO As New clsADO
            If MsgBox("Do You Want to Revert the Allocation Process", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                With oClsADO
                    .BuildNewSQLCommand("Proc_RevertPledgeProcess")
                    .AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginId", oCP.LoginID, ParameterDirection.Input)
                    .GetDataTableFromSP(g_sConnStr)
                End With
                MsgBox("Process is Reverted")

            Else
                Exit Sub
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
