' Shows a client's margin position for the client code typed by the user. The button click clears
' both grids and writes the client's ledger balance and net margin into the message box. It then
' loads the client's positions for the trade time picked in the combo and shows those raw rows in
' one grid. Last, it fills the second grid with the result built from those positions, the
' requested amount and who placed the order. Load must fill the combo before that click reads it,
' and closing the form re-enables its menu entry on the main risk window.
Imports ClassLibrary
Imports System.Data.SqlClient

Public Class frmMaalPhodo

    ''' <summary>
    ''' Each row pairs a display name with the numeric trade-time code sent to the position query,
    ''' e.g. "Fiveday" carries 5.
    ''' </summary>
    Dim arrTradeTime As Object(,) = New Object(,) {{"Normal", 0}, {"Intraday", 1}, {"Fiveday", 5}}

    Private Sub btnMaalFodo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMaalPhodo.Click
        Try

            Me.Cursor = Cursors.WaitCursor
            ClearGrids()
            DisplayDetails()
            ' An empty amount becomes "0" so CDbl does not throw; other non-numeric text still
            ' throws and is only logged, leaving the grids cleared.
            If xtbReqAmt.Text = "" Then
                xtbReqAmt.Text = "0"
            End If
            DisplayMaalPhodo(xtbClientCode.Text, CDbl(xtbReqAmt.Text), xtbOrderPlacedBy.Text)

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub frmMaalFodo_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Makes the menu entry usable again once this form has closed.
        xHawkEyeServer.mdlCommon.g_oMDIRiskPert.mnuMaalPhodo_Online.Enabled = True
    End Sub

    Private Sub frmMaalFodo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim i As Integer

            For i = 0 To arrTradeTime.GetUpperBound(0)
                ' Each combo item keeps the numeric code as its value and the trimmed name as its
                ' description, and DisplayMaalPhodo reads that value back.
                cmbTradeTime.Items.Add(New ClassLibrary.clsValDescPair(arrTradeTime(i, 1), CType(arrTradeTime(i, 0), String).Trim))
            Next
            If cmbTradeTime.Items.Count > 0 Then
                cmbTradeTime.SelectedIndex = 0
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub ClearGrids()
        Try
            c1ActualData.Clear(C1.Win.C1FlexGrid.ClearFlags.All)
            c1fgDisplayData.Clear(C1.Win.C1FlexGrid.ClearFlags.All)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Sub DisplayDetails()
        Dim oTbl As DataTable
        Try
            Dim oClsADO As New clsADO
            oClsADO.BuildNewSQLCommand("Proc_ClientPosition3REPORT")
            oClsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", xtbClientCode.Text, ParameterDirection.Input)
            ' The net margin shown below is read from column 7 of the first returned row, not from
            ' this output parameter.
            oClsADO.AddParameterToSQLCommand(SqlDbType.Int, "@NetMargin", 0, ParameterDirection.Output)

            oTbl = oClsADO.GetDataTableFromSP(mdlCommon.g_sConnStr)
            If oTbl Is Nothing = False Then
                If oTbl.Rows.Count > 0 Then
                    ' Each later line is put in front of the text, so the box reads client code,
                    ' then ledger balance, then net margin.
                    xtbMessages.Text = " NET MARGIN --> " & oTbl.Rows(0).Item(7).ToString & vbCrLf
                    xtbMessages.Text = " LEDGER BALANCE --> " & oTbl.Rows(0).Item(1).ToString & vbCrLf & xtbMessages.Text
                    xtbMessages.Text = " CLIENT CODE --> " & xtbClientCode.Text & vbCrLf & xtbMessages.Text
                End If
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Sub DisplayMaalPhodo(ByVal sClientCode As String, ByVal ReqAmt As Double, ByVal sOrderPlacedby As String, Optional ByVal isOnlyIntraDay As Boolean = False)
        Dim oTblClientPos As DataTable
        Dim oTblMaalPhodo As DataTable
        Dim iTradeTime As Integer
        Dim oClntType As xHawkEyeServer.mdlMaalPhodo.eCustomerType

        Try
            ' Load selects the first trade type, so a trade type is selected here unless the
            ' user has cleared it.
            iTradeTime = CInt(CType(cmbTradeTime.SelectedItem, ClassLibrary.clsValDescPair).Value)
            ' This one positions table feeds both the raw grid and the calculation, so both grids
            ' reflect the same query.
            oTblClientPos = xHawkEyeServer.mdlMaalPhodo.GetClientPosition4MaalPhodo(sClientCode, iTradeTime)

            PopulateData(oTblClientPos)

            'Get the customer type
            oClntType = xHawkEyeServer.mdlMaalPhodo.getCustomerType(sClientCode)

            oTblMaalPhodo = xHawkEyeServer.mdlMaalPhodo.getMaalPhodoDetails(oTblClientPos, ReqAmt, sClientCode, oClntType, sOrderPlacedby, 0, Nothing)
            c1fgDisplayData.DataSource = oTblMaalPhodo
            c1fgDisplayData.Update()
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Private Sub PopulateData(ByVal dt As DataTable)
        Dim r As Integer
        Dim c As Integer
        Try
            With c1ActualData
                If dt Is Nothing = False Then
                    ' Redraw stays off while cells are filled one at a time, and it is switched
                    ' back on before the columns are autosized.
                    .Redraw = False
                    ' Row 0 holds the column names, so data row r goes to grid row r + 1; e.g. 3
                    ' data rows need 4 grid rows.
                    .Rows.Count = dt.Rows.Count + 1
                    .Cols.Count = dt.Columns.Count

                    For c = 0 To dt.Columns.Count - 1
                        .Rows(0)(c) = dt.Columns(c).ColumnName
                    Next
                    For r = 0 To dt.Rows.Count - 1
                        For c = 0 To dt.Columns.Count - 1
                            ' Dates are shown as day, short month name and two-digit year.
                            ' Decimals get thousands separators and two places, e.g. 1234567.5
                            ' becomes "1,234,567.50". Anything else, including DBNull, is copied
                            ' as is.
                            If dt.Rows(r)(c).GetType Is GetType(Date) Then
                                .Rows(r + 1)(c) = CDate(dt.Rows(r)(c)).ToString("dd-MMM-yy")
                            ElseIf dt.Rows(r)(c).GetType Is GetType(Decimal) Then
                                .Rows(r + 1)(c) = CDbl(dt.Rows(r)(c)).ToString("#,##0.00")
                            Else
                                .Rows(r + 1)(c) = dt.Rows(r)(c)
                            End If

                        Next
                    Next
                    .Redraw = True
                    .AutoSizeCols(0, c1ActualData.Cols.Count - 1, 1)
                End If

            End With
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuSaveExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveExcel.Click
        Try
            Dim oSvExcel As New clsSaveExcel
            ' Only the calculated grid is exported, not the raw positions grid.
            oSvExcel.SaveExcel(c1fgDisplayData)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
End Class
