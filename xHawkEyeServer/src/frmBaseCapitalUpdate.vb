' Lets the user view and edit per-exchange base capital figures from the BaseCapital table in a
' grid and write them back. On load, GetData reads the table into the shared dt field.
' FillBaseCapitalData then calls DrawGrid to build four named columns, copies each data row into
' the grid one row below the header, and sets the unit combo from the first row's AmountIn. The
' update button checks each grid row, sends one UPDATE per exchange and refills dt from the
' accepted values. The mouse handlers let the form be dragged by its client area, and closing
' re-enables a menu item.
#Region " Imports... "
Imports ClassLibrary.mdlCommon
Imports System.Drawing
Imports System.Data.OleDb
Imports System.Data
Imports ClassLibrary
Imports System.Data.SqlClient
#End Region
Public Class frmBaseCapitalUpdate

#Region " VARIABLE DESIGNING SECTION... "

    ' Defining Data Table
    Private dt As DataTable
    ' Checking flag for dragging form accross screen 
    Private IsFormBeingDragged As Boolean = False
    ' Variables for location of cursor
    Private MouseDownX As Integer
    Private MouseDownY As Integer

#End Region

#Region " Mousedown, mouseup and mouse move for draggging the form... "

    'Checking whether the left mouse button is clicked
    Private Sub frmBaseCapitalUpdate_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Try

            ' Stores the press point relative to the form; MouseMove measures every later cursor
            ' position against this offset.
            If e.Button = MouseButtons.Left Then

                IsFormBeingDragged = True
                MouseDownX = e.X
                MouseDownY = e.Y

            End If

        Catch ex As Exception

            ErrorLog(ex)

        End Try

    End Sub

    ' Checking whether the left mouse button is up (not clicked)
    Private Sub frmBaseCapitalUpdate_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        Try

            If e.Button = MouseButtons.Left Then

                IsFormBeingDragged = False

            End If

        Catch ex As Exception

            ErrorLog(ex)

        End Try

    End Sub

    ' Moving the location of the form, moving in the direction of the cursor
    Private Sub frmBaseCapitalUpdate_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Try
            If IsFormBeingDragged Then
                Dim p As Point = New Point
                ' The form moves by the cursor's change since the press. Pressed at X=10 and moved
                ' to X=15 shifts the form right by 5, so the cursor is back at X=10 relative to
                ' it.
                p.X = Me.Location.X + (e.X - MouseDownX)
                p.Y = Me.Location.Y + (e.Y - MouseDownY)
                Me.Location = p
                p = New Point
            End If

        Catch ex As Exception

            ErrorLog(ex)

        End Try

    End Sub

#End Region

#Region " Form Load Section ... "

    Private Sub frmBaseCapitalUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' These three units are the choices for AmountIn; the combo's text is written into
            ' every updated row.
            cmb_ValuesIn.Items.Add("Crore")
            cmb_ValuesIn.Items.Add("Lakh")
            cmb_ValuesIn.Items.Add("10Thousand")
            ' dt is the form's working table, which btnUpdate_Click clears and refills;
            ' FillBaseCapitalData accepts Nothing here.
            dt = GetData()
            FillBaseCapitalData(dt)
            c1fgBaseCapitalUpdate.AutoSizeCol(1)
            c1fgBaseCapitalUpdate.AutoSizeCol(2)
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ' This function to Load Data from DB
    Public Function GetData() As DataTable
        Try
            Dim oclsADO As New clsADO
            Dim strSQL As String = ""
            ' NOLOCK reads without waiting on row locks. AmountIn is fetched only to set the
            ' combo, not shown in the grid.
            strSQL = "SELECT Exch,BaseCapital,EarlyPayIn,AmountIn,MarginBlocked FROM BaseCapital WITH(NOLOCK)"
            Return oclsADO.GetDataTable(strSQL, g_sConnStr)
        Catch ex As Exception
            ErrorLog(ex)
            ' Returning Nothing on failure leaves the grid with headers only.
            Return Nothing
        End Try
    End Function

#End Region

