' Shows server settings in a two-column Setting/Value grid. On load, the form reads one row from a
' stored procedure and opens a connection only to read its database name and data source. It then
' turns each column of that row into a grid row. A few settings are replaced by local values, and
' the server location row gets a button that opens Explorer at the executable.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.IO
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports ClassLibrary.mdlCommon
Imports ClassLibrary
Imports C1.Win.C1FlexGrid
Public Class frmServerDetail

    Private Sub frmServerDetail_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Keys.Escape is 27, so Chr gives the Escape character that KeyPress reports.
            If (e.KeyChar = Chr(Keys.Escape)) Then
                Me.Close()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmServerDetail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim dt As DataTable = GetServerDetail()
            Dim icnt As Integer = dt.Columns.Count
            Dim objADO As New clsADO(g_sConnStr, 1200)
            Dim Database As String
            Dim datasource As String
            Try
                ' The connection is opened only to read its Database and DataSource names, and it
                ' is disposed in Finally even if Open throws.
                objADO.Open()
                Database = objADO.Connection.Database.ToString()
                datasource = objADO.Connection.DataSource.ToString()
            Finally
                If objADO.Connection IsNot Nothing Then objADO.Connection.Dispose()
            End Try
            SetGridDetail(dt, Database, datasource)
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    Public Function GetServerDetail() As DataTable
        Dim dt As DataTable
        Try
            Dim cls As New clsADO
            cls.BuildNewSQLCommand("PRoc_GetServerDetail")
            dt = cls.GetDataTableFromSP(g_sConnStr)
            ' Nothing is returned both when the procedure gives no rows and when it fails.
            If dt.Rows.Count > 0 Then
                Return dt
            End If
            Return Nothing
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Sub SetGridDetail(ByVal dt As DataTable, ByVal sdatabase As String, ByVal sdataSource As String)
        Try
            With c1fgServerDetail
                .DrawMode = DrawModeEnum.OwnerDraw
                ' Row 0 holds the headers and each table column takes one more row, so a table
                ' with 5 columns gives 6 grid rows.
                .Rows.Count = dt.Columns.Count + 1
                .Cols.Count = 2
                .Cols(0)(0) = "Setting"
                .Cols(1)(0) = "Value"
                For i As Integer = 0 To dt.Columns.Count - 1
                    .Cols(0)(i + 1) = dt.Columns(i).ColumnName
                Next
                For iCol As Integer = 0 To dt.Columns.Count - 1
                    ' Names are compared in lower case, so a column called "DatabaseName" also
                    ' matches.
                    If (.Cols(0)(iCol + 1).ToString().ToLower() = "databasename") Then
                        .Cols(1)(iCol + 1) = (sdatabase).Trim()
                    ElseIf (.Cols(0)(iCol + 1).ToString().ToLower() = "expiry") Then
                        ' N2D converts the global expiry value, and .Date drops its time part.
                        .Cols(1)(iCol + 1) = N2D(g_DTExpiry).Date
                    ElseIf (.Cols(0)(iCol + 1).ToString().ToLower() = "datasource") Then
                        .Cols(1)(iCol + 1) = (sdataSource).Trim()
                    ElseIf (.Cols(0)(iCol + 1).ToString().ToLower() = "serverlocation") Then
                        .Cols(1)(iCol + 1) = Application.StartupPath
                        ' ComboList "..." makes the cell show an ellipsis button, whose click
                        ' raises CellButtonClick.
                        .Rows(iCol + 1).ComboList = "..."
                        c1fgServerDetail.ShowButtons = ShowButtonsEnum.Always
                    Else
                        ' Only the first table row is read, and column iCol maps to grid row iCol
                        ' + 1.
                        .Cols(1)(iCol + 1) = dt.Rows(0)(iCol)
                    End If
                Next

                .Cols(1).TextAlign = TextAlignEnum.RightBottom
                .Cols(0).StyleNew.BackColor = Color.Black
                .Cols(0).StyleNew.ForeColor = Color.Silver
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub c1fgServerDetail_CellButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles c1fgServerDetail.CellButtonClick
        Try
            ' The "/select," switch opens Explorer with the executable highlighted in its folder.
            System.Diagnostics.Process.Start("Explorer.exe", String.Format("/select,{0}", Path.Combine(Application.StartupPath, "xHawkEyeServer.exe")))
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

End Class
