Namespace My
    ''' <summary>
    ''' The server's start: the login form is shown through ShowLoginForm (g_ofrmLogin). The login
    ''' closes itself once the MDI window is open, so the program runs until all forms close.
    ''' </summary>
    Partial Friend Class MyApplication
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterAllFormsClose
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            ShowLoginForm()
            Me.MainForm = g_ofrmLogin
        End Sub
    End Class
End Namespace