#Region " Grid Activities ... "

    Private Function FillBaseCapitalData(ByVal dt As DataTable) As Boolean
        Try
            ' Each pair is a column name and caption. The grid names "Margin Blocked" with a space
            ' while the table uses MarginBlocked, so data is copied by index, not by name.
            Dim strCol(,) As Object = {{"Exch", "Exch"}, {"BaseCapital", "BaseCapital"}, {"EarlyPayIn", "EarlyPayIn"}, {"Margin Blocked", "Margin Blocked"}}
            DrawGrid(strCol)
            If dt IsNot Nothing Then
                With Me.c1fgBaseCapitalUpdate
                    If dt IsNot Nothing Then
                        ' Turning Redraw off stops the grid repainting for every cell set in the
                        ' loop.
                        c1fgBaseCapitalUpdate.Redraw = False
                        ' One extra row for the fixed header at row 0, so table row 0 lands in
                        ' grid row 1.
                        c1fgBaseCapitalUpdate.Rows.Count = dt.Rows.Count + 1
                        For nRowCount As Integer = 0 To dt.Rows.Count - 1
                            .Rows(nRowCount + 1)(0) = dt.Rows(nRowCount)(0)
                            .Rows(nRowCount + 1)(1) = dt.Rows(nRowCount)(1)
                            .Rows(nRowCount + 1)(2) = dt.Rows(nRowCount)(2)
                            ' Grid column 3 takes table column 4 (MarginBlocked), skipping
                            ' AmountIn at index 3.
                            .Rows(nRowCount + 1)(3) = dt.Rows(nRowCount)(4)
                        Next
                        c1fgBaseCapitalUpdate.Redraw = True
                        c1fgBaseCapitalUpdate.AutoSizeCols(0, c1fgBaseCapitalUpdate.Cols.Count - 1, 1)
                        ' Exch is the key in the UPDATE's WHERE clause, so it is locked against
                        ' editing.
                        c1fgBaseCapitalUpdate.Cols("Exch").AllowEditing = False
                        ' Positives show with thousands separators and two decimals, negatives in
                        ' parentheses: 1234.5 shows as "1,234.50 " and -1234.5 as "(1,234.50)".
                        c1fgBaseCapitalUpdate.Cols("BaseCapital").Format = "##,##0.00 ;(##,##0.00)"
                        c1fgBaseCapitalUpdate.Cols("EarlyPayIn").Format = "##,##0.00 ;(##,##0.00)"
                        c1fgBaseCapitalUpdate.Cols("Margin Blocked").Format = "##,##0.00 ;(##,##0.00)"
                    End If
                End With
            End If
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' Only the first row's AmountIn sets the unit shown for all rows.
                cmb_ValuesIn.Text = dt.Rows(0)("AmountIn")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Function

    'Filling Grid with Different Columns
    Private Function DrawGrid(ByVal arrCol As Object(,)) As Boolean
        Try
            With c1fgBaseCapitalUpdate
                ' For the 4-by-2 array, GetUpperBound(0) is 3, giving four columns.
                c1fgBaseCapitalUpdate.Cols.Count = arrCol.GetUpperBound(0) + 1
                ' Keeps only the header row, discarding any data rows from an earlier fill.
                c1fgBaseCapitalUpdate.Rows.Count = 1
                c1fgBaseCapitalUpdate.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
                For nColCounter As Int16 = 0 To arrCol.GetUpperBound(0)
                    .Cols(nColCounter).Name = arrCol(nColCounter, 0)
                    .Cols(nColCounter).Caption = arrCol(nColCounter, 1)
                Next
                'Setting Formats to the Columns
                c1fgBaseCapitalUpdate.Cols("BaseCapital").Format = "##,##0.00 ;(##,##0.00)"
                c1fgBaseCapitalUpdate.Cols("EarlyPayIn").Format = "##,##0.00 ;(##,##0.00)"
                c1fgBaseCapitalUpdate.Cols("Margin Blocked").Format = "##,##0.00 ;(##,##0.00)"
            End With
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

#End Region

#Region " Closing Form ... "

    Private Sub frmBaseCapitalUpdate_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Re-enables the mnuTools_BaseCapitalUpdation item on g_oMDIRiskPert when this form
            ' closes.
            g_oMDIRiskPert.mnuTools_BaseCapitalUpdation.Enabled = True

        Catch ex As Exception
            ErrorLog(ex)

        End Try

    End Sub

