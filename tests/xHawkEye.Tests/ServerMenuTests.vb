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
    Implements IDisposable

    ''' <summary>
    ''' Each test leaves no MDI window behind (the listener's start, shared by the request tests, goes on into the console's
    ''' start when it finds one).
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If xHawkEyeServer.mdlCommon.g_oMDIRiskPert IsNot Nothing Then xHawkEyeServer.mdlCommon.g_oMDIRiskPert.Dispose()
        xHawkEyeServer.mdlCommon.g_oMDIRiskPert = Nothing
    End Sub

    Private Shared Function Db() As ClassLibrary.clsADO
        xHawkEyeServer.mdlCommon.g_sConnStr = DatabaseTests.ConnStr()
        Return New ClassLibrary.clsADO
    End Function

    Private Shared Function Scalar(ByVal sSQL As String) As Object
        Return Db().ExecuteScalarQuery(sSQL, DatabaseTests.ConnStr())
    End Function

    ''' <summary>
    ''' The MDI window the forms' closing and the morning process touch (its menus), made as the start makes it, and the
    ''' login's user.
    ''' </summary>
    Private Shared Sub NeedMdi()
        xHawkEyeServer.mdlCommon.gblVar.UserID = "ADMIN"
        If xHawkEyeServer.mdlCommon.g_oMDIRiskPert Is Nothing OrElse xHawkEyeServer.mdlCommon.g_oMDIRiskPert.IsDisposed Then
            xHawkEyeServer.mdlCommon.g_oMDIRiskPert = New xHawkEyeServer.MDIRiskPert
        End If
    End Sub

    Private Shared Function Ctl(Of T As Control)(ByVal frm As Form, ByVal sName As String) As T
        Return CType(frm.Controls.Find(sName, True)(0), T)
    End Function

    ''' <summary>
    ''' Answers Yes to each box (the menu processes ask "do you want to continue?" first).
    ''' </summary>
    Private Shared Sub AnswerYes(ByVal sender As Object, ByVal e As EventArgs)
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
            If frm.Modal Then frm.DialogResult = DialogResult.Yes
        Next
    End Sub

    ''' <summary>
    ''' Opens the form as its menu item does and clicks the button, answering No to each box the job shows on the way.
    ''' </summary>
    Private Shared Sub ClickIn(ByVal frm As Form, ByVal sButton As String)
        Using tmrAnswer As New Timer With {.Interval = 200}
            AddHandler tmrAnswer.Tick, AddressOf ServerStartTests.AnswerModalBoxes
            tmrAnswer.Start()
            If Not frm.Visible Then frm.Show()
            frm.Controls.Find(sButton, True)(0).GetType.GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.Controls.Find(sButton, True)(0), New Object() {EventArgs.Empty})
        End Using
    End Sub

    ''' <summary>
    ''' Clicks the MDI window's menu item, answering No to each box the job shows.
    ''' </summary>
    Private Shared Sub ClickMenu(ByVal sName As String)
        Using tmrAnswer As New Timer With {.Interval = 200}
            AddHandler tmrAnswer.Tick, AddressOf ServerStartTests.AnswerModalBoxes
            tmrAnswer.Start()
            ServerStartTests.MenuItem(sName).PerformClick()
        End Using
    End Sub

    ''' <summary>
    ''' The mdlreq_Utils requests over a socket: the fund amount a user saves for a client comes back as the client's amount,
    ''' a stock update is saved, the scrip names end with the last listed cash scrip, and the ticks of a scrip come back in
    ''' one packet in quantity order.
    ''' </summary>
    <Fact>
    Public Sub UtilRequests_AnswerFromTheRowsTheySaveAndRead()
        DatabaseTests.Exec("DELETE FROM FundUtilization WHERE ClientCode = 'UT01'", "DELETE FROM ClientStock WHERE ClientCode = 'UT01'",
             "DELETE FROM TickData WHERE ScripCode = 9901", "DELETE FROM ScripMaster WHERE ScripCode = 49911",
             "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, Series, MktLot, AllowedInMaster) VALUES ('N', 'C', 49911, 'ZZUTEST', 'EQ', 1, 'Y')",
             "INSERT INTO TickData (ScripCode, TickDt, LastRate, LastQty, LastTime, TotalQty, ATP, High, Low) VALUES (9901, GETDATE(), 101.5, 10, 36000, 20, 101, 102, 100)",
             "INSERT INTO TickData (ScripCode, TickDt, LastRate, LastQty, LastTime, TotalQty, ATP, High, Low) VALUES (9901, GETDATE(), 100.25, 10, 35000, 10, 100.25, 100.25, 100.25)")
        Dim stRemarks As New stClientRemarksRequest With {.LoginID = "CLIENT1", .ClientCode = "UT01", .Remarks = "5000", .DataDt = "", .Segment = "NSE"}
        Dim stStock As New stStockUpdate With {.LoginID = "CLIENT1", .ClientCode = "UT01", .ScripName = "RELIANCE", .Type = "BE", .bod = 15, .rate = 2450.5}
        Dim stTick As New xHawkEyeStructures.Custom.RequestTickData With {.ScripCode = 9901}
        Dim aCases = {
            New With {.MsgCd = MessageCodes.FundUtilizationRequest, .Req = CObj(stRemarks), .ResCd = MessageCodes.Error_Msg, .ResType = GetType(ErrorMessage), .Field = "ErrorMessage", .Expected = "Amount is Save Successfully"},
            New With {.MsgCd = MessageCodes.clientAmountDetailsReq, .Req = CObj(stRemarks), .ResCd = MessageCodes.clientAmountDetailsRes, .ResType = GetType(stClientAmountDetails), .Field = "Remarks", .Expected = "5000"},
            New With {.MsgCd = MessageCodes.StockUpdateRequest, .Req = CObj(stStock), .ResCd = MessageCodes.Error_Msg, .ResType = GetType(ErrorMessage), .Field = "ErrorMessage", .Expected = "Stock is Update Successfully"},
            New With {.MsgCd = MessageCodes.getScripNamesReq, .Req = CObj(stRemarks), .ResCd = MessageCodes.getScripNamesRes, .ResType = GetType(stGetScripNames), .Field = "Name", .Expected = "ZZUTEST"},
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
    ''' <summary>
    ''' File > Morning Process: yesterday's BOD position and yesterday's trade of a client become today's BOD position (the
    ''' quantities add up, the rate is the value over the quantity, the total turnover report's trade columns carry them), the old
    ''' trade goes and the run is logged as done.
    ''' </summary>
    <Fact>
    Public Sub MorningProcess_CarriesTheBODAndYesterdaysTradesForward()
        DatabaseTests.Exec("DELETE FROM Log_StoredProcedure WHERE Proc_Name = 'Proc_MorningProcess'", "DELETE FROM ClientPositionDaily WHERE ClientCode = 'MP01'",
             "DELETE FROM Trades WHERE ClientCode = 'MP01'",
             "INSERT INTO ClientPositionDaily (TradeDate, ClientCode, Type, Seg, Exch, ExchType, ScripCode, ScripCodeNse, SymbolSeries, Series, BuyQty, NetQty, Rate, Value) VALUES (DATEADD(day, -1, GETDATE()), 'MP01', 'TN', 0, 'N', 'C', '2885', 'RELIANCE', 'RELIANCE', 'EQ', 10, 10, 2400, 24000)",
             "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, ClientCode, ScripCode, Symbol, Series, BuySell, Qty, Rate, Value, UploadType) VALUES (0, 'N', 'C', DATEADD(day, -1, GETDATE()), 'MP01', '2885', 'RELIANCE', 'EQ', 'B', 10, 2600, 26000, 0)")
        NeedMdi()
        Using frm As New xHawkEyeServer.frmMornProc("MorningProcess")
            ClickIn(frm, "btnMornProc")
            Assert.Contains("run earlier at", Ctl(Of Control)(frm, "lblMornProcStatus").Text)
        End Using
        Assert.Equal(20, CInt(Scalar("SELECT NetQty FROM ClientPositionDaily WHERE ClientCode = 'MP01'")))
        Assert.Equal(2500.0, CDbl(Scalar("SELECT Rate FROM ClientPositionDaily WHERE ClientCode = 'MP01'")))
        Assert.Equal(50000.0, CDbl(Scalar("SELECT TrdPrice * TradeQty FROM ClientPositionDaily WHERE ClientCode = 'MP01' AND BuySell = 'B'")))
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM Trades WHERE ClientCode = 'MP01'")))
    End Sub

    ''' <summary>
    ''' Transaction > Reload Trades > NSE Cash removes today's NSE cash trades (the file is then read again); File > Reset
    ''' with NSE Cash and BOD checked empties the NSE cash BOD positions; the other segments' rows stay.
    ''' </summary>
    <Fact>
    Public Sub ReloadTradesAndDayReset_EmptyTheirSegmentOnly()
        DatabaseTests.Exec("DELETE FROM ClientPositionDaily WHERE ClientCode = 'RT01'", "DELETE FROM Trades WHERE ClientCode = 'RT01'",
             "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, ClientCode, ScripCode, Symbol, BuySell, Qty, Rate, Value, UploadType) VALUES (0, 'N', 'C', GETDATE(), 'RT01', '2885', 'RELIANCE', 'B', 1, 2500, 2500, 0)",
             "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, ClientCode, ScripCode, Symbol, BuySell, Qty, Rate, Value, UploadType) VALUES (2, 'N', 'D', GETDATE(), 'RT01', '40001', 'NIFTY', 'B', 25, 100, 2500, 1)",
             "INSERT INTO ClientPositionDaily (ClientCode, Type, Seg, Exch, ExchType, ScripCode, NetQty, Rate, Value) VALUES ('RT01', 'TN', 0, 'N', 'C', '2885', 5, 2500, 12500)",
             "INSERT INTO ClientPositionDaily (ClientCode, Type, Seg, Exch, ExchType, ScripCode, NetQty, Rate, Value) VALUES ('RT01', 'TD', 2, 'N', 'D', '40001', 25, 100, 2500)")
        NeedMdi()
        Assert.True(xHawkEyeServer.mdlCommon.g_oMDIRiskPert.ReloadTrades("TN"))
        Assert.Equal("40001", CStr(Scalar("SELECT ScripCode FROM Trades WHERE ClientCode = 'RT01'")))
        Using frm As New xHawkEyeServer.frmDayReset
            frm.Show()
            Dim ccbSeg = Ctl(Of CheckComboBoxTest.CheckedComboBox)(frm, "ccbSeg")
            ccbSeg.SetItemChecked(0, False)
            ccbSeg.SetItemChecked(1, True)
            ccbSeg.SelectedIndex = 1
            Ctl(Of CheckBox)(frm, "chkBOD").Checked = True
            ClickIn(frm, "btnReset")
        End Using
        Assert.Equal("40001", CStr(Scalar("SELECT ScripCode FROM ClientPositionDaily WHERE ClientCode = 'RT01'")))
        ' Checking a segment leaves the list's selection where it was: the reset takes the checked segments.
        DatabaseTests.Exec("INSERT INTO ClientPositionDaily (ClientCode, Type, Seg, Exch, ExchType, ScripCode, NetQty, Rate, Value) VALUES ('RT01', 'TN', 0, 'N', 'C', '2885', 5, 2500, 12500)")
        Using frm As New xHawkEyeServer.frmDayReset
            frm.Show()
            Dim ccbSeg = Ctl(Of CheckComboBoxTest.CheckedComboBox)(frm, "ccbSeg")
            ccbSeg.SetItemChecked(0, False)
            ccbSeg.SetItemChecked(1, True)
            Ctl(Of CheckBox)(frm, "chkBOD").Checked = True
            ClickIn(frm, "btnReset")
        End Using
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM ClientPositionDaily WHERE ClientCode = 'RT01' AND Seg = 0")))
    End Sub

    ''' <summary>
    ''' Tools > Corporate Action: a 2:1 split of an F&O underlying doubles its BOD quantities and halves their rates, and the
    ''' form's list shows the action.
    ''' </summary>
    <Fact>
    Public Sub CorporateActionSplit_AdjustsTheUnderlyingsBODPositions()
        DatabaseTests.Exec("DELETE FROM ClientPositionDaily WHERE ClientCode = 'CA01'", "DELETE FROM CorporateAction WHERE Underlying = 'CATEST'",
             "DELETE FROM ScripMaster WHERE ScripCode = 49901",
             "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, MktLot, Expiry, CPType) VALUES ('N', 'D', 49901, 'CATEST', 50, 0, '')",
             "INSERT INTO ClientPositionDaily (ClientCode, Type, Seg, Exch, ExchType, ScripCode, ScripCodeNse, BuyQty, NetQty, Rate, Value) VALUES ('CA01', 'TD', 2, 'N', 'D', '49901', 'CATEST', 50, 50, 300, 15000)")
        NeedMdi()
        Using frm As New xHawkEyeServer.frmCorporateAction
            frm.Show()
            Ctl(Of ComboBox)(frm, "ComboBox2").SelectedItem = "FNO"
            Dim cmbUnderlying = Ctl(Of ComboBox)(frm, "cmbUnderlying")
            cmbUnderlying.SelectedIndex = cmbUnderlying.Items.IndexOf("CATEST")
            Ctl(Of RadioButton)(frm, "rdbSplit").Checked = True
            Ctl(Of Control)(frm, "xtbRatioFrom").Text = "2"
            Ctl(Of Control)(frm, "xtbRatioTo").Text = "1"
            ClickIn(frm, "Button1")
            Dim dt As DataTable = CType(Ctl(Of DevExpress.XtraGrid.GridControl)(frm, "GridControl1").DataSource, DataTable)
            Assert.Contains(dt.Rows.Cast(Of DataRow), Function(r) CStr(r("Underlying")) = "CATEST" AndAlso CStr(r("CrpActValue")) = "Split")
        End Using
        Assert.Equal(100, CInt(Scalar("SELECT NetQty FROM ClientPositionDaily WHERE ClientCode = 'CA01'")))
        Assert.Equal(150.0, CDbl(Scalar("SELECT Rate FROM ClientPositionDaily WHERE ClientCode = 'CA01'")))
    End Sub
    ''' <summary>
    ''' Day End RMS > Day End Margin Process: its nine steps run in turn; from a client's ledger, holding file, F&O BOD position
    ''' and the SPAN and exposure rows, the morning liquidation holds the ledger balance, the stock's value, the SPAN plus
    ''' exposure margin and the shortfall.
    ''' </summary>
    <Fact>
    Public Sub DayEndProcess_ComputesTheMorningLiquidationFromLedgerStockAndMargin()
        DatabaseTests.Exec("DELETE FROM Ledger WHERE ClientCode = 'DE01'", "DELETE FROM HoldingData WHERE ClientCode = 'DE01'", "DELETE FROM ClientPositionDaily WHERE ClientCode = 'DE01'",
             "DELETE FROM ScripMaster WHERE ScripCode = 49902", "DELETE FROM ScripNseBseMapping WHERE LDCode = '59902'", "DELETE FROM CUSTOMERMASTER WHERE ClientCode = 'DE01'",
             "DELETE FROM SPAN WHERE ScripName = 'DETEST26DECFUT'", "DELETE FROM ExposureMargin WHERE ScripName = 'DETEST'",
             "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, ProductCode, BusinessType, Active) VALUES ('DE01', 'Day End', 1, 'E', 'Y')",
             "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, Series, MktLot, LastRate) VALUES ('N', 'C', 49902, 'DETEST', 'EQ', 1, 100)",
             "INSERT INTO ScripNseBseMapping (LDCode, ScripCode, NSESymbol) VALUES ('59902', '59902', 'DETEST')",
             "INSERT INTO Ledger (ClientCode, Exchange, Segment, Amount, DrCr) VALUES ('DE01', 'NSE', 'EQUITY', 10000, 'D')",
             "INSERT INTO Ledger (ClientCode, Exchange, Segment, Amount, DrCr) VALUES ('DE01', 'NSE', 'EQUITY', 4000, 'C')",
             "INSERT INTO HoldingData (ClientCode, ScripCode, Qty, HoldingType) VALUES ('DE01', '59902', 10, 'DPF')",
             "INSERT INTO ClientPositionDaily (ClientCode, Type, Seg, Exch, ExchType, ScripCode, ScripCodeNse, SymbolSeries, BuyQty, NetQty, Rate, Value) VALUES ('DE01', 'TD', 2, 'N', 'D', '49903', 'DETEST', 'DETEST26DECFUT', 50, 50, 100, 5000)",
             "INSERT INTO SPAN (ScripName, LotSize, SPANMgnPerLot) VALUES ('DETEST26DECFUT', 50, 1000)",
             "INSERT INTO ExposureMargin (ScripName, ExposureMgn) VALUES ('DETEST', 5)")
        NeedMdi()
        Using frm As New xHawkEyeServer.frmProcess With {.CurrProcess = xHawkEyeServer.frmProcess.ProcessType.DayEndProcess}
            ClickIn(frm, "btnStartProcess")
            Dim c1fg = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(frm, "c1Process")
            Assert.Equal(10, c1fg.Rows.Count)
            Assert.All(Enumerable.Range(1, 9), Sub(i) Assert.EndsWith("done successfully.", CStr(c1fg.Rows(i).Item("Desc"))))
        End Using
        Using dt As DataTable = Db().GetDataTable("SELECT LedBal, HoldingValue, Margin, Shortfall FROM MorningLiquidation WHERE ClientCode = 'DE01'", DatabaseTests.ConnStr())
            Assert.Equal({-6000.0, 1000.0, 1250.0, 6250.0}, dt.Rows(0).ItemArray.Select(Function(o) CDbl(o)).ToArray)
        End Using
    End Sub

    ''' <summary>
    ''' Tools > Pledge Settings, 1st allocation: after the ledger and stock of Process Validation, a client's debit is covered by
    ''' the value of its pool stock, from the first company by priority, and the form shows the run.
    ''' </summary>
    <Fact>
    Public Sub PledgeProcess_CoversTheDebitWithTheStocksValue()
        DatabaseTests.Exec("DELETE FROM Ledger WHERE ClientCode = 'PL01'", "DELETE FROM HoldingData WHERE ClientCode = 'PL01'", "DELETE FROM XtremLog WHERE LogName = 'PledgeProcess'",
             "DELETE FROM ScripMaster WHERE ScripCode = 49904", "DELETE FROM ScripNseBseMapping WHERE LDCode = '59904'",
             "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, Series, MktLot, LastRate) VALUES ('N', 'C', 49904, 'PLTEST', 'EQ', 1, 100)",
             "INSERT INTO ScripNseBseMapping (LDCode, ScripCode, NSESymbol) VALUES ('59904', '59904', 'PLTEST')",
             "INSERT INTO Ledger (ClientCode, Exchange, Segment, Amount, DrCr) VALUES ('PL01', 'NSE', 'EQUITY', 5000, 'D')",
             "INSERT INTO HoldingData (ClientCode, ScripCode, Qty, HoldingType) VALUES ('PL01', '59904', 100, 'DPF')")
        NeedMdi()
        Using frm As New xHawkEyeServer.frmProcess With {.CurrProcess = xHawkEyeServer.frmProcess.ProcessType.ValidateProcess}
            ClickIn(frm, "btnStartProcess")
        End Using
        Using frm As New xHawkEyeServer.frmPledgeSettings
            ClickIn(frm, "btnProc1")
            Assert.Contains(Now.ToString("dd MMM yyyy"), Ctl(Of Control)(frm, "lblStatus").Text)
        End Using
        Assert.Equal(5000.0, CDbl(Scalar("SELECT Amount FROM PledgeAllocation WHERE ClientCode = 'PL01' AND CompanyName = 'Own Funds'")))
    End Sub

    ''' <summary>
    ''' Tools > Pledge Settings, Update with the third company given the first one's priority: the save is refused, so the
    ''' stored priorities stay distinct.
    ''' </summary>
    <Fact>
    Public Sub PledgeSettings_UpdateWithARepeatedPrioritySavesNoRow()
        Dim sReset() As String = {"UPDATE PledgeCompany SET Priority = 1, AmountIn = 'Crore', Value = 5 WHERE CompanyName = 'Own Funds'", "UPDATE PledgeCompany SET Priority = 2, AmountIn = 'Crore', Value = 10 WHERE CompanyName = 'Bank Pledge'", "DELETE FROM PledgeCompany WHERE CompanyName = 'Test Pledge'"}
        DatabaseTests.Exec(sReset)
        DatabaseTests.Exec("INSERT INTO PledgeCompany (CompanyName, CompanyNo, Priority, AmountIn, Value) VALUES ('Test Pledge', 3, 3, 'Crore', 1)")
        NeedMdi()
        Try
            Using frm As New xHawkEyeServer.frmPledgeSettings
                frm.Show()
                Dim dtNew = CType(GetType(xHawkEyeServer.frmPledgeSettings).GetField("dtNew", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), DataTable)
                dtNew.Rows(2)("Priority") = 1
                ClickIn(frm, "btnUpdate")
            End Using
            Assert.Equal(3, CInt(Scalar("SELECT Priority FROM PledgeCompany WHERE CompanyName = 'Test Pledge'")))
        Finally
            DatabaseTests.Exec(sReset)
        End Try
    End Sub

    ''' <summary>
    ''' Maal Phodo > Online Clients: the client's ledger balance and net margin (ledger plus the mark to market of its
    ''' positions at the last rate) and its open positions, the cash position first.
    ''' </summary>
    <Fact>
    Public Sub MaalPhodo_ShowsTheNetMarginAndThePositionsToSquareOff()
        DatabaseTests.Exec("DELETE FROM DERLedBal WHERE ClientCode = 'MF01'", "DELETE FROM ClientPositionDaily WHERE ClientCode = 'MF01'", "DELETE FROM CUSTOMERMASTER WHERE ClientCode = 'MF01'",
             "DELETE FROM ScripMaster WHERE ScripCode = 49905",
             "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, Series, MktLot, LastRate) VALUES ('N', 'C', 49905, 'MFTEST', 'EQ', 1, 120)",
             "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, ProductCode, BusinessType, Active) VALUES ('MF01', 'Maal Phodo', 1, 'E', 'Y')",
             "INSERT INTO DERLedBal (ClientCode, Segment, LedBal) VALUES ('MF01', 'EQUITY', -5000)",
             "INSERT INTO ClientPositionDaily (ClientCode, Type, Seg, Exch, ExchType, ScripCode, ScripCodeNse, SymbolSeries, Series, BuyQty, NetQty, Rate, Value) VALUES ('MF01', 'TN', 0, 'N', 'C', '49905', 'MFTEST', 'MFTEST', 'EQ', 30, 30, 100, 3000)")
        NeedMdi()
        Using frm As New xHawkEyeServer.frmMaalPhodo
            frm.Show()
            Ctl(Of Control)(frm, "xtbClientCode").Text = "MF01"
            Ctl(Of Control)(frm, "xtbReqAmt").Text = "1000"
            Ctl(Of ComboBox)(frm, "cmbTradeTime").SelectedIndex = 0
            ClickIn(frm, "btnMaalPhodo")
            Dim sMsg As String = Ctl(Of Control)(frm, "xtbMessages").Text
            Assert.Contains("LEDGER BALANCE --> -5000", sMsg)
            Assert.Contains("NET MARGIN --> -4400", sMsg)
            Dim c1fg = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(frm, "c1ActualData")
            Assert.Equal(2, c1fg.Rows.Count)
            Assert.Equal({"ScripCodeNSE", "MFTEST"}, {CStr(c1fg(0, 2)), CStr(c1fg(1, 2))})
        End Using
    End Sub
    ''' <summary>
    ''' Maal Phodo > Create Maal Fodo File, type Intraday: an Online client in debit whose future bought today lost gets, in
    ''' Maalphodo\Online&lt;yyyyMMdd&gt;.csv, the order for the fewest lots whose value covers its shortfall.
    ''' </summary>
    <Fact>
    Public Sub CreateMaalFodoFile_IntradayWritesTheLotsThatCoverTheShortfall()
        ' The orders go to Maalphodo under the program's folder, the log to FileImport's MaalPhodo folder (Maalphodo\ there too).
        Dim sDir As String = Path.Combine(Application.StartupPath, "Maalphodo")
        Dim sFile As String = Path.Combine(sDir, "Online" & Now.ToString("yyyyMMdd"))
        If Directory.Exists(sDir) Then Directory.Delete(sDir, True)
        DatabaseTests.Exec("DELETE FROM DERLedBal WHERE ClientCode = 'MF02'", "DELETE FROM Trades WHERE ClientCode = 'MF02'", "DELETE FROM CUSTOMERMASTER WHERE ClientCode = 'MF02'",
             "DELETE FROM ScripMaster WHERE ScripCode = 49912",
             "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, Series, MktLot, Expiry, CPType, StrikeRate, LastRate, InstrumentName) VALUES ('N', 'D', 49912, 'MFFUT', '', 50, DATEDIFF(second, '1980-01-01', '2031-12-25'), '', 0, 90, 'FUTSTK')",
             "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, ProductCode, BusinessType, Active) VALUES ('MF02', 'Maal Phodo Intraday', 2, 'E', 'Y')",
             "INSERT INTO DERLedBal (ClientCode, Segment, LedBal) VALUES ('MF02', 'EQUITY', -10000)",
             "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, ScripCode, Symbol, Series, InstType, Expiry, BuySell, Qty, Rate, Value, TradeNo, UploadType) VALUES (2, 'N', 'D', CONVERT(date, GETDATE()), GETDATE(), 'MF02', '49912', 'MFFUT', '', 'FUTSTK', DATEDIFF(second, '1980-01-01', '2031-12-25'), 'B', 200, 100, 20000, 'MFT1', 1)")
        xHawkEyeServer.mdlCommon.gblVar.ClientType = "" ' as the shipped ServerConfig.cfg leaves it
        NeedMdi()
        ' The form as the menu item sets it up, shown on its own: Mono loads no child of the MDI window while that is hidden.
        xHawkEyeServer.mdlCommon.g_ofrmCreateMaalFodoFile = New xHawkEyeServer.frmCreateMaalFodo
        Using frm As Form = xHawkEyeServer.mdlCommon.g_ofrmCreateMaalFodoFile
            frm.Show()
            Ctl(Of Control)(frm, "xtbPercent").Text = "10"
            Ctl(Of Control)(frm, "xtbMaalPhodoCreatedby").Text = "ADMIN"
            SelectText(Ctl(Of ComboBox)(frm, "cmbTradeTime"), "Intraday")
            ClickIn(frm, "btnMaalFodo")
        End Using
        ' Picked: MTM 200 x 90 - 20000 = -2000 < 0 with ledger + stock -10000 <= 0. NetMargin -10000 - 2000 - 0 (margin) = -12000:
        ' shortfall 12000. A lot is 50 x 90 = 4500 (EachLot), 4 held (18000 > 12000), so CalcBestFit: Int(12000 / 4500) + 1 = 3
        ' lots (13500, 1500 over: less than a lot, none given back), 3 x 50 = 150, sold (S) out of the long position.
        Dim aRows = File.ReadAllLines(sFile & ".csv").Where(Function(s) s.StartsWith("MF02,")).Select(Function(s) s.Split(","c))
        Assert.Equal({"MF02|S|MFFUT~F:25-Dec-31|150"}, aRows.Select(Function(a) String.Join("|", a(0), a(2), a(3), a(4))).ToArray)
        ' The log is written on a worker thread.
        Assert.True(ServerStartTests.WaitFor(Function() File.Exists(sFile & "Log.csv")))
        Directory.Delete(sDir, True)
    End Sub
    ''' <summary>
    ''' Maal Phodo > Create Maal Fodo File for ClientType MIRETOR, type Normal, segment NEAT: a NEAT client whose debit is
    ''' within the percent range of its stock gets, in Maalphodo\ElmevexNEAT&lt;yyyyMMdd&gt;.csv, the order that sells enough of
    ''' its NSE cash position to cover the debit, and its log that order's row, with no error logged.
    ''' </summary>
    <Fact>
    Public Sub CreateMaalFodoFile_ValtavoWritesTheNeatOrderAndItsLog()
        Dim sDir As String = Path.Combine(Application.StartupPath, "Maalphodo")
        Dim sFile As String = Path.Combine(sDir, "ElmevexNEAT" & Now.ToString("yyyyMMdd"))
        If Directory.Exists(sDir) Then Directory.Delete(sDir, True)
        DatabaseTests.Exec("DELETE FROM DERLedBal WHERE ClientCode = 'VT01'", "DELETE FROM Stock WHERE CCode = 'VT01'", "DELETE FROM ClientPositionDaily WHERE ClientCode = 'VT01'",
             "DELETE FROM CUSTOMERMASTER WHERE ClientCode = 'VT01'", "DELETE FROM ScripMaster WHERE ScripCode = 49913",
             "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, Series, MktLot, LastRate) VALUES ('N', 'C', 49913, 'VTTEST', 'EQ', 1, 120)",
             "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, ProductCode, BusinessType, Active) VALUES ('VT01', 'Maal Phodo Valtavo', 6, 'E', 'Y')",
             "INSERT INTO DERLedBal (ClientCode, Segment, LedBal) VALUES ('VT01', 'EQUITY', -20000)",
             "INSERT INTO Stock (CCode, SCode, DPF) VALUES ('VT01', 'VTTEST', 40)",
             "INSERT INTO ClientPositionDaily (ClientCode, Type, Seg, Exch, ExchType, ScripCode, ScripCodeNse, SymbolSeries, Series, BuyQty, NetQty, Rate, Value) VALUES ('VT01', 'TN', 0, 'N', 'C', '49913', 'VTTEST', 'VTTEST', 'EQ', 200, 200, 100, 20000)")
        Dim iBefore As Integer = DatabaseTests.ErrLogText().Length
        xHawkEyeServer.mdlCommon.gblVar.ClientType = "MIRETOR"
        Try
            NeedMdi()
            ' The form as the menu item sets it up, shown on its own (see the intraday test above).
            xHawkEyeServer.mdlCommon.g_ofrmCreateMaalFodoFile = New xHawkEyeServer.frmCreateMaalFodo
            Using frm As Form = xHawkEyeServer.mdlCommon.g_ofrmCreateMaalFodoFile
                frm.Show()
                SelectText(Ctl(Of ComboBox)(frm, "cmbNbType"), "Normal")
                ' Stock 40 x 120 = 4800; NetMargin -20000 + 4800 + 200 x (120 - 100) (MTM) = -11200: 11200 x 100 / 4800 = 233.3%.
                Ctl(Of Control)(frm, "xtbPercFrom").Text = "230"
                Ctl(Of Control)(frm, "xtbPercTo").Text = "240"
                SelectText(Ctl(Of ComboBox)(frm, "cmbSegment"), "NEAT")
                ClickIn(frm, "btnMaalFodo")
            End Using
        Finally
            xHawkEyeServer.mdlCommon.gblVar.ClientType = ""
        End Try
        ' Shortfall 11200 against the position's 200 x 120 = 24000 (EachLot 120 a share, MktLot 1): a part of it, Ceiling(200 / 1
        ' x 11200 / 24000) = Ceiling(93.33) = 94 shares (11280, 80 over: less than a share, none given back), sold (Buy/Sell 1).
        Dim aRows = File.ReadAllLines(sFile & ".csv").Select(Function(s) s.Split(","c)).Where(Function(a) a(15) = "VT01")
        Assert.Equal({"VT01|1|VTTEST|94"}, aRows.Select(Function(a) String.Join("|", a(15), a(2), a(3), a(11))).ToArray)
        ' The log is written on a worker thread, after the layout's rows are read.
        Assert.True(ServerStartTests.WaitFor(Function() File.Exists(sFile & "Log.csv")))
        Assert.Contains(File.ReadAllLines(sFile & "Log.csv"), Function(s) s.StartsWith("VT01,,1,") AndAlso s.Split(","c)(4) = "94")
        Assert.Equal("", DatabaseTests.ErrLogText().Substring(iBefore))
        Directory.Delete(sDir, True)
    End Sub
    ''' <summary>
    ''' The processes File > Holding Import, Cheque Upload, Master Data Import, Masters > NSE BSE Mapping and Day End RMS >
    ''' Zero Balance Process, each from its menu item, answering Yes: each turns the test's uploaded rows into what the
    ''' reports read (stock, ledger balance, mapping, zero-balance clients; a ledger that only passes through zero is none).
    ''' </summary>
    <Fact>
    Public Sub MenuProcesses_TurnTheUploadedRowsIntoStockLedgerAndMapping()
        DatabaseTests.Exec("DELETE FROM HoldingData WHERE ClientCode = 'HI01'", "DELETE FROM ChequeUpload WHERE ClientCode = 'CQ01'", "DELETE FROM Ledger WHERE ClientCode IN ('CQ01', 'MD01', 'ZB01', 'ZB02')",
             "DELETE FROM ScripMaster WHERE ScripCode IN (49906, 49907, 59907)", "DELETE FROM CUSTOMERMASTER WHERE ClientCode = 'MD01'",
             "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, Series, MktLot, ISIN, RecordUpdatedOn) VALUES ('N', 'C', 49907, 'NBTEST', 'EQ', 1, 'INNBTEST0001', DATEDIFF(second, '1980-01-01', GETDATE()))",
             "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, Series, MktLot, ISIN, RecordUpdatedOn) VALUES ('B', 'C', 59907, 'NBTEST', 'A', 1, 'INNBTEST0001', DATEDIFF(second, '1980-01-01', GETDATE()))",
             "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName) VALUES ('MD01', 'Master Data')",
             "INSERT INTO Log_StoredProcedure (Proc_Name, Remarks) VALUES ('Proc_MorningProcess', 'Done')")
        Dim aCases = {
            New With {.Menu = "mnuFile_Holding", .Rows = "INSERT INTO HoldingData (ClientCode, ScripCode, Qty, HoldingType) VALUES ('HI01', '59907', 7, 'DPF')", .Check = "SELECT DPF FROM Stock WHERE CCode = 'HI01'", .Expected = "7"},
            New With {.Menu = "mnuFile_ChequeUpload", .Rows = "INSERT INTO ChequeUpload (ClientCode, ChequeNo, Amount) VALUES ('CQ01', '000123', 2500)", .Check = "SELECT LedBal FROM DERLedBal WHERE ClientCode = 'CQ01'", .Expected = "2500"},
            New With {.Menu = "mnuFile_MasterDataImport", .Rows = "INSERT INTO Ledger (ClientCode, Exchange, Segment, Amount, DrCr) VALUES ('MD01', 'BSE', 'EQUITY', 300, 'D')", .Check = "SELECT LedBal FROM DERLedBal WHERE ClientCode = 'MD01'", .Expected = "-300"},
            New With {.Menu = "mnuMast_NBMapping", .Rows = "DELETE FROM ScripNseBseMapping WHERE LDCode = '59907'", .Check = "SELECT NSESymbol FROM ScripNseBseMapping WHERE LDCode = '59907'", .Expected = "NBTEST"},
            New With {.Menu = "mnuDER_ZeroBalProcess", .Rows = "INSERT INTO Ledger (ClientCode, Exchange, Segment, Amount, DrCr) SELECT 'ZB01', 'NSE', 'EQUITY', 100, 'D' UNION ALL SELECT 'ZB01', 'NSE', 'EQUITY', 100, 'C'", .Check = "SELECT Exch FROM EquityZeroLedBal WHERE ClientCode = 'ZB01'", .Expected = "NSE"},
            New With {.Menu = "mnuDER_ZeroBalProcess", .Rows = "INSERT INTO Ledger (ClientCode, Exchange, Segment, VoucherDate, Amount, DrCr) SELECT 'ZB02', 'NSE', 'EQUITY', '2026-04-01', 100, 'C' UNION ALL SELECT 'ZB02', 'NSE', 'EQUITY', '2026-04-02', 100, 'D' UNION ALL SELECT 'ZB02', 'NSE', 'EQUITY', '2026-04-03', 50, 'C'", .Check = "SELECT COUNT(*) FROM EquityZeroLedBal WHERE ClientCode = 'ZB02'", .Expected = "0"}}
        NeedMdi()
        Using tmrAnswer As New Timer With {.Interval = 200}
            AddHandler tmrAnswer.Tick, AddressOf AnswerYes
            tmrAnswer.Start()
            For Each oCase In aCases
                DatabaseTests.Exec(oCase.Rows)
                ServerStartTests.MenuItem(oCase.Menu).PerformClick()
                Assert.Equal(oCase.Expected, Convert.ToString(Scalar(oCase.Check)))
            Next
        End Using
    End Sub
    ''' <summary>
    ''' The Tools settings, each through its form as the server's start leaves it (user ADMIN, the settings file, the console's
    ''' notifier): Update Symbol renames an NSE cash scrip, Details Table Update saves the base capital after its password,
    ''' Auto Save Update a report's minutes, Zone Remarks the logins that exist, Pledge Settings 2 its limits, DataBase
    ''' BackUp its folder; each case reads back what was saved.
    ''' </summary>
    <Fact>
    Public Sub SettingsForms_SaveWhatTheUserEntered()
        Dim sCfg As String = Path.GetTempFileName
        Dim sBackup As String = Path.Combine(Path.GetTempPath, "xHawkEyeBackup")
        File.Copy(ServerStartTests.ShippedFile(Path.Combine("xHawkEyeServer", "src", "ServerConfig.cfg")), sCfg, True)
        DatabaseTests.Exec("DELETE FROM ScripMaster WHERE ScripCode = 49908", "DELETE FROM DatabaseBackup",
             "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, Series, MktLot) VALUES ('N', 'C', 49908, 'SYTEST', 'EQ', 1)")
        xHawkEyeServer.mdlCommon.g_oUserINFO = New ClassLibrary.clsPersistValues(sCfg)
        xHawkEyeServer.mdlCommon.g_oNotifierTest = New xHawkEyeServer.clsxNotifier
        NeedMdi()
        Dim aCases = {
            New With {.Form = CType(Function() New xHawkEyeServer.frmChgSym With {.ConnStr = xHawkEyeServer.mdlCommon.g_sConnStr}, Func(Of Form)),
                .Act = CType(Sub(f As Form)
                                 f.Show()
                                 Ctl(Of CheckComboBoxTest.CheckedComboBox)(f, "ccbSeg").SetItemChecked(1, True)
                                 Ctl(Of Control)(f, "xtbOldSymbol").Text = "SYTEST"
                                 Ctl(Of Control)(f, "xtbNewSymbol").Text = "SYTEST2"
                                 ClickIn(f, "btnChgSym")
                             End Sub, Action(Of Form)),
                .Check = "SELECT Name FROM ScripMaster WHERE ScripCode = 49908", .Expected = "SYTEST2"},
            New With {.Form = CType(Function() New xHawkEyeServer.frmUpdateDetailTable, Func(Of Form)),
                .Act = CType(Sub(f As Form)
                                 Ctl(Of Control)(f, "xtbPwd").Text = "DETAIL"
                                 ClickIn(f, "btnok")
                                 Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "c1fgServerDetail")(3, 1) = "5000000"
                                 ClickIn(f, "btnUpdate")
                             End Sub, Action(Of Form)),
                .Check = "SELECT CONVERT(int, BaseCapital) FROM Details", .Expected = "5000000"},
            New With {.Form = CType(Function() New xHawkEyeServer.frmAutoSaveUpdate, Func(Of Form)),
                .Act = CType(Sub(f As Form)
                                 f.Show()
                                 Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "cfgAutoSaveUpdate").Rows(1)("Time") = 7
                                 ClickIn(f, "btnSave")
                             End Sub, Action(Of Form)),
                .Check = "SELECT Time FROM AUTOSAVETIME WHERE Report = 'Client Position'", .Expected = "7"},
            New With {.Form = CType(Function() New xHawkEyeServer.frmZoneDALNELIX, Func(Of Form)),
                .Act = CType(Sub(f As Form)
                                 f.Show()
                                 Ctl(Of RadioButton)(f, "rdZoneID").Checked = True
                                 Dim c1fg = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "c1fgZone")
                                 c1fg.Rows.Count = 3
                                 c1fg(1, 0) = "CLIENT1"
                                 c1fg(2, 0) = "NOUSER"
                                 ClickIn(f, "btnSave")
                             End Sub, Action(Of Form)),
                .Check = "SELECT COUNT(*) FROM ZoneId WHERE LoginID = 'CLIENT1'", .Expected = "1"},
            New With {.Form = CType(Function() New xHawkEyeServer.frmPledgeSettings2, Func(Of Form)),
                .Act = CType(Sub(f As Form)
                                 f.Show()
                                 Ctl(Of Control)(f, "xtbClientDebit").Text = "1000"
                                 Ctl(Of Control)(f, "xtbMinStock").Text = "500"
                                 ClickIn(f, "btnSave")
                             End Sub, Action(Of Form)),
                .Check = "SELECT ClientAbove + '/' + MinimumStockValue FROM PledgeSetting", .Expected = "1000/500"},
            New With {.Form = CType(Function() New xHawkEyeServer.frmDatabaseBackup, Func(Of Form)),
                .Act = CType(Sub(f As Form)
                                 Ctl(Of Control)(f, "xtbBackupPath").Text = sBackup
                                 ClickIn(f, "btnBackup")
                             End Sub, Action(Of Form)),
                .Check = "SELECT DBPath FROM DatabaseBackup", .Expected = sBackup}}
        Try
            For Each oCase In aCases
                Using frm As Form = oCase.Form.Invoke()
                    oCase.Act.Invoke(frm)
                End Using
                Assert.Equal(oCase.Expected, Convert.ToString(Scalar(oCase.Check)))
            Next
            Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM ZoneId WHERE LoginID = 'NOUSER'")))
        Finally
            File.Delete(sCfg)
        End Try
    End Sub
    ''' <summary>
    ''' Zone Remarks: a save whose copy fails (a remark longer than the column) after the list was emptied keeps the saved list.
    ''' </summary>
    <Fact>
    Public Sub ZoneRemarks_AFailedSaveKeepsTheSavedList()
        DatabaseTests.Exec("DELETE FROM ZoneRmrk", "INSERT INTO ZoneRmrk (Remarks) VALUES ('KEPT')")
        xHawkEyeServer.mdlCommon.g_sConnStr = DatabaseTests.ConnStr()
        NeedMdi()
        Using frm As New xHawkEyeServer.frmZoneDALNELIX
            frm.Show()
            Ctl(Of RadioButton)(frm, "rdZoneRemarks").Checked = True
            Dim c1fg = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(frm, "c1fgZone")
            c1fg.Rows.Count = 3
            c1fg(2, 0) = New String("R"c, 201)
            ClickIn(frm, "btnSave")
        End Using
        Assert.Equal("KEPT", Convert.ToString(Scalar("SELECT Remarks FROM ZoneRmrk")))
    End Sub
    Private Shared Sub SelectText(ByVal cmb As ComboBox, ByVal sText As String)
        cmb.SelectedIndex = cmb.Items.Cast(Of Object).Select(Function(o) o.ToString).ToList.IndexOf(sText)
    End Sub

    ''' <summary>
    ''' Reports and exports, each through its form: File > Export Data writes the rows of the export's procedure, Online SMS
    ''' File Generation a line per client with a mobile and trades of the day, Day End RMS > Generate Files the limit file,
    ''' Bulk PortFolio File lists the strikes of an option's expiry and writes the option's order for each client (MyClients);
    ''' each case looks for the test's values in what it gave.
    ''' </summary>
    <Fact>
    Public Sub ReportsAndExports_GiveTheRowsOfTheirProcedures()
        Dim sDir As String = Path.Combine(Path.GetTempPath, "xHawkEyeExports")
        If Directory.Exists(sDir) Then Directory.Delete(sDir, True)
        ' Export Data writes the file under the name the export's setting gives (Output Files\CorporateActions.csv), where the
        ' program runs.
        File.Delete("CorporateActions.csv")
        Directory.CreateDirectory(sDir)
        DatabaseTests.Exec("DELETE FROM CorporateAction WHERE Underlying = 'EXTEST'", "DELETE FROM SMSLog", "DELETE FROM Trades WHERE ClientCode = 'SM01'",
             "DELETE FROM CUSTOMERMASTER WHERE ClientCode IN ('SM01', 'GF01')", "DELETE FROM DERLedBal WHERE ClientCode = 'GF01'", "DELETE FROM ScripMaster WHERE ScripCode = 49909",
             "INSERT INTO CorporateAction (Underlying, Segment, Exch, RatioFrom, RatioTo, CrpActValue, Datadate, Effdate, Factor) VALUES ('EXTEST', 'EQ', 'All', 1, 1, 'Bonus', 0, 0, 2)",
             "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, Mobile, BusinessType, Active) VALUES ('SM01', 'Sms Client', '9800000001', 'E', 'Y')",
             "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, ClientCode, ScripCode, Symbol, BuySell, Qty, Rate, Value, UploadType) VALUES (0, 'N', 'C', GETDATE(), 'SM01', '2885', 'RELIANCE', 'B', 4, 2500, 10000, 0)",
             "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, BusinessType, Active) VALUES ('GF01', 'Limit Client', 'E', 'Y')",
             "INSERT INTO DERLedBal (ClientCode, Segment, LedBal) VALUES ('GF01', 'EQUITY', -700)",
             "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, MktLot, Expiry, CPType, StrikeRate) VALUES ('N', 'D', 49909, 'BPTEST', 75, 1500000000, 'CE', 450)")
        xHawkEyeServer.mdlCommon.gblVar.ClientType = "STD"
        NeedMdi()
        Dim sLimitFile As String = Path.Combine(Application.StartupPath, "Output Files", "NEWOMNELIMIT" & Now.ToString("yyyyMMdd") & ".CSV")
        Dim aCases = {
            New With {.Form = CType(Function() New xHawkEyeServer.frmExportReport, Func(Of Form)),
                .Act = CType(Sub(f As Form)
                                 f.Show()
                                 Ctl(Of CheckBox)(f, "chkAll").Checked = True
                                 ClickIn(f, "btnExport")
                             End Sub, Action(Of Form)),
                .Result = CType(Function(f As Form) File.ReadAllText("CorporateActions.csv"), Func(Of Form, String)), .Expected = "EXTEST,EQ,All"},
            New With {.Form = CType(Function() New xHawkEyeServer.frmSMSFileGeneration, Func(Of Form)),
                .Act = CType(Sub(f As Form)
                                 f.Show()
                                 Ctl(Of Control)(f, "xtbFilePath").Text = sDir
                                 Ctl(Of CheckComboBoxTest.CheckedComboBox)(f, "ccbSegments").SetItemChecked(0, True)
                                 Application.DoEvents()
                                 Ctl(Of Control)(f, "XtbHr").Text = "0"
                                 Ctl(Of Control)(f, "XtbMin").Text = "30"
                                 ClickIn(f, "btnStart")
                                 ClickIn(f, "btnStop")
                             End Sub, Action(Of Form)),
                .Result = CType(Function(f As Form) File.ReadAllText(Directory.GetFiles(sDir, "LorsaDexSMSWithMobile_*.csv")(0)), Func(Of Form, String)), .Expected = "9800000001,SM01,Dear Sms Client, today you bought Rs 10000"},
            New With {.Form = CType(Function() New xHawkEyeServer.frmProcess With {.CurrProcess = xHawkEyeServer.frmProcess.ProcessType.GenerateFile}, Func(Of Form)),
                .Act = CType(Sub(f As Form)
                                 f.Show()
                                 Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "c1Process")(2, 0) = True
                                 ClickIn(f, "btnStartProcess")
                             End Sub, Action(Of Form)),
                .Result = CType(Function(f As Form) File.ReadAllText(sLimitFile), Func(Of Form, String)), .Expected = "GF01,EQUITY,-700"},
            New With {.Form = CType(Function() New xHawkEyeServer.frmBulkPortfolioFile, Func(Of Form)),
                .Act = CType(Sub(f As Form)
                                 f.Show()
                                 SelectText(Ctl(Of ComboBox)(f, "cmbSegment"), "OPTIONS")
                                 SelectText(Ctl(Of ComboBox)(f, "cmbScripNames"), "BPTEST")
                                 Ctl(Of ComboBox)(f, "cmbExpiry").SelectedIndex = 0
                                 SelectText(Ctl(Of ComboBox)(f, "cmbCallPut"), "CALL")
                                 Ctl(Of ComboBox)(f, "cmbStrikePrice").SelectedIndex = 0
                                 SelectText(Ctl(Of ComboBox)(f, "cmbBuySell"), "Buy")
                                 Ctl(Of Control)(f, "txtRate").Text = "12"
                                 Ctl(Of Control)(f, "txtMktLot").Text = "2"
                                 ClickIn(f, "btnSave")
                             End Sub, Action(Of Form)),
                .Result = CType(Function(f As Form) Ctl(Of Control)(f, "txtQty").Text & "|" & String.Join(",", Ctl(Of ComboBox)(f, "cmbStrikePrice").Items.Cast(Of Object)) & "|" &
                                    String.Join(",", File.ReadAllLines(Directory.GetFiles(Path.GetDirectoryName(sLimitFile), "BulkPortFolio*.txt").Max).First(Function(l) l.Contains(",SM01,")).Split(","c).Skip(6).Take(2)), Func(Of Form, String)),
                .Expected = "75|450|OPTSTK,BPTEST"}}
        For Each oCase In aCases
            Using frm As Form = oCase.Form.Invoke()
                oCase.Act.Invoke(frm)
                Assert.Contains(oCase.Expected, oCase.Result.Invoke(frm))
            End Using
        Next
    End Sub

    ''' <summary>
    ''' The console's alert (clsxAlert, on its timer): the alerts raised today, under the alert's name; an alert built from a
    ''' row that marks it active sends them on its timer (every thirty seconds).
    ''' </summary>
    <Fact>
    Public Sub Alert_SendsTheAlertsRaisedToday()
        DatabaseTests.Exec("DELETE FROM AlertMessages WHERE AlertHeader = 'Menu test'",
             "INSERT INTO AlertMessages (AlertHeader, Code, AlertTime) VALUES ('Menu test', 'CL99 over limit', DATEDIFF(second, '1980-01-01', GETDATE()))")
        Dim oAlert As New xHawkEyeServer.clsxAlert With {.SettgName = "Risk alerts"}
        Dim sMsg As String = oAlert.GetndSendData()
        Assert.StartsWith("Risk alerts", sMsg)
        Assert.Contains("Menu test : CL99 over limit", sMsg)

        Dim dt As New DataTable
        For Each sCol As String In {"Srno", "ReportName", "TimeInterval", "isActive", "ProcName"}
            dt.Columns.Add(sCol)
        Next
        dt.Rows.Add(1, "Timed alerts", 1, True, "Proc_display2")
        Dim oSent As New Threading.ManualResetEventSlim, sSent As String = ""
        Dim oTimed As New xHawkEyeServer.clsxAlert(dt.Rows(0))
        AddHandler oTimed.SendDetails, Sub(sDetails As String)
                                           sSent = sDetails
                                           oSent.Set()
                                       End Sub
        Try
            Assert.True(oSent.Wait(40000))
            Assert.StartsWith("Timed alerts", sSent)
            Assert.Contains("Menu test : CL99 over limit", sSent)
        Finally
            oTimed.isActive = False
        End Try
    End Sub
    ''' <summary>
    ''' Tools > FNO Settlement Rate, Reload: the settlement price file is downloaded from the address of the setting (a local
    ''' HTTP server here), loaded, and the F&O scrip of its underlying and expiry takes the price as its previous close. The
    ''' upload runs on a thread of its own, which shows its box and then tells the window (kept where the menu item keeps it)
    ''' that the file was uploaded: the test answers the box and waits for that before it lets the windows go.
    ''' </summary>
    <Fact>
    Public Sub FNOSettlementRate_SetsThePreviousCloseOfTheContract()
        DatabaseTests.Exec("DELETE FROM ScripMaster WHERE ScripCode = 49910",
             "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, MktLot, Expiry, CPType) VALUES ('N', 'D', 49910, 'STTEST', 50, DATEDIFF(second, '1980-01-01', '2026-12-31'), '')")
        Directory.CreateDirectory(Path.Combine(Application.StartupPath, "Downloads"))
        NeedMdi()
        Using oHttp As New LocalHttpServer
            oHttp.Files("/FOSett_prce.csv") = Text.Encoding.ASCII.GetBytes("DATE,INSTRUMENT,UNDERLYING,EXPIRY DATE,MTM SETTLEMENT PRICE" & vbCrLf & "14-Dec-2026,FUTSTK,STTEST,31-Dec-2026,123.45" & vbCrLf)
            DatabaseTests.Exec("UPDATE SettlementFileSetting SET webadd = '" & oHttp.BaseUrl & "FOSett_prce.csv'")
            Try
                Using frm As New xHawkEyeServer.frmFNOSettlementRate, tmrAnswer As New Timer With {.Interval = 200}
                    xHawkEyeServer.mdlCommon.g_ofrmFNOSettlementRate = frm
                    AddHandler tmrAnswer.Tick, AddressOf ServerStartTests.AnswerModalBoxes
                    tmrAnswer.Start()
                    ClickIn(frm, "btnReload")
                    Assert.True(ServerStartTests.WaitFor(Function() Ctl(Of Control)(frm, "LBLFO").Text = "FOSett_prce.csv Uploaded."))
                    Assert.Equal(123.45, Convert.ToDouble(Scalar("SELECT PreviousClose FROM ScripMaster WHERE ScripCode = 49910")))
                End Using
            Finally
                xHawkEyeServer.mdlCommon.g_ofrmFNOSettlementRate = Nothing
                DatabaseTests.Exec("UPDATE SettlementFileSetting SET webadd = 'http://127.0.0.1:8088/FOSett_prce_{ddMMyyyy}.csv'")
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' File > BOD Process, Holding Data: the group's file (a holding file written here, named in the file's setting) is
    ''' imported into its table and its post procedure turns it into the clients' stock.
    ''' </summary>
    <Fact>
    Public Sub BODProcess_ImportsTheHoldingFileIntoTheClientsStock()
        ' The form takes the file's folder and name apart at the last backslash, as the setting writes them.
        Dim sDir As String = Path.Combine(Path.GetTempPath, "xHawkEyeBOD")
        Directory.CreateDirectory(sDir)
        Dim sFile As String = sDir & "\holding.csv"
        File.WriteAllText(sFile, "ClientCode,ScripCode,ISIN,Qty,HoldingType" & vbCrLf & "BD01,59911,INBDTEST0001,12,DPF" & vbCrLf)
        DatabaseTests.Exec("DELETE FROM HoldingData WHERE ClientCode = 'BD01'", "UPDATE FileImport SET FileName = '" & sFile & "' WHERE FileGroup = 'HoldingData'")
        NeedMdi()
        Using frm As New xHawkEyeServer.frmBODProcess
            ClickIn(frm, "btnHoldingDataImport")
            Assert.Equal("Holding File", CStr(Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(frm, "c1fgUploadData")(1, 1)))
            ClickIn(frm, "btnImport")
        End Using
        Assert.Equal(12, CInt(Scalar("SELECT DPF FROM Stock WHERE CCode = 'BD01' AND SCode = '59911'")))
    End Sub
    ''' <summary>
    ''' Masters > LDFile Import (Client Activation Data): the form its menu item opens takes the group's file from its
    ''' FileImport row (here a file of the test's own), loads it and sets the clients' Active flag from it.
    ''' </summary>
    <Fact>
    Public Sub LDFileImport_SetsTheClientsActiveFlag()
        Directory.CreateDirectory(Path.Combine(Path.GetTempPath, "xHawkEyeLD"))
        File.WriteAllText(Path.Combine(Path.GetTempPath, "xHawkEyeLD", "activation.csv"), "LD01,N" & vbCrLf)
        Dim sFile As String = Path.Combine(Path.GetTempPath, "xHawkEyeLD", "activation.csv").Replace("/"c, "\"c)
        DatabaseTests.Exec("DELETE FROM CUSTOMERMASTER WHERE ClientCode = 'LD01'",
            "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, BranchID, Active) VALUES ('LD01', 'Activation One', 'BR01', 'Y')",
            "UPDATE FileImport SET FileName = '" & sFile & "' WHERE FileGroup = 'LDFile'")
        NeedMdi()
        ' As the menu item makes it (MDIRiskPert DispFileImp1Form), shown on its own as the other form tests show theirs.
        Using frm As New xHawkEyeServer.frmFileImport1("LDFile") With {.MDIMenuItem = CType(ServerStartTests.MenuItem("mnuMast_LDFileImport"), ToolStripMenuItem)}
            Using tmrAnswer As New Timer With {.Interval = 200}
                AddHandler tmrAnswer.Tick, AddressOf ServerStartTests.AnswerModalBoxes
                tmrAnswer.Start()
                frm.Show()
            End Using
            Assert.Equal("\xHawkEyeLD\activation.csv", Ctl(Of Control)(frm, "xtbFileName").Text)
            ClickIn(frm, "btnImport")
            Assert.Equal("Client activation (client, Y or N) - Uploaded successfully", Ctl(Of Control)(frm, "lblStatus").Text)
            frm.Close()
        End Using
        Assert.Equal("N", CStr(Scalar("SELECT Active FROM CUSTOMERMASTER WHERE ClientCode = 'LD01'")))
    End Sub
    ''' <summary>
    ''' Masters > NSE FNO SPAN Import: the form its menu item opens reads the SPAN file of its FileImport row on its thread and
    ''' logs the upload a success; its reload timer takes the minutes of the shipped settings (Span_SN).
    ''' </summary>
    <Fact>
    Public Sub NseFnoSpanImport_ReadsTheFileAndReloadsAtTheShippedInterval()
        ' The server listens, as it does behind its menus (its start hands the SPAN module the connection): the import ends
        ' by telling the clients of the new file.
        ServerRequestTests.ServerPort()
        xSPAN.mdlCommon.g_sSpanConnStr = DatabaseTests.ConnStr()
        ' The segments' newest SPAN files, which the server sends its clients (the module mdlReq_xHawkEye is the server's own).
        Dim htSpanFiles As Hashtable = CType(GetType(xHawkEyeServer.frmScripMastImport).Assembly.GetType("xHawkEyeServer.mdlReq_xHawkEye").GetField("g_htSPANDetails").GetValue(Nothing), Hashtable)
        htSpanFiles.Remove("SN")
        Dim sDir As String = Path.Combine(Path.GetTempPath, "xHawkEyeSPAN")
        Directory.CreateDirectory(sDir)
        Dim sName As String = "nsccl." & Format(Today, "yyyyMMdd") & ".i9.spn"
        File.WriteAllText(Path.Combine(sDir, sName), "<spanFile><pointInTime><clearingOrg><ec>NSCCL</ec><phyPf><pfCode>SPANSN</pfCode>" &
                          "<phy><p>500</p></phy></phyPf></clearingOrg></pointInTime></spanFile>")
        Dim sCfg As String = Path.GetTempFileName
        File.Copy(ServerStartTests.ShippedFile(Path.Combine("xHawkEyeServer", "src", "ServerConfig.cfg")), sCfg, True)
        xHawkEyeServer.mdlCommon.g_oUserINFO = New ClassLibrary.clsPersistValues(sCfg)
        DatabaseTests.Exec("DELETE FROM UploadLog WHERE FileName = '" & sName & "'",
             "UPDATE FileImport SET FileName = '" & Path.Combine(sDir, sName).Replace("/"c, "\"c) & "' WHERE FileType = 'SPANFO'")
        NeedMdi()
        ' As the menu item makes it (mdlCommon DispFileImpScripMast "SN", "MASTERUPDATE", "SPANFO").
        Using frm As New xHawkEyeServer.frmScripMastImport("SN", "MASTERUPDATE", "SPANFO", False) With {.MDIMenuItem = CType(ServerStartTests.MenuItem("mnuMast_SPANImport_NSEFNO"), ToolStripMenuItem)}
            ClickIn(frm, "btnImport")
            Assert.Equal("4", Ctl(Of Control)(frm, "xtbInterval").Text)
            ' The reader's thread ends by keeping the segment's newest file, which the clients are sent.
            Assert.True(ServerStartTests.WaitFor(Function() htSpanFiles.Contains("SN")))
            Assert.Equal("SPAN File Uploaded Successfully", Ctl(Of Label)(frm, "lblStatus").Text)
        End Using
        Assert.Equal("Success", CStr(Scalar("SELECT Status FROM UploadLog WHERE FileName = '" & sName & "'")))
        File.Delete(sCfg)
    End Sub
    ''' <summary>
    ''' File Export > Mcx Trade File Export, Start: the MCX trades of the day go to the export's file once; a second run adds
    ''' only the trades that came since.
    ''' </summary>
    <Fact>
    Public Sub McxTradeExport_AppendsEachTradeOnce()
        Dim sDir As String = Path.Combine(Path.GetTempPath, "xHawkEyeMCX")
        If Directory.Exists(sDir) Then Directory.Delete(sDir, True)
        Directory.CreateDirectory(sDir)
        DatabaseTests.Exec("DELETE FROM Trades WHERE Exch = 'M'",
             "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, ClientCode, ScripCode, Symbol, BuySell, Qty, Rate, Value, UploadType, TradeNo) VALUES (5, 'M', 'M', GETDATE(), 'MX01', '1', 'GOLD', 'B', 1, 70000, 70000, 3, 'MXT1')")
        NeedMdi()
        ServerStartTests.MenuItem("mnuFileEXport_McxTrade").PerformClick()
        Using frm As Form = xHawkEyeServer.mdlCommon.g_ofrmexport
            ' What btnOpenFile does once its save dialog returns the file chosen.
            Dim tp As Type = GetType(xHawkEyeServer.FrmExport)
            tp.GetProperty("FilePath", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, sDir & "\MCXTrades.csv")
            tp.GetMethod("UpdateXtbTag", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {New xHawkEyeServer.clsUploadData})
            tp.GetField("objUploadData", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, Ctl(Of Control)(frm, "xtbFileName").Tag)
            ClickIn(frm, "btnImport")
            DatabaseTests.Exec("INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, ClientCode, ScripCode, Symbol, BuySell, Qty, Rate, Value, UploadType, TradeNo) VALUES (5, 'M', 'M', GETDATE(), 'MX01', '1', 'GOLD', 'S', 1, 70100, 70100, 3, 'MXT2')")
            ClickIn(frm, "btnImport")
        End Using
        Dim sText As String = File.ReadAllText(Path.Combine(sDir, "MCXTrades.csv"))
        Assert.Equal({1, 1}, {"MXT1", "MXT2"}.Select(Function(t) sText.Split({t}, StringSplitOptions.None).Length - 1).ToArray)
    End Sub

    ''' <summary>
    ''' Reports > Display Data (its VaR margin and dealer terminal views), Mapped EntityID and Search Data, each through its
    ''' form: the report picked from its list (DISPLAYDATA, SEARCHDATA) runs its procedure and the grid's first row shows the
    ''' test's row: an NSE VaR rate, a terminal's dealer, the entity a login is mapped to, the client whose name holds the text.
    ''' </summary>
    <Fact>
    Public Sub ReportLists_ShowTheRowsOfTheirProcedures()
        DatabaseTests.Exec("DELETE FROM VarMargin", "DELETE FROM DealerTerminalIDMapping", "DELETE FROM EntityMaster WHERE EntityId = 'RLBR'",
             "DELETE FROM LoginMaster WHERE LoginID = 'RLLOGIN'", "DELETE FROM CUSTOMERMASTER WHERE ClientCode = 'RL01'",
             "INSERT INTO VarMargin (SecSymbol, Series, ISIN, SecVar, IndexVar, VarMargin, AdhocMargin, TotalVarMarginRate) VALUES ('VMTEST', 'EQ', 'INVMTEST0001', 12.5, 0, 12.5, 0, 16)",
             "INSERT INTO DealerTerminalIDMapping (TerminalID, DealerID) VALUES ('RLTERM', 'RLDLR')",
             "INSERT INTO LoginMaster (LoginID, Pwd, BranchID, UserRight) VALUES ('RLLOGIN', 'X', 'RLBR', 2)",
             "INSERT INTO EntityMaster (EntityId, EntityName, ParentId, BusinessType, Lineage, Depth, BackOfficeLogin) VALUES ('RLBR', 'Pune Branch', 'HO', 'BRANCH', '\HO\RLBR\', 1, '\RLLOGIN\')",
             "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName) VALUES ('RL01', 'Reportlist Searched')")
        NeedMdi()
        Dim aCases = {
            New With {.Form = CType(Function() New xHawkEyeServer.frmDisplayData, Func(Of Form)), .List = "cmbSelect", .Item = "VARMARGINNSE", .Text = "", .Button = "btnShow", .Grid = "c1fgDisplayData", .Expected = "VMTEST|EQ"},
            New With {.Form = CType(Function() New xHawkEyeServer.frmDisplayData, Func(Of Form)), .List = "cmbSelect", .Item = "Dealer TerminalID Mapping", .Text = "", .Button = "btnShow", .Grid = "c1fgDisplayData", .Expected = "RLTERM|RLDLR"},
            New With {.Form = CType(Function() New xHawkEyeServer.frmMappedEntityID, Func(Of Form)), .List = "cmbSelect", .Item = "RLLOGIN", .Text = "", .Button = "btnShow", .Grid = "c1fgMappedEntityID", .Expected = "RLBR|Pune Branch"},
            New With {.Form = CType(Function() New xHawkEyeServer.frmSearch, Func(Of Form)), .List = "cmbTableName", .Item = "CLIENT", .Text = "Reportlist", .Button = "btnSearch", .Grid = "c1fgSearchData", .Expected = "RL01|Reportlist Searched"}}
        For Each oCase In aCases
            Using frm As Form = oCase.Form.Invoke()
                frm.Show()
                SelectText(Ctl(Of ComboBox)(frm, oCase.List), oCase.Item)
                If oCase.Text <> "" Then Ctl(Of Control)(frm, "xtbCodeName").Text = oCase.Text
                ClickIn(frm, oCase.Button)
                Dim c1fg = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(frm, oCase.Grid)
                Assert.Equal(oCase.Expected, CStr(c1fg(1, 0)) & "|" & CStr(c1fg(1, 1)))
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Help > Server Menus writes the menus as inserts into formmaster (run here, they give each menu's caption); Tools >
    ''' Fund Transfer Day Update saves the days; the client bank import (frmCustBankImport) loads the file's accounts; and
    ''' Transaction > All Trades lists the trade files of TradeMasterImport with the file last chosen.
    ''' </summary>
    <Fact>
    Public Sub MenuTables_TakeAndListWhatTheFormsWrite()
        Dim sBank As String = Path.Combine(Path.GetTempPath, "custbank.csv")
        Dim sMenus As String = Path.Combine(Application.StartupPath, "FormMaster.csv")
        File.Delete(sMenus)
        DatabaseTests.Exec("DELETE FROM formmaster", "UPDATE TradeMasterImport SET FileName = '' WHERE FileType = 'NSE'")
        NeedMdi()
        ClickMenu("mnuHelp_ServerMenus")
        DatabaseTests.Exec(File.ReadAllLines(sMenus))
        Assert.Equal("Display Data", CStr(Scalar("SELECT FormCaption FROM formmaster WHERE FormClickName = 'mnuRep_DispData'")))
        Using frm As New xHawkEyeServer.frmFundTrfDayUpdate
            frm.Show()
            Ctl(Of Control)(frm, "xtbFundTrfDay").Text = "3"
            ClickIn(frm, "btnUpdate")
        End Using
        Assert.Equal(3, CInt(Scalar("SELECT FUNDTRFDAY FROM FUNDTRFDAYUPDATE")))
        ' The second file's copy fails (an account number longer than its column), and the accounts already loaded stay.
        For Each sLine As String In New String() {"CB01,001122", "CB02," & New String("9"c, 31)}
            File.WriteAllText(sBank, sLine & ",SAVINGS,State Bank,BR1,SBIN0001,Y,NSE" & vbCrLf)
            Using frm As New xHawkEyeServer.frmCustBankImport
                frm.Show()
                Ctl(Of Control)(frm, "xtbFileName").Text = sBank
                ClickIn(frm, "btnImport")
            End Using
            Assert.Equal("001122|State Bank", CStr(Scalar("SELECT AccNo + '|' + BankName FROM Customer_BankMaster WHERE ClientCode = 'CB01'")))
        Next
        DatabaseTests.Exec("UPDATE TradeMasterImport SET FileName = 'C:\Trades\nsecash.txt' WHERE FileType = 'NSE'")
        Using frm As New xHawkEyeServer.frmAllTrades
            frm.Show()
            Dim c1fg = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(frm, "cfgAllTrades")
            Assert.Equal(7, c1fg.Rows.Count)
            Assert.Equal("NSE|\Trades\nsecash.txt|NCDEX", CStr(c1fg(1, 0)) & "|" & CStr(c1fg(1, 2)) & "|" & CStr(c1fg(6, 0)))
        End Using
    End Sub

    ''' <summary>
    ''' File > Daily Import of the exposure margin file under an extension other than csv/txt, which clsUploadFile reads by
    ''' its table's definition (GetTableDefn, from the catalogs): the File Type cell shows the table's layout, and the file's
    ''' line lands in ExposureMargin with its total.
    ''' </summary>
    <Fact>
    Public Sub DailyImport_ReadsTheFileByItsTablesDefinition()
        Dim sDir As String = Path.Combine(Path.GetTempPath, "xHawkEyeELM")
        Directory.CreateDirectory(sDir)
        Dim sFile As String = sDir & "\ael_" & Format(Today, "ddMMyyyy") & ".dat"
        File.WriteAllText(sFile, "Sr No,Symbol,Instrument Type,Normal ELM Margin,Additional ELM Margin,Total" & vbCrLf & "1,DITEST,OTHSTK,5,1,6" & vbCrLf)
        DatabaseTests.Exec("DELETE FROM ExposureMargin WHERE ScripName = 'DITEST'", "UPDATE FileImport SET FileName = '" & sFile & "' WHERE FileGroup = 'ExpMgn'")
        xHawkEyeServer.mdlCommon.gblVar.Seg4Viewing = New xHawkEyeDataLayer.clsDAL(DatabaseTests.ConnStr()).getSegAllowed()
        NeedMdi()
        Using frm As New xHawkEyeServer.frmFileImport("ExpMgn")
            frm.Show()
            Dim c1fg = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(frm, "cfgImport")
            Assert.True(ServerStartTests.WaitFor(Function() c1fg.Rows.Count = 2))
            GetType(xHawkEyeServer.frmFileImport).GetMethod("cfgImport_CellButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {c1fg, New C1.Win.C1FlexGrid.RowColEventArgs(1, 1)})
            Dim c1fgFormat = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(frm, "cfgFileFormat")
            Assert.Equal("ScripName|50|varchar", CStr(c1fgFormat(0, 2)) & "|" & CStr(c1fgFormat(1, 2)) & "|" & CStr(c1fgFormat(2, 2)))
            c1fg(1, 0) = True
            ' The upload asks whether to go on with a name its extensions do not list (Yes), and ends on a box with its status.
            Dim lbl = Ctl(Of Control)(frm, "lblStatus")
            Dim iAnswered As Integer = 0
            Using tmrAnswer As New Timer With {.Interval = 200}
                AddHandler tmrAnswer.Tick, Sub()
                                               If Application.OpenForms.Cast(Of Form).Any(Function(f) f.Modal) Then iAnswered += 1
                                               AnswerYes(Nothing, EventArgs.Empty)
                                           End Sub
                tmrAnswer.Start()
                ClickIn(frm, "btnImport")
                Assert.True(ServerStartTests.WaitFor(Function() lbl.Text.EndsWith("Uploaded successfully")))
                iAnswered = 0
                Assert.True(ServerStartTests.WaitFor(Function() iAnswered > 0))
            End Using
            Assert.Equal(6.0, Convert.ToDouble(Scalar("SELECT TotalExpMgn FROM ExposureMargin WHERE ScripName = 'DITEST'")))
        End Using
    End Sub

    ''' <summary>
    ''' File > Initial Margin, with a SPAN file's risk arrays in memory: the margins of every segment are computed afresh
    ''' from the positions of its procedure (none of the nine is missing: no error 2812), e.g. a BSE F&amp;O position of 10
    ''' whose worst scenario loses 300 a unit.
    ''' </summary>
    <Fact>
    Public Sub InitialMargin_TakesThePositionsOfEverySegment()
        Dim iExpiry As Long = ClassLibrary.mdlCommon.D2N(New Date(2026, 12, 31))
        DatabaseTests.Exec("DELETE FROM ClientPositionDaily WHERE ClientCode = 'IM01'", "DELETE FROM SPANExposureMgnBSE WHERE ClientCode = 'IM01'",
             "INSERT INTO ClientPositionDaily (ClientCode, Seg, Exch, ExchType, ScripCode, ScripCodeNse, Expiry, NetQty, Rate) VALUES ('IM01', 8, 'B', 'D', '899001', 'IMTEST', " & iExpiry & ", 10, 500)")
        Dim stRAD As New xSPAN.mdlCommon.RAD
        stRAD.RA = New Single() {100, -100, 200, -200, 300, -300, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0}
        stRAD.Delta = 1
        stRAD.Price = 500
        xSPAN.mdlCommon.g_htRiskArrays("IMTEST20261231F0") = stRAD
        xSPAN.mdlCommon.g_htContractDetails("IMTEST") = New xSPAN.mdlCommon.ContractDetails With {.Expiries = New String() {"20261231"}}
        Dim iBefore As Integer = DatabaseTests.ErrLogText().Length
        xSPAN.mdlCommon.g_sSpanConnStr = DatabaseTests.ConnStr()
        NeedMdi()
        ClickMenu("mnuFile_MorningSPAN")
        Assert.DoesNotContain("2812", DatabaseTests.ErrLogText().Substring(iBefore))
        Assert.Equal(3000.0, CDbl(Scalar("SELECT SpanMgn FROM SPANExposureMgnBSE WHERE ClientCode = 'IM01'")))
        DatabaseTests.Exec("DELETE FROM ClientPositionDaily WHERE ClientCode = 'IM01'", "DELETE FROM SPANExposureMgnBSE WHERE ClientCode = 'IM01'")
    End Sub

    ''' <summary>
    ''' The imports' file-name check (mdlCommon ValidateFilename, as File > Daily Import and the BOD process run it): an NSE
    ''' position file must carry the broker's trading member code (TradingMemberCodeMaster) and the last trading day; another
    ''' member's file is refused (the box asking whether to go on is answered No).
    ''' </summary>
    <Fact>
    Public Sub PositionFileName_CarriesTheMembersCode()
        DatabaseTests.Exec("UPDATE TradingMemberCodeMaster SET TMCode = '12345' WHERE Segment = 'EQUITY'")
        xHawkEyeServer.mdlCommon.g_sConnStr = DatabaseTests.ConnStr()
        Dim sDay As String = Today.AddDays(If(Today.DayOfWeek = DayOfWeek.Monday, -3, -1)).ToString("ddMMyyyy")
        Try
            Using tmrAnswer As New Timer With {.Interval = 200}
                AddHandler tmrAnswer.Tick, AddressOf ServerStartTests.AnswerModalBoxes
                tmrAnswer.Start()
                Assert.Equal({True, False}, {"12345", "99999"}.Select(Function(c) xHawkEyeServer.mdlCommon.ValidateFilename("F_PS03_" & c & "_" & sDay & ".CSV", "PS03")).ToArray)
            End Using
        Finally
            DatabaseTests.Exec("UPDATE TradingMemberCodeMaster SET TMCode = '90001' WHERE Segment = 'EQUITY'")
        End Try
    End Sub
End Class
