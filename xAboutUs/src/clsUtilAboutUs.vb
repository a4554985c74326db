''' <summary>
''' The about and what's-new windows of a product. The caller sets ProductName and ProductVersion
''' (or WhatsNewFilePath), may give ofrmAboutUs/ofrmWhtsNew an MDI parent, then shows them; closing
''' a window raises AboutUsclosed or WhatsNewClosed. A closed window is made anew on next use.
''' </summary>
Public Class clsUtilAboutUs

    Private m_ofrmAboutUs As frmAboutUs
    Private m_ofrmWhtsNew As frmWhtsNew

    Public Property ProductName() As String = ""
    Public Property ProductVersion() As String = ""
    Public Property WhatsNewFilePath() As String = ""

    Public Event AboutUsclosed()
    Public Event WhatsNewClosed()

    Public ReadOnly Property ofrmAboutUs() As frmAboutUs
        Get
            If m_ofrmAboutUs Is Nothing OrElse m_ofrmAboutUs.IsDisposed Then
                m_ofrmAboutUs = New frmAboutUs
                AddHandler m_ofrmAboutUs.FormClosed, AddressOf AboutUs_FormClosed
            End If
            Return m_ofrmAboutUs
        End Get
    End Property

    Public ReadOnly Property ofrmWhtsNew() As frmWhtsNew
        Get
            If m_ofrmWhtsNew Is Nothing OrElse m_ofrmWhtsNew.IsDisposed Then
                m_ofrmWhtsNew = New frmWhtsNew
                AddHandler m_ofrmWhtsNew.FormClosed, AddressOf WhtsNew_FormClosed
            End If
            Return m_ofrmWhtsNew
        End Get
    End Property

    Public Sub ShowAboutUs()
        With ofrmAboutUs
            .ShowProduct(ProductName, ProductVersion)
            .Show()
            .BringToFront()
        End With
    End Sub

    Public Sub ShowWhtsNew()
        With ofrmWhtsNew
            .ShowFile(WhatsNewFilePath)
            .Show()
            .BringToFront()
        End With
    End Sub

    Private Sub AboutUs_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        RaiseEvent AboutUsclosed()
    End Sub

    Private Sub WhtsNew_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        RaiseEvent WhatsNewClosed()
    End Sub

End Class
