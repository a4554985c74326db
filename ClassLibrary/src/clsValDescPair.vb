''' <summary>
''' A value with the text shown for it in a list or combo box.
''' </summary>
Public Class clsValDescPair
    Private m_oValue As Object
    Private m_sDescription As String

    Public Sub New(ByVal oValue As Object, ByVal sDescription As String)
        m_oValue = oValue
        m_sDescription = sDescription
    End Sub

    Public ReadOnly Property Value() As Object
        Get
            Return m_oValue
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return m_sDescription
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return m_sDescription
    End Function
End Class
