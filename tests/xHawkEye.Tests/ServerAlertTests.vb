Imports System.Data.SqlClient
Imports ClassLibrary

''' <summary>
''' The console's 60-second alert job (frmxHawkEyeServer.TimeTosendMsg_Tick): clsDAL.SendAlertToClient hands on only the
''' alerts raised after the previous tick's time, through Proc_AlertMsgToClient of db/ and the stand-in.
''' </summary>
Public Class ServerAlertTests
    <Fact>
    Public Sub AlertsRaisedAfterThePreviousTickOnly()
        Dim sConn As String = DatabaseTests.ConnStr()
        Dim iTick As Long = mdlCommon.D2N(Now)
        Using oConn As New SqlConnection(sConn)
            oConn.Open()
            Try
                For Each oAlert In {New With {.sCode = "Before the tick", .iTime = iTick - 60}, New With {.sCode = "After the tick", .iTime = iTick + 1}}
                    Using oCmd As New SqlCommand("INSERT INTO AlertMessages (AlertHeader, Code, AlertTime) VALUES ('Test', @Code, @AlertTime)", oConn)
                        oCmd.Parameters.AddWithValue("@Code", oAlert.sCode)
                        oCmd.Parameters.AddWithValue("@AlertTime", oAlert.iTime)
                        oCmd.ExecuteNonQuery()
                    End Using
                Next
                Dim oMsg As New xHawkEyeStructures.mdlStructures.AlertMessage_Data
                oMsg._TimeOfSend = iTick
                Dim oRes = New xHawkEyeDataLayer.clsDAL(sConn).SendAlertToClient(oMsg)
                Assert.True(oRes.bStatus)
                Dim dt As DataTable = CType(oRes.oRetObject, DataTable)
                Assert.Equal({"After the tick"}, dt.Rows.Cast(Of DataRow).Where(Function(r) r("AlertHeader").ToString = "Test").Select(Function(r) r("Code").ToString).ToArray)
            Finally
                Using oCmd As New SqlCommand("DELETE FROM AlertMessages WHERE AlertHeader = 'Test'", oConn)
                    oCmd.ExecuteNonQuery()
                End Using
            End Try
        End Using
    End Sub
End Class
