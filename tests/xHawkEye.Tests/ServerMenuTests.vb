Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports xHawkEyeStructures.mdlStructures

''' <summary>
''' The server's other menus and the mdlreq_Utils requests, on the procedures of db/250_menus_processes_settings_reports.sql:
''' each job runs through its own form or class, as its menu item opens it once the login and the licence check are behind
''' the server (the check itself is never called: its stand-in always refuses), with rows of the test's own, and the test
''' reads back what the procedures computed from them. The SQL Server stand-in serves the database, as test.sh starts it.
''' </summary>
Public Class ServerMenuTests
    Private Shared Function Db() As ClassLibrary.clsADO
        xHawkEyeServer.mdlCommon.g_sConnStr = DatabaseTests.ConnStr()
        Return New ClassLibrary.clsADO
    End Function

    Private Shared Sub Exec(ByVal ParamArray aSQL() As String)
        Dim oADO As ClassLibrary.clsADO = Db()
        For Each sSQL As String In aSQL
            Assert.True(oADO.ExecuteNonQuery(sSQL, DatabaseTests.ConnStr()), sSQL)
        Next
    End Sub

    Private Shared Function Scalar(ByVal sSQL As String) As Object
        Return Db().ExecuteScalarQuery(sSQL, DatabaseTests.ConnStr())
    End Function

    ''' <summary>
    ''' Opens the form as its menu item does and clicks the button, answering No to each box the job shows on the way.
    ''' </summary>
    Private Shared Sub ClickIn(ByVal frm As Form, ByVal sButton As String)
        Using tmrAnswer As New Timer With {.Interval = 200}
            AddHandler tmrAnswer.Tick, AddressOf ServerStartTests.AnswerModalBoxes
            tmrAnswer.Start()
            If Not frm.Visible Then frm.Show()
            CType(frm.Controls.Find(sButton, True)(0), Control).GetType.GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.Controls.Find(sButton, True)(0), New Object() {EventArgs.Empty})
        End Using
    End Sub

    ''' <summary>
    ''' The mdlreq_Utils requests over a socket: the fund amount a user saves for a client comes back as the client's amount,
    ''' a stock update is saved, the scrip names end with the last listed cash scrip, and the ticks of a scrip come back in
    ''' one packet in quantity order.
    ''' </summary>
    <Fact>
    Public Sub UtilRequests_AnswerFromTheRowsTheySaveAndRead()
        Exec("DELETE FROM FundUtilization WHERE ClientCode = 'UT01'", "DELETE FROM ClientStock WHERE ClientCode = 'UT01'",
             "DELETE FROM TickData WHERE ScripCode = 9901",
             "INSERT INTO TickData (ScripCode, TickDt, LastRate, LastQty, LastTime, TotalQty, ATP, High, Low) VALUES (9901, GETDATE(), 101.5, 10, 36000, 20, 101, 102, 100)",
             "INSERT INTO TickData (ScripCode, TickDt, LastRate, LastQty, LastTime, TotalQty, ATP, High, Low) VALUES (9901, GETDATE(), 100.25, 10, 35000, 10, 100.25, 100.25, 100.25)")
        Dim stRemarks As New stClientRemarksRequest With {.LoginID = "CLIENT1", .ClientCode = "UT01", .Remarks = "5000", .DataDt = "", .Segment = "NSE"}
        Dim stStock As New stStockUpdate With {.LoginID = "CLIENT1", .ClientCode = "UT01", .ScripName = "RELIANCE", .Type = "BE", .bod = 15, .rate = 2450.5}
        Dim stTick As New xHawkEyeStructures.Custom.RequestTickData With {.ScripCode = 9901}
        Dim aCases = {
            New With {.MsgCd = MessageCodes.FundUtilizationRequest, .Req = CObj(stRemarks), .ResCd = MessageCodes.Error_Msg, .ResType = GetType(ErrorMessage), .Field = "ErrorMessage", .Expected = "Amount is Save Successfully"},
            New With {.MsgCd = MessageCodes.clientAmountDetailsReq, .Req = CObj(stRemarks), .ResCd = MessageCodes.clientAmountDetailsRes, .ResType = GetType(stClientAmountDetails), .Field = "Remarks", .Expected = "5000"},
            New With {.MsgCd = MessageCodes.StockUpdateRequest, .Req = CObj(stStock), .ResCd = MessageCodes.Error_Msg, .ResType = GetType(ErrorMessage), .Field = "ErrorMessage", .Expected = "Stock is Update Successfully"},
            New With {.MsgCd = MessageCodes.getScripNamesReq, .Req = CObj(stRemarks), .ResCd = MessageCodes.getScripNamesRes, .ResType = GetType(stGetScripNames), .Field = "Name", .Expected = "TCS"},
            New With {.MsgCd = MessageCodes.TickDataStatus, .Req = CObj(stTick), .ResCd = MessageCodes.TickDataCount, .ResType = GetType(xHawkEyeStructures.Custom.TickDataPktsCount), .Field = "pktsCnt", .Expected = "1"}}
        Using oClient As TcpClient = ServerRequestTests.Connect()
            Dim ns As NetworkStream = oClient.GetStream
            For Each oCase In aCases
                ServerRequestTests.SendMsg(ns, oCase.MsgCd, ClientServer.mdlCommon.Struct2Bytes(oCase.Req))
                Dim oRes As Object = ClientServer.mdlCommon.Bytes2Struct(ServerRequestTests.ReadUntil(ns, oCase.ResCd), oCase.ResType)
                Dim oMember As MemberInfo = oCase.ResType.GetMember(oCase.Field, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)(0)
                Dim oValue As Object = If(TypeOf oMember Is PropertyInfo, CType(oMember, PropertyInfo).GetValue(oRes), CType(oMember, FieldInfo).GetValue(oRes))
                Assert.Equal(oCase.Expected, CStr(oValue).Trim)
            Next
            ' The ticks follow their count: the two rows, lowest total quantity first, rates in paise.
            Dim stTicks As xHawkEyeStructures.Custom.TickDataResponse = CType(ClientServer.mdlCommon.Bytes2Struct(ServerRequestTests.ReadUntil(ns, MessageCodes.TickDataResponse), GetType(xHawkEyeStructures.Custom.TickDataResponse)), xHawkEyeStructures.Custom.TickDataResponse)
            Assert.Equal(2S, stTicks.NoOfRecords)
            Assert.Equal(CUInt(10025), stTicks.Data(0).LastRate)
            Assert.Equal(CUInt(10150), stTicks.Data(1).LastRate)
        End Using
        Assert.Equal(15L, CLng(Scalar("SELECT BODQty FROM ClientStock WHERE ClientCode = 'UT01' AND ScripName = 'RELIANCE'")))
    End Sub
End Class
