' Builds an ageing report: the user picks a balance type, enters day and amount thresholds and
' ticks column checkboxes, and the form runs the PROC_AgeingData stored procedure and shows the
' returned table in a grid. The combo and key handlers copy control values into form-level fields,
' and ValidateData copies them again, so SubmitRequest, reached only through FetchData, sends the
' latest inputs. FetchData chains ValidateData, SubmitRequest, DrawGridToFillData and
' FillDatainGrid, and enlarges the form to reveal the grid. LoadDefaultData resets every input and
' shrinks the form back. Every method logs exceptions through ErrorLog instead of letting them
' escape.
Option Explicit On

Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure

Public Class frmAgeing

    ''' <summary>
    ''' Filter values sent as stored procedure parameters. iBalanceType is the combo index, so 0 is
    ''' Debit, 1 is Credit and 2 is Both, in the order LoadDefaultData adds them.
    ''' </summary>
    Dim iBalanceType As Integer = 0
    Dim iClientType As Integer = 0
    Dim iBalanceMoreThanDays As Integer = 0
    Dim iNotTradedDays As Integer = 0
    Dim iBalancesRs As Double = 0.0
    Dim sColData As String = ""

    Private Sub frmAgeing_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            'Enable the control on main form
            g_oMDIRiskPert.mnuFile_AgeingReport.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmAgeing_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            Me.Dispose()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmAgeing_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadDefaultData()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        Try
            FetchData()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by both combos. SelectedIndex -1 (nothing chosen) leaves the field unchanged, and
    ''' client type is taken only while its combo is enabled, which LoadDefaultData turns off.
    ''' </summary>
    Private Sub cmbBalanceType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBalanceType.SelectedIndexChanged, cmbClientType.SelectedIndexChanged
        Try
            If (cmbBalanceType.SelectedIndex <> -1) Then
                iBalanceType = cmbBalanceType.SelectedIndex
            End If
            If (cmbClientType.Enabled = True AndAlso cmbClientType.SelectedIndex <> -1) Then
                iClientType = cmbClientType.SelectedIndex
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' On Return or Tab in any of the three boxes, all three are copied only when none is blank.
    ''' CInt rounds "2.5" to 2, and text like "abc" throws, which is logged; fields assigned before
    ''' the failing box keep their new values.
    ''' </summary>
    Private Sub xtbBalanceInfo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles xtbBalanceRs.KeyDown, xtbBalanceInfo.KeyDown, xtbTradeInfo.KeyDown
        Try
            If (e.KeyCode = Keys.Return OrElse e.KeyCode = Keys.Tab) Then
                'Validate data
                If (xtbBalanceInfo.Text.Trim <> "" AndAlso xtbBalanceRs.Text.Trim <> "" AndAlso xtbTradeInfo.Text.Trim <> "") Then
                    iBalanceMoreThanDays = CInt(xtbBalanceInfo.Text.Trim)
                    iNotTradedDays = CInt(xtbTradeInfo.Text.Trim)
                    iBalancesRs = CDbl(xtbBalanceRs.Text.Trim)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Try
            LoadDefaultData()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Net effect: a ticked chkClientCode always triggers a fetch. With it unticked, ticking
    ''' chkLedbal or chkDatadt does nothing, and clearing all three resets the form through
    ''' LoadDefaultData.
    ''' </summary>
    Private Sub chkClientCode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkClientCode.CheckedChanged, chkLedbal.CheckedChanged, chkDatadt.CheckedChanged
        Try
            If (chkLedbal.Checked OrElse chkDatadt.Checked) Then
                If (chkClientCode.Checked) Then
                    FetchData()
                End If
            ElseIf (chkClientCode.Checked) Then
                FetchData()
            Else
                LoadDefaultData()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the grid to a header row only and makes one column per DataTable column, named and
    ''' captioned after it, so FillDatainGrid can address cells by the same column index.
    ''' </summary>
    Private Sub DrawGridToFillData(ByVal dt As DataTable)
        Try
            With c1fgAgeingData
                .Cols.Count = dt.Columns.Count
                .Rows.Count = 1
                .DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
                For i As Integer = 0 To dt.Columns.Count - 1
                    .Cols(i).Name = dt.Columns.Item(i).ColumnName
                    .Cols(i).Caption = dt.Columns.Item(i).ColumnName
                Next
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Row 0 is the header left by DrawGridToFillData, so table row n goes to grid row n+1. For
    ''' example, a 3-row table gives a 4-row grid filled in rows 1 to 3.
    ''' </summary>
    Private Sub FillDatainGrid(ByRef dt As DataTable)
        Try
            With c1fgAgeingData
                ' Redraw stays off while cells are set one by one and is turned back on before the
                ' columns are sized.
                .Redraw = False
                .Rows.Count = dt.Rows.Count + 1
                For iRow As Integer = 0 To dt.Rows.Count - 1
                    For iCol As Integer = 0 To dt.Columns.Count - 1
                        .Rows(iRow + 1).Item(iCol) = dt.Rows(iRow)(iCol)
                    Next
                Next
                .Redraw = True
                ' Fits every column to its contents, passing 8 as extra space.
                .AutoSizeCols(0, c1fgAgeingData.Cols.Count - 1, 8)
            End With
            c1fgAgeingData.AllowEditing = False
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the start-up state: the 305x225 size hides the grid area that FetchData reveals,
    ''' the balance type list is rebuilt, thresholds become 0 and all checkboxes are cleared.
    ''' </summary>
    Private Sub LoadDefaultData()
        Try
            Me.Size = New System.Drawing.Size(305, 225)
            cmbBalanceType.Items.Clear()
            cmbBalanceType.Items.Add("Debit")
            cmbBalanceType.Items.Add("Credit")
            cmbBalanceType.Items.Add("Both")
            cmbClientType.Enabled = False
            xtbBalanceInfo.Text = "0"
            xtbBalanceRs.Text = "0"
            xtbTradeInfo.Text = "0"
            ' After Items.Clear the index is -1 here. The later SelectedIndex = 0 selects Debit,
            ' which raises SelectedIndexChanged and sets iBalanceType to 0.
            iBalanceType = cmbBalanceType.SelectedIndex
            iClientType = cmbClientType.SelectedIndex
            iBalanceMoreThanDays = CInt(xtbBalanceInfo.Text.Trim)
            iNotTradedDays = CInt(xtbTradeInfo.Text.Trim)
            iBalancesRs = CDbl(xtbBalanceRs.Text.Trim)
            sColData = ""
            cmbBalanceType.SelectedIndex = 0
            c1fgAgeingData.Row = 0
            c1fgAgeingData.Col = 0
            ' Unticking a box that was ticked raises CheckedChanged, so these resets can run the
            ' checkbox handler again.
            chkClientCode.Checked = False
            chkLedbal.Checked = False
            chkDatadt.Checked = False
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Walks only controls placed directly on the form, in collection order, adding 1 for a box
    ''' that is both checked and visible and 0 otherwise. CInt(True) is -1 in VB, hence Math.Abs.
    ''' With three boxes where the first and last are ticked, sColData becomes "101".
    ''' </summary>
    Private Sub GetColData()
        Try
            Dim sCol As String = ""
            For i As Integer = 0 To Me.Controls.Count - 1
                If (TypeOf Me.Controls(i) Is CheckBox) Then
                    Dim chk As CheckBox = CType(Me.Controls(i), CheckBox)
                    sCol = sCol & Math.Abs(CInt(chk.Checked AndAlso chk.Visible))
                End If
            Next
            sColData = sCol.Trim
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Nothing is shown when validation fails or the request reports failure. Only a returned table
    ''' with rows enlarges the form to 305x645 and draws it, and an empty table brings up the
    ''' message.
    ''' </summary>
    Private Sub FetchData()
        Try
            'Validate data
            If (ValidateData) Then
                Dim oResp As FuncResponse = SubmitRequest()
                If (oResp.bStatus = True) Then
                    Dim dt As DataTable = CType(oResp.oRetObject, DataTable)
                    If (Not IsNothing(dt) AndAlso dt.Rows.Count > 0) Then
                        Me.Size = New System.Drawing.Size(305, 645)
                        DrawGridToFillData(dt)
                        FillDatainGrid(dt)
                    Else
                        MsgBox("No Data Found")
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Re-reads every input into the fields just before a request and builds sColData. Client type
    ''' is read even while its combo is disabled. Returns False with no balance type, with any blank
    ''' threshold box, or when a conversion throws, which is logged.
    ''' </summary>
    Private Function ValidateData() As Boolean
        ValidateData = False
        Try
            'Validate data
            If (cmbBalanceType.SelectedIndex <> -1) Then
                If (xtbBalanceInfo.Text.Trim <> "" AndAlso xtbBalanceRs.Text.Trim <> "" AndAlso xtbTradeInfo.Text.Trim <> "") Then
                    iBalanceType = cmbBalanceType.SelectedIndex
                    iClientType = cmbClientType.SelectedIndex
                    iBalanceMoreThanDays = CInt(xtbBalanceInfo.Text.Trim)
                    iNotTradedDays = CInt(xtbTradeInfo.Text.Trim)
                    iBalancesRs = CDbl(xtbBalanceRs.Text.Trim)
                    GetColData()
                    ValidateData = True
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Sends the six filter fields to PROC_AgeingData on g_sConnStr and wraps the table in a
    ''' FuncResponse, whose bStatus tells FetchData whether a table came back.
    ''' </summary>
    Private Function SubmitRequest() As FuncResponse
        SubmitRequest = Nothing
        Try
            SubmitRequest.bStatus = False

            Dim oADO As New ClassLibrary.clsADO
            With oADO
                .BuildNewSQLCommand("PROC_AgeingData")
                .AddParameterToSQLCommand(SqlDbType.Int, "@BalanceType", iBalanceType, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.Int, "@ClientType", iClientType, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.Int, "@BalanceInfo", iBalanceMoreThanDays, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.Int, "@TradesInfo", iNotTradedDays, ParameterDirection.Input)
                ' The Double amount is sent under a Decimal parameter type.
                .AddParameterToSQLCommand(SqlDbType.Decimal, "@BalanceRs", iBalancesRs, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@ColData", sColData, ParameterDirection.Input)
                Dim dt As DataTable = .GetDataTableFromSP(g_sConnStr)
                ' A null table leaves bStatus False, so FetchData shows nothing. An empty table is
                ' returned so FetchData reports that no data was found.
                If (Not IsNothing(dt)) Then
                    SubmitRequest.bStatus = True
                    SubmitRequest.oRetObject = dt
                End If
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
End Class
