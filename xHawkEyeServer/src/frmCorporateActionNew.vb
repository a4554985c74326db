' Lets an operator pick an underlying, see its stored adjustment factor, choose a corporate action
' type, save the entry and then run the corporate action processing, all through clsADO calls
' against g_sConnStr. Load fills the underlying list, checks whether processing may start and
' binds the grid. Choosing an underlying stores its text in Underlying, which GetData reads to
' fetch the current factor. Saving refreshes the grid and the process-button check. Each event
' handler catches its exceptions and logs them through ClassLibrary.ErrorLog instead of letting
' them reach the user.
Imports ClassLibrary
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Grid

Public Class frmCorporateActionNew

    Public tempScripName As String
    ''' <summary>
    ''' Set only when an underlying is selected and read by GetData, so GetData must not run before
    ''' a selection.
    ''' </summary>
    Private Underlying As String
    ''' <summary>
    ''' Form-level table that only CraeteGrid fills with columns; the methods below declare their
    ''' own local dt, which hides this one.
    ''' </summary>
    Dim dt As DataTable

    ''' <summary>
    ''' Column names used by CraeteGrid as name, field name and caption alike.
    ''' </summary>
    Public Const cUnderlying As String = "Underlying"
    Public Const cAdjstFactor As String = "AdjstFactor"
    Public Const cCorpActType As String = "CorpActType"
    Public Const cDataDate As String = "DataDate"
    Public Const cCorpActStatus As String = "CorpActStatus"

    ''' <summary>
    ''' Order matters: btnProcess is disabled before Validate runs, because Validate can only switch
    ''' it on. Update and the factor box stay off until the user makes selections.
    ''' </summary>
    Private Sub frmCorporateActionNew_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            dt = New DataTable

            CType(GridControl1.MainView, GridView).OptionsView.ShowGroupPanel = False

            btnProcess.Enabled = False

            PopulateUnderlyingData()

            ' Calls this form's private Validate below, which hides the inherited Validate, so
            ' this runs the status check rather than control validation.
            Validate()
            PopulateGrid()

            btnUpdate.Enabled = False

            xtbadjFctr.Enabled = False

        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        Try

            ' Convert.ToString turns a missing selection into an empty string, so no selection
            ' fails the check instead of throwing. And evaluates all three tests.
            If Convert.ToString(cmbUnderlying.SelectedItem) <> "" And Convert.ToString(CmbCorpActnType.SelectedItem) <> "" And xtbadjFctr.Text <> "" Then
                UpdateData()
            Else
                MsgBox("Please insert values in all fields")
            End If

        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try

    End Sub

    Private Sub ChangeStateUpdate()

        Try

            ' A missing selection makes SelectedItem Nothing, so ToString throws and the exception
            ' is only logged.
            btnUpdate.Enabled = cmbUnderlying.SelectedItem.ToString <> ""

        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmCorporateActionNew_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            Me.Dispose()
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub

    Private Sub cmbUnderlying_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbUnderlying.SelectedIndexChanged
        Try


            ' Cleared first, so a failed lookup leaves the box empty instead of showing the
            ' previous underlying's factor.
            xtbadjFctr.Text = ""


            If cmbUnderlying.Text <> "" Then
                Dim nInstrumentType As Integer = CInt(CType(Me.cmbUnderlying.SelectedItem, clsValDescPair).Value)
                ' The selected pair's ToString is the underlying text that GetData and the stored
                ' procedures receive.
                Underlying = cmbUnderlying.SelectedItem.ToString
            End If


            ' Runs a check procedure for the new underlying before the factor is read; its result
            ' table is not examined.
            ChngStateUNDO1()

            btnUpdate.Enabled = True

            Dim mydt As DataTable
            mydt = GetData()

            ' Shows the first column of the first row, AdjustFactor, which the query already maps
            ' from NULL to 0. With no matching row the box shows "0".
            If Not mydt Is Nothing AndAlso mydt.Rows.Count > 0 Then
                xtbadjFctr.Text = mydt.Rows(0)(0)
            Else
                xtbadjFctr.Text = "0"
            End If

        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub

    Public Function GetData() As DataTable
        Dim clsADO As New clsADO
        Dim strSQL As String = ""

        ' Single quotes are doubled so a name containing an apostrophe stays inside the string
        ' literal. RevsFactor is fetched, but callers here read only column 0.
        strSQL = "SELECT ISNULL(AdjustFactor,0) AdjustFactor,ISNULL(RevsFactor,0) RevsFactor FROM CorporateActionNew WITH(NOLOCK) WHERE UNDERLYING = '" & Replace(Underlying, "'", "''") & "' "
        Return clsADO.GetDataTable(strSQL, g_sConnStr)
    End Function

    Private Sub xtbadjFctr_TextChanged(sender As Object, e As EventArgs) Handles xtbadjFctr.TextChanged
        ' Fires on programmatic changes too, so the selection handler's writes to the box also
        ' enable it.
        xtbadjFctr.Enabled = True
    End Sub

    Private Sub CmbCorpActnType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbCorpActnType.SelectedIndexChanged
        Try

            xtbadjFctr.Enabled = True
            xtbadjFctr.ReadOnly = False

            xtbadjFctr.Editable = True

        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the processing procedure with no parameters and reports success or failure by message
    ''' box.
    ''' </summary>
    Private Sub btnProcess_Click(sender As Object, e As EventArgs) Handles btnProcess.Click
        Try

            Dim clsADO As New clsADO
            clsADO.BuildNewSQLCommand("Proc_ProcessCorporateActFNO")

            If clsADO.ExecuteStoredProcedure(g_sConnStr) Then
                MsgBox("Corporate Action Process Successfully")
            Else
                MsgBox("Error in Applying Corporate Action")
                Exit Sub
            End If

        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub
#Region "Procedures/Function"

    Private Sub PopulateUnderlyingData()
        Try

            Dim objclsADO As New clsADO
            objclsADO.BuildNewSQLCommand("PROC_UnderLyingDataNew")

            Dim dt As DataTable
            dt = objclsADO.GetDataTableFromSP(g_sConnStr)

            If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                For nCount As Integer = 0 To dt.Rows.Count - 1
                    ' Each item keeps MktLot as its value and the trimmed Name as its description.
                    cmbUnderlying.Items.Add(New clsValDescPair(dt.Rows(nCount).Item("MktLot"), dt.Rows(nCount).Item("Name").ToString.Trim))
                Next
            End If

            objclsADO = Nothing
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub

    Private Sub UpdateData()
        Try
            Dim objclsADO As New clsADO

            objclsADO.BuildNewSQLCommand("Proc_InsertCorporateActFNO")
            objclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Underlying", cmbUnderlying.SelectedItem.ToString, ParameterDirection.Input)
            ' Sent as trimmed text. btnUpdate_Click only checks that it is non-empty, not that it
            ' is numeric.
            objclsADO.AddParameterToSQLCommand(SqlDbType.Decimal, "@iADjuFact", xtbadjFctr.Text.Trim, ParameterDirection.Input)
            objclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@CorpActType", CmbCorpActnType.SelectedItem.ToString, ParameterDirection.Input)

            If objclsADO.ExecuteStoredProcedure(g_sConnStr) Then
                MsgBox("Corporate Action Applied Successfully")
                ' Refreshing and then re-checking status lets btnProcess become enabled once the
                ' saved entries allow processing.
                PopulateGrid()
                Validate()
            Else
                MsgBox("Error in Applying Corporate Action")
            End If

            objclsADO = Nothing


            ' Runs whether or not the save succeeded.
            ChngStateUNDO()

        Catch ex As Exception
            MsgBox("Failed to Apply Corporate Action")
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub

    Private Sub Validate()
        Try
            Dim objclsADO As New clsADO

            objclsADO.BuildNewSQLCommand("Proc_CheckCorporateActFNO")

            Dim dt As DataTable

            dt = objclsADO.GetDataTableFromSP(g_sConnStr)

            If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                ' Only a first-row Status of "Y" enables processing. Nothing here disables the
                ' button again, so once enabled it stays enabled while the form is open.
                If dt.Rows(0)("Status").ToString = "Y" Then
                    btnProcess.Enabled = True
                End If
            End If

            objclsADO = Nothing
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub

    Private Sub ChngStateUNDO()
        Try
            ' A missing selection makes SelectedItem Nothing, so ToString throws and the exception
            ' is logged. The procedure's result is discarded.
            If cmbUnderlying.SelectedItem.ToString <> "" Then

                Dim objclsADO As New clsADO
                objclsADO.BuildNewSQLCommand("proc_ValidateDataNew")

                objclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Underlying", cmbUnderlying.SelectedItem.ToString, ParameterDirection.Input)

                Dim dt As DataTable

                dt = objclsADO.GetDataTableFromSP(g_sConnStr)


                objclsADO = Nothing
            Else

            End If

        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub

    Private Sub ChngStateUNDO1()
        Try
            ' Same guard as ChngStateUNDO, but calls the date check procedure. Its result table is
            ' also discarded.
            If cmbUnderlying.SelectedItem.ToString <> "" Then

                Dim objclsADO As New clsADO
                objclsADO.BuildNewSQLCommand("proc_ValidateDatadate")

                objclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Underlying", cmbUnderlying.SelectedItem.ToString, ParameterDirection.Input)

                Dim dt As DataTable

                dt = objclsADO.GetDataTableFromSP(g_sConnStr)


                objclsADO = Nothing
            Else

            End If

        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one typed DataColumn per array entry to the form-level dt. A second call would try to
    ''' add duplicate column names, which DataTable rejects with an exception that is then logged.
    ''' </summary>
    Private Sub CraeteGrid()

        Try

            Dim objColumn As BandedGridColumn
            Dim sGridColumn(,) As Object = New Object(,) {{cUnderlying, GetType(String)}, _
                                                          {cAdjstFactor, GetType(Double)}, _
                                                          {cCorpActType, GetType(String)}, _
                                                          {cDataDate, GetType(String)}, _
                                                          {cCorpActStatus, GetType(String)}}

            ' GetUpperBound(0) is 4 for the five rows, so the loop runs for indexes 0 through 4.
            For nCtr As Integer = 0 To sGridColumn.GetUpperBound(0)

                objColumn = New BandedGridColumn
                objColumn.Name = sGridColumn(nCtr, 0)
                objColumn.FieldName = sGridColumn(nCtr, 0)
                objColumn.Caption = sGridColumn(nCtr, 0)

                dt.Columns.Add(New DataColumn(sGridColumn(nCtr, 0), sGridColumn(nCtr, 1)))

            Next

        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Each call binds a freshly fetched table, replacing the previous data source, and then makes
    ''' the main view read-only.
    ''' </summary>
    Private Sub PopulateGrid()
        Try

            Dim clsADO As New clsADO

            clsADO.BuildNewSQLCommand("Proc_ShowCorporateActFNO")



            Dim dt As DataTable

            dt = clsADO.GetDataTableFromSP(g_sConnStr)

            GridControl1.DataSource = dt

            clsADO = Nothing

            CType(GridControl1.MainView, GridView).OptionsBehavior.Editable = False

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

#End Region

End Class
