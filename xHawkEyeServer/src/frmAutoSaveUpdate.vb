' Shows and edits the auto-save interval of each report in a three-column grid. Load fetches a
' DataTable through g_oDAL.getAutoSaveTime, builds the named columns and then copies the rows in,
' so CreateAutoSaveTimeGird must run before FillDataInNotifierPrefGird. Filling also subscribes
' SendDetails2Users to g_oNotifierTest.SendDetails, and FormClosing removes that handler and
' re-enables the menu item. Save walks every data row and issues one UPDATE per report.
Imports ClassLibrary.mdlCommon
Public Class frmAutoSaveUpdate
    Private Sub CreateAutoSaveTimeGird(ByVal dt As DataTable)
        Try

            With Me.cfgAutoSaveUpdate
                .Cols.Count = 3
                .Rows.Count = 3

                Dim aHead As Object(,)
                ' Each entry holds name, caption, an index, width and format, and the index at
                ' position 2 is not read.
                aHead = New Object(,) {{"Srno", "Srno", 1, 50, ""}, _
                                     {"Report", "Report", 2, 50, ""}, _
                                      {"Time", "Time", 3, 50, ""}}
                For i As Integer = 0 To aHead.GetUpperBound(0)
                    .Cols(i).Name = aHead(i, 0)
                    .Cols(i).Caption = aHead(i, 1)
                    .Cols(i).Width = aHead(i, 3)

                    .Cols(i).Format = aHead(i, 4).ToString()
                Next
                .Cols("Srno").AllowEditing = False
                .Cols("Report").AllowEditing = False
                ' Only Time is editable, while Srno and Report identify the row being saved.
                .Cols("Time").AllowEditing = True
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub frmAutoSaveUpdate_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            g_oMDIRiskPert.mnuTools_AutoSaveUpdate.Enabled = True
            ' Removing the handler added during filling stops the notifier from calling into, and
            ' holding on to, the closed form.
            RemoveHandler g_oNotifierTest.SendDetails, AddressOf SendDetails2Users
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    Private Sub frmAutoSaveUpdate_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Dim dtAutoSaveTime As DataTable = g_oDAL.getAutoSaveTime()
            CreateAutoSaveTimeGird(dtAutoSaveTime)
            FillDataInNotifierPrefGird(dtAutoSaveTime)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub FillDataInNotifierPrefGird(ByVal dt As DataTable)
        Try
            If Not dt Is Nothing Then
                With cfgAutoSaveUpdate
                    If (Not dt Is Nothing) Then
                        Dim bAck As Boolean = False
                        Dim bSendMail As Boolean = False

                        .Redraw = False
                        ' Row 0 is the header, so data rows go at 1 through dt.Rows.Count, and
                        ' three source rows give Rows.Count 4.
                        .Rows.Count = dt.Rows.Count + 1

                        ReDim g_oAutoSaveTime(dt.Rows.Count)
                        g_oAutoSaveTimeTest = New clsxAutoSaveUpdate
                        For i As Integer = 0 To dt.Rows.Count - 1
                            .Rows(i + 1)("Srno") = i + 1
                            .Rows(i + 1)("Report") = dt.Rows(i)("Report")
                            .Rows(i + 1)("Time") = dt.Rows(i)("Time")
                        Next
                        AddHandler g_oNotifierTest.SendDetails, AddressOf SendDetails2Users
                        .Redraw = True
                        .AutoSizeCols(0, cfgAutoSaveUpdate.Cols.Count - 1, 8)
                    End If

                End With
            End If


        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Public Sub SendDetails2Users(ByVal sDetails As String)
        Try
            SendNotification(sDetails)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            Dim iCurrentIndex As Integer = 0
            Dim iNewIndex As Integer = 0
            Dim bEventFired As Boolean = False
            With cfgAutoSaveUpdate
                ' Each row is saved on its own and its result is ignored, so one rejected row does
                ' not stop the others.
                For i As Integer = 1 To .Rows.Count - 1
                    SaveDataFromGridAlert(i)
                Next
            End With

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Function SaveDataFromGridAlert(ByVal iRow As Integer) As Boolean
        Try
            Dim oCn As New clsADO
            Dim sSQL As String = ""
            With cfgAutoSaveUpdate
                ' A non-numeric Time makes CInt throw, which lands in the Catch with the per-row
                ' message, while zero or a negative value shows the interval message and skips the
                ' update.
                If CInt(.Rows(iRow)("Time")) < 1 Then
                    MsgBox("time interval must be greater than 0")
                    Return False
                End If
                Dim iTime As Int16 = 0
                ' The trimmed text converts implicitly to Int16, so a value above 32767 throws and
                ' is reported by the Catch.
                iTime = .Rows(iRow)("Time").ToString().Trim()
                ' Time is numeric and is inserted as is, while quotes in Report are doubled, so
                ' Day's Summary becomes Day''s Summary.
                sSQL = "Update AUTOSAVETIME SET Time=" & iTime & " WHERE Report= '" & .Rows(iRow)("Report").ToString().Trim().Replace("'", "''") & "'"

                Return oCn.ExecuteNonQuery(sSQL, mdlCommon.g_sConnStr)

            End With
        Catch ex As Exception
            ErrorLog(ex)
            MsgBox("time interval for row " & iRow & " could not be saved")
            Return False
        End Try

    End Function

End Class
