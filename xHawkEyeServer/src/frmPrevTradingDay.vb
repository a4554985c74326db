Imports ClassLibrary.mdlCommon

Public Class frmPrevTradingDay

    Private Sub btnNext_Click(sender As System.Object, e As System.EventArgs) Handles btnNext.Click
        Dim dtmDate As DateTime
        Dim dtmToday As DateTime
        dtmDate = DateTimePicker1.Value
        dtmToday = DateTime.Now
        Dim sErrMsg As String = ""
        Dim aClsAdo As New ClassLibrary.clsADO
        If dtmDate.Date < dtmToday.Date Then
            Try
            Catch ex As Exception
                ErrorLog(ex)
            End Try
            Me.Close()
        Else
            MessageBox.Show("Please Select Correct Date.It Can't Be Greater Or Equal Today's Date")
        End If
    End Sub

    Private Sub frmPrevTradingDay_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            DateTimePicker1.Value = Now.AddDays(-1)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Class
