Imports System.IO

''' <summary>
''' Base of the saved layouts of a form: it follows the form's Resize, Move and Paint events and
''' keeps the records of one user in one binary file. Subclasses add what they save.
''' </summary>
Public Class clsSettings
    Private WithEvents m_ParentForm As Form
    Private m_sUserId As String = ""
    Private m_bHasData As Boolean

    Public Property ParentForm() As Form
        Get
            Return m_ParentForm
        End Get
        Set(ByVal value As Form)
            m_ParentForm = value
        End Set
    End Property

    Public Property UserId() As String
        Get
            Return m_sUserId
        End Get
        Set(ByVal value As String)
            m_sUserId = value
        End Set
    End Property

    ''' <summary>
    ''' True once settings were read for this form.
    ''' </summary>
    Public Property HasData() As Boolean
        Get
            Return m_bHasData
        End Get
        Set(ByVal value As Boolean)
            m_bHasData = value
        End Set
    End Property

    Private Sub m_ParentForm_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles m_ParentForm.Resize
        OnResize(sender, e)
    End Sub

    Private Sub m_ParentForm_Move(ByVal sender As Object, ByVal e As EventArgs) Handles m_ParentForm.Move
        OnMove(sender, e)
    End Sub

    Private Sub m_ParentForm_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles m_ParentForm.Paint
        OnPaint(sender, e)
    End Sub

    Public Overridable Sub OnResize(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Public Overridable Sub OnMove(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Public Overridable Sub OnPaint(ByVal sender As Object, ByVal e As PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Subclasses read their records; the base has none and reports no data.
    ''' </summary>
    Public Overridable Function ReadSettings(Optional ByVal sSettingsFileName As String = "") As Boolean
        m_bHasData = False
        Return False
    End Function

    Public Overridable Function WriteSettings(Optional ByVal sSettingsFileName As String = "") As Boolean
        Return False
    End Function

    Public Overridable Function RemoveSettings(Optional ByVal sSettingsFileName As String = "") As Boolean
        Return False
    End Function

    Public Overridable Sub ApplySettings()
    End Sub

    ''' <summary>
    ''' Takes the current values from the form; the base keeps nothing of its own.
    ''' </summary>
    Public Overridable Sub GetSettingsFromUI()
    End Sub

    ''' <summary>
    ''' Settings\&lt;UserId&gt;.set under the start-up folder, one file per user.
    ''' </summary>
    Public Function GetSettingsFileName() As String
        Dim sUser As String = IIf(String.IsNullOrEmpty(m_sUserId), "Default", m_sUserId).ToString
        Return Application.StartupPath & "\Settings\" & sUser & ".set"
    End Function

    ''' <summary>
    ''' The records clsFileIO.Serialize2File wrote; Nothing when the file cannot be read.
    ''' </summary>
    Public Function ReadBinaryFile(ByVal sFileName As String) As ArrayList
        Try
            Return New clsFileIO().Deserialize4File(sFileName)
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function
End Class
