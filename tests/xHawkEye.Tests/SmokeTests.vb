Public Class SmokeTests
    <Fact>
    Public Sub Harness_Runs()
        Assert.True(True)
    End Sub
End Class
