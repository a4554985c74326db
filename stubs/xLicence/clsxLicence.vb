' Stand-in for the licence check xLicence.clsxLicence (the licence library is not in the repo and
' no licence can be had here). Written from its callers in the server (mdlCommon.isValidLicNew,
' LoadServer, MDIRiskPert Help > Licence). It ALWAYS refuses: no licence is installed, so the
' expiry lies in the past and the licence count counts as exceeded. No key, setting, date or
' class makes it pass.
Namespace xLicence

    Public Class clsxLicence

        ''' <summary>
        ''' With no licence installed there is no valid period: the expiry is always already past.
        ''' </summary>
        Public ReadOnly Property Expiry() As Date
            Get
                Return Date.Today.AddDays(-1)
            End Get
        End Property

        ''' <summary>
        ''' True means the number of users exceeds the licensed count. With no licence the
        ''' licensed count is zero, so every count exceeds it.
        ''' </summary>
        Public Function CheckLicCount(ByVal lUserCount As Long) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Shows the licence details: there are none to show.
        ''' </summary>
        Public Sub ShowLicFrm(ByVal bModal As Boolean)
            Dim sMsg As String = "No licence is installed." & vbCrLf & "Licence expired on " & Expiry.ToString("dd-MMM-yyyy") & "."
            If bModal Then
                MessageBox.Show(sMsg, "Licence", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Dim frm As New Form
                frm.Text = "Licence"
                frm.Controls.Add(New Label With {.Text = sMsg, .Dock = DockStyle.Fill})
                frm.Show()
            End If
        End Sub

    End Class

End Namespace
