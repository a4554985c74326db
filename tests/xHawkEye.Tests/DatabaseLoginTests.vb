Imports xHawkEyeDataLayer

''' <summary>
''' The server's login through the data layer (xHawkEyeDataLayer clsDAL) against the SQL Server stand-in and the user of db/001_tables.sql.
''' </summary>
Public Class DatabaseLoginTests

    <Fact>
    Public Sub CheckLoginAcceptsTheShippedUserAndRefusesAWrongPassword()
        Dim oDAL As New clsDAL(DatabaseTests.ConnStr())
        ' The login form upper-cases what is typed before the check.
        Assert.True(oDAL.CheckLogin("ADMIN", "ADMIN123"))
        Assert.False(oDAL.CheckLogin("ADMIN", "WRONG"))
    End Sub
End Class
