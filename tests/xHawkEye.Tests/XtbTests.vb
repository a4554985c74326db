Imports System.Windows.Forms

Public Class XtbTests

    ' Types keys into the box the way a user's key press reaches it.
    Private Class clsTypedXtb
        Inherits xtb.xtb
        Public Sub New()
            MyBase.New(Nothing)
        End Sub
        Public Function Type(ByVal cKey As Char) As Boolean
            Dim e As New KeyPressEventArgs(cKey)
            OnKeyPress(e)
            Return Not e.Handled
        End Function
    End Class

    <Fact>
    Public Sub RefusesKeyOutsideValidKeys()
        Using oBox As New clsTypedXtb
            oBox.ValidKeys = "0123456789"
            Assert.False(oBox.Type("A"c))
            Assert.True(oBox.Type("7"c))
        End Using
    End Sub

End Class
