' Lets the user reset stored data for the chosen segments. Loading fills a checked list with the
' allowed segments. The Reset button joins the checked segment values into one comma-separated
' string and passes it, with a choice between BOD and intraday data, to the Proc_ResetDay stored
' procedure. Closing the form turns the main window's reset-all menu entry back on.
Imports System.Windows.Forms
Imports ClassLibrary
Imports xHawkEyeStructures
Imports System.Data.SqlClient

Public Class frmDayReset

    Private m_sSegment As String = ""

    Private Sub DayReset_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ColorForm(Me)
            ccbSeg.Items.AddRange(Custom.GetAllSegmentsAllowed)
            ' Checks the first segment by default; an empty list makes this throw, which is
            ' logged.
            ccbSeg.SetItemChecked(0, True)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub ofrmReset_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            g_oMDIRiskPert.mnuFile_ResetAll.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Try
            If (ccbSeg.CheckedItems.Count = 0) Then
                MsgBox("Kindly select segment to Reset")
            ElseIf (Not chkBOD.Checked AndAlso Not chkIntraDay.Checked) Then
                MsgBox("Kindly select Data to Reset")
            Else
                If ccbSeg.CheckedItems.Count <> 0 Then
                    ' Rebuilt on every click, so earlier selections never carry over; checked
                    ' values 1 and 3 give "1,3".
                    m_sSegment = CStr(CType(ccbSeg.CheckedItems(0), ClassLibrary.clsValDescPair).Value)
                End If
                For i As Integer = 1 To ccbSeg.CheckedItems.Count - 1
                    m_sSegment += "," + CStr(CType(ccbSeg.CheckedItems(i), ClassLibrary.clsValDescPair).Value)
                Next
                Dim oData As New clsADO
                With oData
                    .BuildNewSQLCommand("Proc_ResetDay")
                    .AddParameterToSQLCommand(SqlDbType.VarChar, "@Seg", m_sSegment, ParameterDirection.Input)
                    ' Sends 0 whenever BOD is checked, even if intraday is checked too, and 1 only
                    ' when intraday alone is checked.
                    .AddParameterToSQLCommand(SqlDbType.Int, "@BOD_DAY", Conv2Int(IIf(chkBOD.Checked, 0, 1)), ParameterDirection.Input)

                    .ExecuteStoredProcedure(g_sConnStr)
                End With
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
