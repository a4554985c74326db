' Shows and edits one of two database lists, login IDs or remarks, in a single-column grid, chosen
' with two radio buttons. Checking a radio button loads that list into the shared dt table and
' redraws the grid from it. Insert adds a blank row and Delete removes the current row, both in
' the grid only. Save rebuilds dt from the grid, checks each login ID with a stored procedure, and
' replaces the whole database table. dt takes its columns from the last load, so a list must be
' loaded before Save.
Imports ClassLibrary
Imports System.Windows.Forms
Imports xHawkEyeDataLayer.xHawkEyeDTOs
Public Class frmZoneDALNELIX
    Inherits System.Windows.Forms.Form

    Dim bSkipValidation As Boolean = False
    ''' <summary>
    ''' Windows message number for a close request (WM_CLOSE, 0x10).
    ''' </summary>
    Const WM_CLOSE As Integer = 16
    ''' <summary>
    ''' Holds the last loaded list; Save clears and refills it, so its column (LoginID or Remarks)
    ''' decides which field each saved row gets.
    ''' </summary>
    Dim dt As DataTable

    ''' <summary>
    ''' On a close request, such as the title-bar X, validation is turned off on the focused control
    ''' so that its validation cannot stop the form from closing; all messages still go on to the
    ''' base handler.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Try
            If m.Msg = WM_CLOSE Then
                Me.ActiveControl.CausesValidation = False
            End If
            MyBase.WndProc(m)

        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Escape is caught here before the focused control sees it; returning True marks the key as
    ''' handled, while any other key takes the base result.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim RetVal As Boolean
        Try
            If keyData = Keys.Escape Then
                Me.ActiveControl.CausesValidation = False
                Me.Close()
                Return True
            End If

            RetVal = MyBase.ProcessDialogKey(keyData)
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)

        End Try
        Return RetVal
    End Function
    ''' <summary>
    ''' Runs on every close path (Escape, X, closeform), so the main window's zone remarks menu
    ''' entry is enabled again each time.
    ''' </summary>
    Private Sub frmZoneDALNELIX_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            g_oMDIRiskPert.mnuTools_ZoneRemarks.Enabled = True
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub closeform()
        Try
            Me.Close()
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Private Sub frmZoneDALNELIX_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Character 27 is Escape; unlike ProcessDialogKey, this path closes without turning
            ' off validation first.
            If e.KeyChar = ChrW(27) Then
                Me.Close()
            End If
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Private Sub frmZoneDALNELIX_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
        End Try


    End Sub
    ''' <summary>
    ''' Switching options raises CheckedChanged on both buttons, one unchecking and one checking, so
    ''' the test lets only the newly checked button load its list.
    ''' </summary>
    Private Sub rdZoneID_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdZoneID.CheckedChanged
        Try
            If rdZoneID.Checked = True And rdZoneRemarks.Checked = False Then


                ' Replacing dt here means a later Save builds rows with the LoginID column.
                dt = GetDataZoneID()
                FillZoneID(dt)

            End If
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Private Sub rdZoneRemarks_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdZoneRemarks.CheckedChanged
        Try
            If rdZoneRemarks.Checked = True And rdZoneID.Checked = False Then


                dt = GetDataZoneRemarks()
                FillZoneRemarks(dt)

            End If
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns every remark in upper case, or Nothing after logging if the query fails; NOLOCK
    ''' reads without waiting on locks and can see rows not yet committed.
    ''' </summary>
    Public Function GetDataZoneRemarks() As DataTable
        Try
            Dim oclsADO As New clsADO
            Dim sSql As String = ""


            sSql = "Select UPPER(Remarks) Remarks from ZoneRmrk WITH(NOLOCK)"
            Return oclsADO.GetDataTable(sSql, g_sConnStr)

        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
            Return Nothing
        End Try
    End Function
    Public Function GetDataZoneID() As DataTable
        Try
            Dim oclsADO As New clsADO
            Dim sSql As String = ""


            ' Blank login IDs are left out of the list.
            sSql = "Select UPPER(LoginID) LoginID from ZoneID WITH(NOLOCK) WHERE LOGINID<>''"
            Return oclsADO.GetDataTable(sSql, g_sConnStr)

        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Grid row 0 is the header and data starts at row 1, so 5 remarks give a grid of 6 rows; the
    ''' column is then made read-only.
    ''' </summary>
    Private Function FillZoneRemarks(ByVal dt As DataTable) As Boolean
        Try

            ' One column described as (name, caption, width), here a width of 137.
            Dim arrHeader(0, 2) As Object
            arrHeader(0, 0) = "Remarks" : arrHeader(0, 1) = "Remarks" : arrHeader(0, 2) = 137
            Dim arr As Object(,) = arrHeader

            DrawGrid(arr)
            If Not (dt Is Nothing) Then
                With c1fgZone
                    If Not dt Is Nothing Then
                        c1fgZone.Redraw = False
                        c1fgZone.Rows.Count = dt.Rows.Count + 1
                        Dim i As Integer
                        For i = 0 To dt.Rows.Count - 1
                            .Rows(i + 1).Item(0) = dt.Rows(i).Item(0)
                        Next
                        c1fgZone.Redraw = True
                        c1fgZone.Cols("Remarks").AllowEditing = False
                    End If
                End With
            End If

        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Same layout as FillZoneRemarks, built for the login ID list.
    ''' </summary>
    Private Function FillZoneID(ByVal dt As DataTable) As Boolean
        Try

            Dim arrHeader(0, 2) As Object
            arrHeader(0, 0) = "ZoneId" : arrHeader(0, 1) = "ZoneId" : arrHeader(0, 2) = 137
            Dim arr As Object(,) = arrHeader

            DrawGrid(arr)
            If Not (dt Is Nothing) Then
                With c1fgZone
                    If Not dt Is Nothing Then
                        c1fgZone.Redraw = False
                        c1fgZone.Rows.Count = dt.Rows.Count + 1
                        Dim i As Integer
                        For i = 0 To dt.Rows.Count - 1
                            .Rows(i + 1).Item(0) = dt.Rows(i).Item(0)
                        Next
                        c1fgZone.Redraw = True
                        c1fgZone.Cols("ZoneId").AllowEditing = False
                    End If
                End With
            End If

        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
        End Try
    End Function
    Private Function DrawGrid(ByVal arrCol As Object(,)) As Boolean
        Try
            With c1fgZone
                ' The first dimension counts columns: an array sized (0, 2) has upper bound 0, so
                ' the grid gets 1 column.
                .Cols.Count = arrCol.GetUpperBound(0) + 1
                ' Keeping only the header row drops every data row from the previous list.
                .Rows.Count = 1
                .DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
                Dim i As Short
                For i = 0 To arrCol.GetUpperBound(0)
                    .Cols(i).Name = arrCol(i, 0)
                    .Cols(i).Caption = arrCol(i, 1)
                    .Cols(i).Width = arrCol(i, 2)
                Next
            End With

        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Column 0 is made editable again after the Fill methods locked it, so the user can type into
    ''' the new row; existing rows become editable too.
    ''' </summary>
    Private Sub btnInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInsert.Click
        Try
            Dim i As Integer = c1fgZone.Rows.Count
            c1fgZone.Rows.Count = i + 1
            c1fgZone.Cols(0).AllowEditing = True

        Catch ex As System.Exception
            mdlCommon.ErrorLog(ex)

        End Try
    End Sub
    ''' <summary>
    ''' Grid rows from 1 on are copied into dt, and empty cells are skipped. In ID mode, an ID for
    ''' which the procedure returns no rows is stored as an empty string and added to sMsg: with A,
    ''' B, C where B is unknown, dt gets "A", "", "C" and the message names B.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            Dim sMsg As String = ""

            Dim oclsADO As New clsADO

            With c1fgZone

                ' Clear keeps the columns, so NewRow still matches the list that was last loaded.
                dt.Clear()

                Dim i As Integer
                For i = 1 To c1fgZone.Rows.Count - 1
                    If Not .Rows(i).Item(0) Is Nothing Then
                        Dim row As DataRow
                        row = dt.NewRow()
                        If rdZoneID.Checked = True Then
                            Dim LoginID As String = .Rows(i).Item(0)
                            Dim ds As DataTable
                            ' Each ID is sent on its own as @LOGINID, and any returned row counts
                            ' as the ID existing.
                            oclsADO.BuildNewSQLCommand("PROC_ZONEIDVALIDATION")
                            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@LOGINID", LoginID, ParameterDirection.Input)
                            ds = oclsADO.GetDataTableFromSP(g_sConnStr)
                            If ds.Rows.Count >= 1 Then
                                row("LoginId") = .Rows(i).Item(0)
                            Else
                                row("LoginId") = ""
                                If sMsg <> "" Then
                                    sMsg = sMsg + "," + .Rows(i).Item(0).ToString()
                                Else
                                    sMsg = .Rows(i).Item(0).ToString()

                                End If

                            End If
                        Else
                            row("Remarks") = .Rows(i).Item(0)
                        End If

                        dt.Rows.Add(row)
                    End If
                Next

            End With
            dt.AcceptChanges()

            If rdZoneID.Checked = True Then
                ' The stored list is replaced as a whole: the table is emptied, then every row in
                ' dt is copied in, both in one transaction, so a failed copy keeps the old list.
                oclsADO.ReplaceTable("Truncate Table ZoneId", dt, "ZoneId", g_sConnStr, 300, 500)

                If sMsg <> "" Then
                    MsgBox("Data Saved Successfully, Login IDs:" + sMsg + " Does not exists")
                Else
                    MsgBox("Data Saved Successfully")
                End If
            Else
                ' Remarks are saved without checking and replace the table in the same way.
                oclsADO.ReplaceTable("Truncate Table zonermrk", dt, "zonermrk", g_sConnStr, 300, 500)
                MsgBox("Data Saved Successfully")
            End If


        Catch ex As System.Exception
            mdlCommon.ErrorLog(ex)
            ' ReplaceTable runs only after the loop, so an error anywhere above leaves the
            ' database unchanged and shows a single failure message.
            MsgBox("Failed to Save Data")

        End Try

    End Sub

    Private Sub c1fgZone_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles c1fgZone.KeyDown
        Try
            ' Deleting removes the row from the grid only; the database changes when Save rewrites
            ' the whole table.
            If e.KeyCode = Keys.Delete Then
                If (MsgBox("Do you want to Delete the Record?Y/N", MsgBoxStyle.YesNo) = MsgBoxResult.Yes) Then
                    c1fgZone.RemoveItem(c1fgZone.Row)
                    MsgBox("Click Save Button to Update Records ")
                Else
                End If
            End If
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)

        End Try

    End Sub

End Class
