' Records bonus and split corporate actions for a scrip, lists the stored actions in a grid and
' can reverse the action for a chosen scrip, all through stored procedures on g_sConnStr. On load
' the scrip list is filled for the selected segment, then the grid is loaded; changing the segment
' refills the scrip list. The save button checks the inputs, sends them to the database, reloads
' the grid and then clears the inputs. Double-clicking a grid row copies that row back into the
' inputs. Both close paths re-enable the main window's corporate action menu item.
Imports ClassLibrary

Partial Public Class frmCorporateAction

    Public g_iradio As Short
    Public g_dteffdate As Date

    ''' <summary>
    ''' Despite its name, this handles FormClosed, not FormClosing. It does the same menu re-enable
    ''' and Dispose as btnClose_Click, so closing with the window's own controls also leaves the
    ''' menu item usable.
    ''' </summary>
    Private Sub frmCorporateAction_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            g_oMDIRiskPert.mnuTools_CorporateAction.Enabled = True
            Dispose()
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Drag state for moving the form by pressing anywhere on its surface. The flag is set on a
    ''' left press and cleared on a left release; MouseDownX/Y keep the press point in the form's
    ''' client coordinates.
    ''' </summary>
    Private IsFormBeingDragged As Boolean = False
    Private MouseDownX As Integer
    Private MouseDownY As Integer

    Private Sub frmCorporateAction_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Try
            If e.Button = MouseButtons.Left Then
                IsFormBeingDragged = True

                'Get x and y coordinates of Cursor relative to
                'location of Form (Form's Top-Left corner)
                MouseDownX = e.X
                MouseDownY = e.Y
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmCorporateAction_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Try
            If e.Button = MouseButtons.Left Then
                IsFormBeingDragged = False
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmCorporateAction_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Try
            If IsFormBeingDragged Then
                Dim tmp As New Point()
                ' The offset of the cursor from the press point moves the form by the same amount.
                ' Example: form at (100,100), pressed at (10,10), cursor now at (15,12) gives a
                ' new location of (105,102).
                tmp.X = Me.Location.X + (e.X - MouseDownX)
                tmp.Y = Me.Location.Y + (e.Y - MouseDownY)
                Me.Location = tmp
                tmp = Nothing
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub


    Private Sub frmCorporateActionDetails_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The scrip list is filled before the grid, though with no segment chosen yet it gets
            ' no rows.
            Call PopulateUnderlyingData()
            Call getlistofcorporateaction()
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Needs a segment selected in ComboBox2. With none (the form's load, the reset after a save), the
    ''' segment is empty, no scrips come back and the scrip list stays as it was.
    ''' </summary>
    Private Sub PopulateUnderlyingData()

        Try
            Dim oclsADO As New clsADO
            Dim oData As DataTable
            Dim i As Integer
            With oclsADO
                .BuildNewSQLCommand("PROC_UnderLyingData")
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", Convert.ToString(ComboBox2.SelectedItem), ParameterDirection.Input)
                oData = .GetDataTableFromSP(g_sConnStr)
                ' Only a non-empty result clears and refills the list, so an empty or missing
                ' table keeps the old items.
                If IsNothing(oData) = False AndAlso oData.Rows.Count > 0 Then
                    cmbUnderlying.Items.Clear()
                    For i = 0 To oData.Rows.Count - 1
                        cmbUnderlying.Items.Add(oData.Rows(i)("Name"))
                    Next i
                End If
            End With

        Catch ex As Exception
            Call ErrorLog(ex)
        End Try

    End Sub

    Sub getlistofcorporateaction()
        Try
            Dim oclsADO As New clsADO
            Dim oData As DataTable
            Dim i As Integer
            With oclsADO
                .BuildNewSQLCommand("PROC_Getlistofcrpact")
                oData = .GetDataTableFromSP(g_sConnStr)
                ' As with the scrip list, an empty result keeps the grid's previous rows.
                If IsNothing(oData) = False AndAlso oData.Rows.Count > 0 Then
                    GridControl1.DataSource = Nothing
                    GridControl1.DataSource = oData
                End If
            End With

            ' Every column is made read-only even when the data was not replaced. Values are
            ' changed through the inputs above the grid, never in the grid itself.
            For i = 0 To GridView1.Columns.Count - 1
                GridView1.Columns(i).OptionsColumn.AllowEdit = False
            Next
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Dim strCorporateAction As String = ""
            ' The checks run in order and the first failure shows its message. RadioButton1 does
            ' not count as a choice of type, so a row with only it checked fails here.
            If cmbUnderlying.SelectedIndex = -1 Then
                MsgBox("Fill All Entries.")
            ElseIf rdbBonous.Checked = False And rdbSplit.Checked = False Then
                MsgBox("Fill All Entries.")
            ElseIf xtbRatioFrom.Text = "" Or xtbRatioTo.Text = "" Then
                MsgBox("Fill All Entries.")
            Else
                Dim cmbExchange As String

                cmbExchange = Nothing
                ComboBox21 = ComboBox2.SelectedItem.ToString
                cmbUnderlying1 = cmbUnderlying.SelectedItem.ToString

                If (rdbBonous.Checked = True) Then
                    strCorporateAction = "Bonus"
                End If
                If (rdbSplit.Checked = True) Then
                    strCorporateAction = "Split"
                End If

                ' Comparing dates without their time lets today pass, while earlier days are
                ' refused. The Exit Sub leaves before the reset at the end, so the user's entries
                ' stay in place.
                Dim dtPicker As Date = pickEffectiveDate.Value.Date
                If (dtPicker < Now.Date) Then
                    MsgBox("Selected date can not be Processed")
                    Exit Sub
                End If

                Dim oclsADO As New clsADO
                With oclsADO
                    .BuildNewSQLCommand("PROC_CoorporateActionnnew")
                    .AddParameterToSQLCommand(SqlDbType.VarChar, "@Underlying", cmbUnderlying1.ToString, ParameterDirection.Input)
                    .AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", ComboBox21.ToString, ParameterDirection.Input)
                    .AddParameterToSQLCommand(SqlDbType.VarChar, "@Exch", "All", ParameterDirection.Input)
                    ' The trimmed ratio text is passed as it is; turning it into a decimal is left
                    ' to clsADO.
                    .AddParameterToSQLCommand(SqlDbType.Decimal, "@RatioFrom", xtbRatioFrom.Text.Trim, ParameterDirection.Input)
                    .AddParameterToSQLCommand(SqlDbType.Decimal, "@RatioTo", xtbRatioTo.Text.Trim, ParameterDirection.Input)
                    .AddParameterToSQLCommand(SqlDbType.VarChar, "@CrpActValue", strCorporateAction.ToString, ParameterDirection.Input)
                    ' Both dates go through D2N to fit BigInt parameters. GridView1_DoubleClick
                    ' reverses this with N2D on the stored Effdate.
                    .AddParameterToSQLCommand(SqlDbType.BigInt, "@Datadate", D2N(Date.Now), ParameterDirection.Input)
                    .AddParameterToSQLCommand(SqlDbType.BigInt, "@Effdate", D2N(dtPicker), ParameterDirection.Input)
                    If (.ExecuteStoredProcedure(g_sConnStr, Nothing)) Then
                        MsgBox("Corporate action for scrip " & cmbUnderlying1.ToString.Trim & " Performed Successfully")
                    End If
                    ' The grid is reloaded whether or not the procedure reports success.
                    getlistofcorporateaction()
                End With
            End If
            ' This reset also runs after a failed check, so a "Fill All Entries." message clears
            ' what was typed.
            ComboBox1.SelectedIndex = -1
            ComboBox2.SelectedIndex = -1
            cmbUnderlying.SelectedIndex = -1
            rdbBonous.Checked = False
            rdbSplit.Checked = False
            RadioButton1.Checked = False
            pickEffectiveDate.Value = Now.Date
            xtbRatioFrom.Text = ""
            xtbRatioTo.Text = ""
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUndo.Click
        Try
            ' Only the scrip name is sent to proc_ReverseCrpAct. Segment, ratios and dates play no
            ' part in choosing what is reversed.
            Dim underlying As String = cmbUnderlying.SelectedItem.ToString.Trim
            Dim oclsADO As New clsADO
            If (MsgBox("Are you Sure Reverse Corporate Action for:" & underlying, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes) Then
                With oclsADO
                    .BuildNewSQLCommand("proc_ReverseCrpAct")
                    .AddParameterToSQLCommand(SqlDbType.VarChar, "@Underlying", cmbUnderlying.SelectedItem.ToString, ParameterDirection.Input)
                    If (.ExecuteStoredProcedure(g_sConnStr, Nothing)) Then
                        MsgBox("Corporate Action Reversed Successfuly")
                    End If
                    getlistofcorporateaction()
                End With
            Else
                ' Declining leaves everything unchanged and returns focus to the scrip list.
                cmbUnderlying.Focus()
            End If
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        g_oMDIRiskPert.mnuTools_CorporateAction.Enabled = True
        Dispose()
    End Sub

    Private Sub GridView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridView1.DoubleClick
        Try
            Me.cmbUnderlying.Text = GridView1.GetDataRow(GridView1.FocusedRowHandle)("Underlying").ToString.Trim
            ' The scrip list is cut down to the row's scrip alone so that it can be selected. Then
            ' Button1_Click's SelectedIndex check passes without choosing a segment first.
            cmbUnderlying.Items.Clear()
            cmbUnderlying.Items.Add(GridView1.GetDataRow(GridView1.FocusedRowHandle)("Underlying").ToString.Trim)
            cmbUnderlying.SelectedIndex = cmbUnderlying.FindStringExact(GridView1.GetDataRow(GridView1.FocusedRowHandle)("Underlying").ToString.Trim)
            Me.ComboBox2.Text = GridView1.GetDataRow(GridView1.FocusedRowHandle)("Segment")
            Me.ComboBox1.Text = GridView1.GetDataRow(GridView1.FocusedRowHandle)("Exch")
            Me.xtbRatioFrom.Text = GridView1.GetDataRow(GridView1.FocusedRowHandle)("RatioFrom")
            Me.xtbRatioTo.Text = GridView1.GetDataRow(GridView1.FocusedRowHandle)("RatioTo")
            ' Effdate is read as text, converted with CUInt and then turned back into a date by
            ' N2D.
            Me.pickEffectiveDate.Value = N2D(CUInt(GridView1.GetDataRow(GridView1.FocusedRowHandle)("Effdate").ToString))
            ' Each type only sets its own radio button. A "Rights" row checks RadioButton1, which
            ' Button1_Click will not accept as a type when saving.
            If CStr(GridView1.GetDataRow(GridView1.FocusedRowHandle)("CrpActValue")) = "Bonus" Then
                Me.rdbBonous.Checked = True
            End If
            If CStr(GridView1.GetDataRow(GridView1.FocusedRowHandle)("CrpActValue")) = "Split" Then
                Me.rdbSplit.Checked = True
            End If
            If CStr(GridView1.GetDataRow(GridView1.FocusedRowHandle)("CrpActValue")) = "Rights" Then
                Me.RadioButton1.Checked = True
            End If


        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Sub


    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        Try
            ' Runs for any index change, including the reset to -1 after a save.
            Call PopulateUnderlyingData()
        Catch ex As Exception
            Call ErrorLog(ex)

        End Try
    End Sub

    ''' <summary>
    ''' The segment and scrip captured as strings when the save button passes its checks. They are
    ''' used for the procedure's parameters and the success message.
    ''' </summary>
    Private cmbUnderlying1 As String
    Private ComboBox21 As String

End Class
