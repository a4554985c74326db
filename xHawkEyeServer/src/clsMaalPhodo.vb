' Handles a trader-list reply for one client. It logs a timestamped line, sends the requesting
' login's socket a notice that pending orders are being fetched, then raises FetchPendOrders so
' listeners can do the fetch.
Imports ClassLibrary.mdlCommon
Public Class clsMaalPhodo

    Public Event BlockNSell(ByVal sClientCode As String)
    Public Event VerifyTrader(ByVal sClientCode As String)
    Public Event FetchPendOrders(ByVal sClientCode As String, ByVal sLoginID As String)
    Public Sub OnTraderListReply(ByVal sClientCode As String, ByVal sLoginID As String)
        Try
            g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Fetching Pending Orders for " & sClientCode)
            mdlServer.SendPointerMsg(g_oSocClients(sLoginID).ClientSocketID, "Fetching Pending Orders for " & sClientCode, xHawkEyeStructures.mdlStructures.MessageCodes.ClientPendOrdMsg)
            RaiseEvent FetchPendOrders(sClientCode, sLoginID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Class