#End Region

#Region " Button Activities... "

    ' This Section is to Update in Database ''

    Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpdate.Click
        Try

            ' Text typed that is not one of the list items is cleared, so AmountIn is saved as an
            ' empty string.
            If cmb_ValuesIn.SelectedItem Is Nothing Then
                cmb_ValuesIn.Text = ""
            End If

            Dim oclsADO As New clsADO
            With c1fgBaseCapitalUpdate

                Dim dRow As DataRow
                Dim strSQL As String

                Dim dBaseCapital As Double
                Dim sExch As String
                Dim dEarlyPayIn As Double
                Dim dMargin As Double

                ' dt is rebuilt from the grid. Each row is written to the database as soon as it
                ' passes its checks, so an Exit Sub on a later row leaves earlier rows updated and
                ' dt holding only those rows.
                dt.Clear()

                For nRowCount As Integer = 1 To c1fgBaseCapitalUpdate.Rows.Count - 1

                    ' Rows with an empty BaseCapital are skipped: neither updated nor added to dt.
                    If .Rows(nRowCount)(1).ToString <> "" Then

                        If Not Double.TryParse(Me.c1fgBaseCapitalUpdate.Rows(nRowCount)(1).ToString, dBaseCapital) Then
                            MsgBox("Please Enter Numbers Only")
                            Exit Sub
                        End If

                        dRow = dt.NewRow
                        sExch = ""
                        dRow("Exch") = .Rows(nRowCount)(0)
                        sExch = .Rows(nRowCount)(0)
                        dRow("BaseCapital") = .Rows(nRowCount)(1)
                        dBaseCapital = .Rows(nRowCount)(1)
                        ' An empty margin is saved as 0. Unlike EarlyPayIn, a negative margin is
                        ' accepted.
                        If Convert.ToString(Me.c1fgBaseCapitalUpdate.Rows(nRowCount)(3)) = "" Then
                            dMargin = 0
                        ElseIf Not Double.TryParse(Convert.ToString(Me.c1fgBaseCapitalUpdate.Rows(nRowCount)(3)), dMargin) Then
                            MsgBox("Please Enter Numbers Only")
                            Exit Sub
                        End If
                        dRow("MarginBlocked") = dMargin
                        ' Validation of Negative Value Entry For Early PayIn
                        If Convert.ToString(.Rows(nRowCount)(2)) = "" Then
                            dEarlyPayIn = 0
                        Else
                            If Not Double.TryParse(Convert.ToString(.Rows(nRowCount)(2)), dEarlyPayIn) Then
                                MsgBox("Please Enter Numbers Only")
                                Exit Sub
                            End If
                            ' Zero passes this check; only values below zero stop the update.
                            If dEarlyPayIn < 0 Then
                                MsgBox("Enter Positive Value for EarlyPayIn")
                                Exit Sub
                            End If
                        End If

                        ' The numbers are concatenated as text in the current culture's format.
                        ' Single quotes in the unit and exchange are doubled, so O'X is sent as
                        ' O''X.
                        strSQL = "Update BaseCapital set BaseCapital='" & dBaseCapital & "',EarlyPayIn='" & dEarlyPayIn & "',AmountIn='" & Replace(cmb_ValuesIn.Text, "'", "''") & "',  MarginBlocked='" & dMargin & "'where Exch='" & Replace(sExch, "'", "''") & "'"
                        oclsADO.ExecuteNonQuery(strSQL, g_sConnStr)
                        ' The added row carries Exch, BaseCapital and MarginBlocked only; its
                        ' other columns stay unset.
                        dt.Rows.Add(dRow)

                    End If

                Next

            End With

            ' Marks the rebuilt rows as unchanged so dt matches what was just written.
            dt.AcceptChanges()
            MsgBox("Data Updated")

        Catch ex As Exception

            ErrorLog(ex)

        End Try

    End Sub

    'This is to Close the Base Capital form

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    Private Sub c1fgBaseCapitalUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles c1fgBaseCapitalUpdate.Click
        Try

        Catch ex As Exception

        End Try
    End Sub

#End Region

    
End Class
