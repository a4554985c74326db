Imports System.Net.Sockets
Imports System.Reflection
Imports ClassLibrary
Imports xHawkEyeStructures
Imports xHawkEyeStructures.clsDashBoardStructures
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEye.Tests.ServerRequestTests

''' <summary>
''' The dashboards and the client-specific report families over the real socket (ServerRequestTests' listener and client):
''' each row sends one request of a family with its fields and checks one value of the reply, computed by db/240-242's
''' procedures from the rows Seed puts in: two clients of branch DSHBR seen by the login DASHRM, their trades of the day
''' through the trade import (NSE cash DSH01 buys 10 RELIANCE at 2400 and sells 10 at 2500; NSE F&amp;O DSH01 buys 100 NIFTY
''' at 20100, DSH02 sells 50 at 20000 against 25 bought at 19800 the day before) and, by INSERT (their files are the back
''' office's and xSPAN's), their BOD position, margins, ledgers, holdings and a cheque; in the entity tree DSH01 stands under
''' an entity of login DASHRM, DSH02 under one of OTHERRM (the login filter of the Galroria summary).
''' </summary>
Public Class DashboardRequestTests
    Private Shared m_bSeeded As Boolean

    Private Shared Sub Seed()
        If m_bSeeded Then Return
        Dim iExpiry As Integer = CInt((New Date(Today.Year, Today.Month, 25).AddMonths(1) - #1/1/1980#).TotalSeconds)
        DatabaseTests.Exec(
            "DELETE FROM Trades", "DELETE FROM ClientPositionDaily", "DELETE FROM Ledger",
            "DELETE FROM HoldingData", "DELETE FROM ChequeUpload", "DELETE FROM CUSTOMERMASTER WHERE ClientCode IN ('DSH01', 'DSH02')",
            "DELETE FROM LoginMaster WHERE LoginID = 'DASHRM'", "DELETE FROM DashClientProfile WHERE ClientCode = 'DSH01'",
            "INSERT INTO LoginMaster (LoginID, Pwd, BranchID, ISHO) VALUES ('DASHRM', 'X', 'DSHBR', 0)",
            "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, BranchID, FamilyCode, DealerCode, Mobile, MarginLimit) VALUES ('DSH01', 'Dash One', 'DSHBR', 'FAM1', 'D01', '9800000001', 500000)",
            "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, BranchID, FamilyCode, DealerCode, Mobile, MarginLimit) VALUES ('DSH02', 'Dash Two', 'DSHBR', 'FAM1', 'D01', '9800000002', 100000)",
            "INSERT INTO DashClientProfile (ClientCode, Category, DPId, POA, LAS, RMCode, MACode) VALUES ('DSH01', 'HNI', 'IN300001', 'Y', 'N', 'RM01', 'S01')",
            "INSERT INTO ClientPositionDaily (ClientCode, Seg, Exch, ExchType, ScripCode, ScripCodeNse, SymbolSeries, Expiry, BuyQty, NetQty, Rate, Value) VALUES ('DSH02', 2, 'N', 'D', 'NIFTY', 'NIFTY', 'NIFTY', " & iExpiry & ", 25, 25, 19800, 495000)",
            "INSERT INTO Ledger (ClientCode, Exchange, Segment, VoucherDate, Amount, DrCr) VALUES ('DSH01', 'NSE', 'EQUITY', GETDATE(), 400000, 'C')",
            "INSERT INTO Ledger (ClientCode, Exchange, Segment, VoucherDate, Amount, DrCr) VALUES ('DSH02', 'NSE', 'EQUITY', DATEADD(day, -40, GETDATE()), 25000, 'D')",
            "INSERT INTO HoldingData (ClientCode, ScripCode, Qty, HoldingType) VALUES ('DSH01', 'RELIANCE', 50, 'BEN')",
            "INSERT INTO ChequeUpload (ClientCode, ChequeNo, Amount) VALUES ('DSH02', '777', 15000)",
            "DELETE FROM EntityMaster WHERE EntityId IN ('DSHE1', 'DSHE2', 'DSH01', 'DSH02')",
            "INSERT INTO EntityMaster (EntityId, ParentId, BackOfficeLogin) VALUES ('DSHE1', 'HO', '\DASHRM\')",
            "INSERT INTO EntityMaster (EntityId, ParentId, BackOfficeLogin) VALUES ('DSHE2', 'HO', '\OTHERRM\')",
            "INSERT INTO EntityMaster (EntityId, ParentId) VALUES ('DSH01', 'DSHE1')", "INSERT INTO EntityMaster (EntityId, ParentId) VALUES ('DSH02', 'DSHE2')")
        ' The day's trades come in through the trade import (clsReadTrdFile): NSE cash, then NSE F&O (NIFTY future).
        ImportTrades(xHawkEyeServer.eUploadType.NSE, {"1,11,RELIANCE,EQ,RELIANCE IND,0,1,1,101,1,1,10,2400,1,DSH01,P1,,,,{T},{T},11,0,{T},D01",
                         "2,11,RELIANCE,EQ,RELIANCE IND,0,1,1,101,1,2,10,2500,1,DSH01,P1,,,,{T},{T},12,0,{T},D01"})
        ImportTrades(xHawkEyeServer.eUploadType.NSEFNO, {"3,11,FUTIDX,NIFTY,{E},0,XX,NIFTY FUT,1,RL,1,102,1,1,100,20100,1,DSH01,P1,OPEN,UNCOVER,{T},{T},13,0,{T},D01",
                         "4,11,FUTIDX,NIFTY,{E},0,XX,NIFTY FUT,1,RL,1,102,1,2,50,20000,1,DSH02,P1,OPEN,UNCOVER,{T},{T},14,0,{T},D01"})
        ' The clients' margins as xSPAN leaves them (the F&O import clears those of the clients it read).
        DatabaseTests.Exec("DELETE FROM SPANExposureMgn")
        DatabaseTests.Exec(
            "INSERT INTO SPANExposureMgn (ClientCode, ScripName, SpanMgn, ExposureMgn, initspanmgn, initexpmgn) VALUES ('DSH01', 'NIFTY', 150000, 30000, 100000, 20000)",
            "INSERT INTO SPANExposureMgn (ClientCode, ScripName, SpanMgn, ExposureMgn, initspanmgn, initexpmgn) VALUES ('DSH02', 'NIFTY', 50000, 10000, 0, 0)")
        m_bSeeded = True
    End Sub

    ''' <summary>
    ''' Reads trade lines of an eUploadType layout from a file, as the server's trade import does; {T} is today's trade time,
    ''' {E} the NIFTY expiry (the 25th of next month). The console's SPAN run that the F&amp;O pass would start is held off.
    ''' </summary>
    Private Shared Sub ImportTrades(ByVal eType As xHawkEyeServer.eUploadType, ByVal asLines() As String)
        xHawkEyeServer.mdlCommon.g_sConnStr = DatabaseTests.ConnStr()
        xSPAN.mdlCommon.g_sSpanConnStr = xHawkEyeServer.mdlCommon.g_sConnStr
        If xHawkEyeServer.mdlCommon.gblVar.ClientType Is Nothing Then xHawkEyeServer.mdlCommon.gblVar.ClientType = "STD"
        Dim sTime As String = Today.ToString("dd MMM yyyy", Globalization.CultureInfo.InvariantCulture) & " 10:15:20"
        Dim sExpiry As String = New Date(Today.Year, Today.Month, 25).AddMonths(1).ToString("ddMMMyyyy", Globalization.CultureInfo.InvariantCulture).ToUpper
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "dashtrades_" & Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllText(sFile, String.Join(vbCrLf, asLines).Replace("{T}", sTime).Replace("{E}", sExpiry) & vbCrLf)
        Dim bSpanRunning As Boolean = xHawkEyeServer.mdlCommon.g_bisAutoSpanRunning
        xHawkEyeServer.mdlCommon.g_bisAutoSpanRunning = True
        Try
            Dim oReader As New xHawkEyeServer.clsReadTrdFile("", 0) With {.UploadType = eType, .FileName = sFile}
            oReader.ReadTrdFile(Nothing)
        Finally
            xHawkEyeServer.mdlCommon.g_bisAutoSpanRunning = bSpanRunning
            File.Delete(sFile)
        End Try
    End Sub

    ''' <summary>A request structure with its string properties empty and the given "name=value;..." set.</summary>
    Private Shared Function Request(ByVal tReq As Type, ByVal sFields As String) As ValueType
        ' Held as ValueType: an Object variable would hand SetValue a copy of the boxed structure.
        Dim oReq As ValueType = CType(Activator.CreateInstance(tReq), ValueType)
        For Each oProp As PropertyInfo In tReq.GetProperties
            If oProp.CanWrite AndAlso oProp.PropertyType Is GetType(String) AndAlso oProp.GetIndexParameters.Length = 0 Then oProp.SetValue(oReq, "")
        Next
        For Each sPair As String In sFields.Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim sName As String = sPair.Split("="c)(0), sValue As String = sPair.Split("="c)(1)
            Dim oProp As PropertyInfo = tReq.GetProperty(sName)
            If oProp IsNot Nothing Then
                oProp.SetValue(oReq, Convert.ChangeType(sValue, oProp.PropertyType))
            Else
                Dim oField As FieldInfo = tReq.GetField(sName, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
                oField.SetValue(oReq, Convert.ChangeType(sValue, oField.FieldType))
            End If
        Next
        Return oReq
    End Function

    ''' <summary>
    ''' The value at a path of a reply, as text: "stRespData(0).TurnOver" takes an element by index, "XM2MData[ClientCode=DSH01].SMgn"
    ''' the element whose field has that value.
    ''' </summary>
    Private Shared Function ValueAt(ByVal oRes As Object, ByVal sPath As String) As String
        Dim oCur As Object = oRes
        For Each sPart As String In sPath.Split("."c)
            Dim sName As String = sPart.Split("("c, "["c)(0)
            Dim t As Type = oCur.GetType
            Dim oProp As PropertyInfo = t.GetProperty(sName)
            oCur = If(oProp IsNot Nothing, oProp.GetValue(oCur), t.GetField(sName, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oCur))
            If sPart.Contains("(") Then oCur = CType(oCur, Array).GetValue(CInt(sPart.Split("("c)(1).TrimEnd(")"c)))
            If sPart.Contains("[") Then
                Dim sSel() As String = sPart.Split("["c)(1).TrimEnd("]"c).Split("="c)
                oCur = CType(oCur, Array).Cast(Of Object).First(Function(o) ValueAt(o, sSel(0)) = sSel(1))
            End If
        Next
        Return Convert.ToString(oCur, Globalization.CultureInfo.InvariantCulture).Trim
    End Function

    ''' <summary>Sends one request and returns the value at sPath of the first reply of code eRes.</summary>
    Private Shared Function Ask(ByVal eReq As MessageCodes, ByVal tReq As Type, ByVal sFields As String, ByVal eRes As MessageCodes, ByVal tRes As Type, ByVal sPath As String) As String
        Seed()
        Using oClient As TcpClient = Connect()
            Dim ns As NetworkStream = oClient.GetStream
            SendMsg(ns, eReq, ClientServer.mdlCommon.Struct2Bytes(Request(tReq, sFields)))
            Return ValueAt(ClientServer.mdlCommon.Bytes2Struct(ReadUntil(ns, eRes), tRes), sPath)
        End Using
    End Function

    ''' <summary>mdlReq_DashBoard (msgReqDashBCEO): the CEO dashboard's report-by-report streams; money in hundredths.</summary>
    <Theory>
    <InlineData(1, MessageCodes.msgResDashBCEOTurnover, "stRespData(1).TurnOver", "301000000")>
    <InlineData(2, MessageCodes.msgResDashBCEOActiveTraders, "stRespData(1).TotalClients", "2")>
    <InlineData(32, MessageCodes.msgResDashBCEOCTGNTrades, "SPANMgn", "20000000")>
    Public Sub DashBoard_CEOReports(ByVal iReport As Integer, ByVal eRes As MessageCodes, ByVal sPath As String, ByVal sExpected As String)
        Dim tRes As Type = If(eRes = MessageCodes.msgResDashBCEOCTGNTrades, GetType(stCDBData), GetType(stCDBDataResponse))
        Assert.Equal(sExpected, Ask(MessageCodes.msgReqDashBCEO, GetType(DataReqStruct), "iReport=" & iReport, eRes, tRes, sPath))
    End Sub

    ''' <summary>mdlReq_DashBoardNew: the intraday and CEO dashboards' requests of one client (DSH01) or all.</summary>
    <Theory>
    <InlineData(MessageCodes.REFRESH_CEO_BOARD, "", MessageCodes.REFRESH_CEO_BOARD, GetType(stCDBDataResponse), "stRespData(1).TotalClients", "2")>
    <InlineData(MessageCodes.CLIENT_DETAILS_REQ_FOR_DB, "ClientCode=DSH01;LoginID=DASHRM", MessageCodes.INTRA_CLIENT_DETAILS_REQ, GetType(ClientDetResponse), "ClDetails(0).RMName", "North RM")>
    <InlineData(MessageCodes.CLIENT_SUMMARY_REQ, "ClientCode=DSH01;LoginID=DASHRM", MessageCodes.INTRA_DASHBOARD_SUMMARY_REQ, GetType(ClientIntraDetResponse), "ClDetails(0).LedBal", "40000000")>
    <InlineData(MessageCodes.CLIENTDBBOD_REQ, "ClientCode=DSH01;LoginID=DASHRM;iReport=4", MessageCodes.CLIENTDATA_RES, GetType(ClientDBBODResponse), "RealTimeClientData(0).BuyQty", "50")>
    <InlineData(MessageCodes.INTRA_DASHBOARD_CLIENT_REQ, "ClientCode=DSH01;LoginID=DASHRM", MessageCodes.DBClientLedger, GetType(stClientPositionResponse), "stClientPosnRespData(1).BuyQty", "100")>
    Public Sub DashBoardNew_Requests(ByVal eReq As MessageCodes, ByVal sFields As String, ByVal eRes As MessageCodes, ByVal tRes As Type, ByVal sPath As String, ByVal sExpected As String)
        Dim tReq As Type = If(eReq = MessageCodes.REFRESH_CEO_BOARD, GetType(DataReqStruct), GetType(stClientRequest))
        Assert.Equal(sExpected, Ask(eReq, tReq, sFields, eRes, tRes, sPath))
    End Sub

    ''' <summary>mdlReqRMDashBoard: the RM dashboard's segment figures, a client's holdings and the login's debtors.</summary>
    <Theory>
    <InlineData(MessageCodes.MsgCd_RMDashBoard, "", MessageCodes.MsgCd_RMDashBoard, GetType(stCDBDataResponse), "stRespData(0).Intraday", "4800000")>
    <InlineData(MessageCodes.MsgCd_RMDBAssetDetailReq, "ClientCode=DSH01;LoginID=DASHRM", MessageCodes.MsgCd_RMDBAssetDetailReq, GetType(stCSSClPosnDataRespone), "stCSSData(0).BENQty", "50")>
    <InlineData(MessageCodes.MsgCd_RMCLSummData, "ClientCode=DSH01;LoginID=DASHRM", MessageCodes.MsgCd_RMTopDebClientReq, GetType(stClSummaryDataResponse), "stSummData(0).ClientCode", "DSH02")>
    Public Sub RMDashBoard_Requests(ByVal eReq As MessageCodes, ByVal sFields As String, ByVal eRes As MessageCodes, ByVal tRes As Type, ByVal sPath As String, ByVal sExpected As String)
        Dim tReq As Type = If(eReq = MessageCodes.MsgCd_RMDashBoard, GetType(DataReqStruct), GetType(stClientRequest))
        Assert.Equal(sExpected, Ask(eReq, tReq, sFields, eRes, tRes, sPath))
    End Sub

    ''' <summary>mdlRMDashBoardNew: the sales MIS dashboard of the login DASHRM (brokerage at RM01's 0.05 %).</summary>
    <Theory>
    <InlineData(MessageCodes.GetIntradaySnapShot, "UserID=DASHRM", MessageCodes.GETINTRADAYSNAPSHOT, "stRespData(0).TradedClients", "1")>
    <InlineData(MessageCodes.GETRMBMPERF, "UserID=DASHRM;StrValue1=RM01", MessageCodes.GETRMBMPERF, "stRespData(0).ActBrok", "1029.5")>
    <InlineData(MessageCodes.GetMISTurnoverReq, "UserID=DASHRM", MessageCodes.GetMISTurnoverReq, "stRespData(0).Group", "DSHBR")>
    Public Sub RMDashBoardNew_Requests(ByVal eReq As MessageCodes, ByVal sFields As String, ByVal eRes As MessageCodes, ByVal sPath As String, ByVal sExpected As String)
        Assert.Equal(sExpected, Ask(eReq, GetType(mdlStructureSalesMisEVNOBEX.DataReqStructNew), sFields, eRes, GetType(mdlStructureSalesMisEVNOBEX.stCDBDataResponseNew), sPath))
    End Sub

    ''' <summary>
    ''' The client-specific families (mdlReq_ClientSpecific): one or two requests of each module for the login DASHRM, and a
    ''' figure of DSH01 (ledger 400000, cash 24000 bought, SPAN 150000 + exposure 30000) or DSH02 (ledger -25000, cheque
    ''' 15000, SPAN 50000 + 10000) in hundredths where the reply carries them so. Altador is mdlReq_xHawkEye's new M2M report,
    ''' whose cash margin (the exposure) goes out as it is.
    ''' </summary>
    <Theory>
    <InlineData("Lanvira", MessageCodes.INT_ReqLanviraM2M, GetType(ClientPosnRequest), "LoginID=DASHRM", MessageCodes.INT_ReqLanviraM2M, GetType(stAlmM2MResponse), "AlmM2MData[ClientCode=DSH01].GrossLedBal", "40000000")>
    <InlineData("DALNELIX", MessageCodes.MSG_DALNELIX_RISK_MONITORING_SUMMARY, GetType(stClientPosnRequestNew), "LoginID=DASHRM", MessageCodes.MSG_DALNELIX_RISK_MONITORING_SUMMARY, GetType(stXM2MResponse), "XM2MData[ClientCode=DSH02].SMgn", "5000000")>
    <InlineData("MINEZO", MessageCodes.MINEZOShortMarginReport, GetType(ClientPosnRequest), "LoginID=DASHRM", MessageCodes.MINEZOShortMarginReport, GetType(stMINEZOShortMargin), "MINEZOShortMargindata[ClientCode=DSH01].SPANMargin", "15000000")>
    <InlineData("Galroria", MessageCodes.SHILPASUMMARYREP, GetType(ClientPosnRequest), "LoginID=DASHRM", MessageCodes.SHILPASUMMARYREP, GetType(stSummaryReportRepsonse), "SummaryData[ClientCode=DSH01].BuyValue", "2400000")>
    <InlineData("Galvetro", MessageCodes.OMS_GET_CLIENTTO, GetType(mdlStructureSalesMis.BrokGridDataReq), "UserID=DASHRM", MessageCodes.OMS_GET_CLIENTTO, GetType(mdlStructureSalesMis.BrokGridData), "Data[EntityID=DSH01].TOVer", "205900000")>
    <InlineData("Synergy", MessageCodes.cs_FO_GET_JOBBER_DETAILS, GetType(SynDataReqStructNew), "UserID=DASHRM", MessageCodes.cs_FO_GET_JOBBER_DETAILS, GetType(stSynJobberDashBoard), "stRespData[JobberCode=DSH01].SpanMgn", "15000000")>
    <InlineData("SRE", MessageCodes.ReqCommodityMarginSummaryII_SRE, GetType(ClientPosnRequest), "LoginID=DASHRM", MessageCodes.ReqCommodityMarginSummaryII_SRE, GetType(mdlStructMCX.stSRECommodityMarginSummaryResponse), "stSREMgnSummData[ClientCode=DSH02].UncLear", "1500000")>
    <InlineData("Enrich", MessageCodes.ENRICH_M2M_REPORT, GetType(ClientPosnRequest), "LoginID=DASHRM", MessageCodes.ENRICH_M2M_REPORT, GetType(stXM2MResponse), "XM2MData[ClientCode=DSH01].CashBuyValue", "2400000")>
    <InlineData("Altador", MessageCodes.NewMTMReport, GetType(ClientPosnRequest), "LoginID=DASHRM", MessageCodes.XM2M_RESP_CLIENT, GetType(stXM2MResponse), "XM2MData[ClientCode=DSH01].CashBuyValue", "30000")>
    <InlineData("Alvomex", MessageCodes.ALVOMEXSENDCOMBM2MREPORTREQUEST, GetType(ClientPosnRequest), "LoginID=DASHRM", MessageCodes.ALVOMEXSENDCOMBM2MREPORTREQUEST, GetType(stAlvomexCombinedM2MReportResponse), "stAlvomexCombM2MDt[ClientCode=DSH01].FNOMargin", "180000")>
    <InlineData("Consortium", MessageCodes.ConsortiumOverAllCashSummary, GetType(ClientPosnRequest), "LoginID=DASHRM", MessageCodes.ConsortiumOverAllCashSummary, GetType(stCONCashSummaryResponse), "stSummData[ClientCode=DSH02].LedgerBal", "-2500000")>
    <InlineData("Dorlalix", MessageCodes.DORLALIX_SUMM_REQ, GetType(ClientPosnRequest), "LoginID=DASHRM", MessageCodes.DORLALIX_SUMM_REQ, GetType(stVenSummResponse), "SummData[ClientCode=DSH02].LedBal", "-2500000")>
    <InlineData("Globe", MessageCodes.REQ_GLOBE_COMBINEDSUMM_DATA, GetType(ClientPosnRequest), "LoginID=DASHRM", MessageCodes.REQ_GLOBE_COMBINEDSUMM_DATA, GetType(stGlobeCombinedSummaryRes), "stCombSummData[ClientCode=DSH01].TotalMargin", "18000000")>
    <InlineData("EVNOBEX", MessageCodes.REQ_EVNOBEX_DEALER, GetType(stEVNOBEXDataRequest), "LoginID=DASHRM", MessageCodes.REQ_EVNOBEX_DEALER, GetType(stEVNOBEXDealerMaster), "Data(0).DealerID", "D01")>
    <InlineData("EVNOBEX", MessageCodes.REQ_EVNOBEX_DEALER, GetType(stEVNOBEXDataRequest), "LoginID=DASHRM", MessageCodes.REQ_EVNOBEX_DEALER, GetType(stEVNOBEXDealerMaster), "Data(0).DealerName", "Dealer One")>
    <InlineData("EVNOBEX", MessageCodes.REQ_EVNOBEX_SALESPERSON, GetType(stEVNOBEXDataRequest), "LoginID=DASHRM", MessageCodes.REQ_EVNOBEX_SALESPERSON, GetType(stEVNOBEXDealerMaster), "Data(0).DealerName", "Sales One")>
    <InlineData("EvlaLia", MessageCodes.stReqElmeVexCashFNOMgnCover, GetType(ClientPosnRequest), "LoginID=DASHRM", MessageCodes.stReqElmeVexCashFNOMgnCover, GetType(stElmeVexCashFNOMgnCoverResponse), "stElmeVexCashFNOMgnCover[ClientCode=DSH01].ClientName", "Dash One")>
    <InlineData("Raldavel", MessageCodes.RALDAVEL_OPTION_FNO_M2M, GetType(ClientPosnRequest), "LoginID=DASHRM", MessageCodes.RALDAVEL_OPTION_FNO_M2M, GetType(stRaldavelOptionM2MResponse), "stRaldavelOptionM2MDt[ClientCode=DSH02].LedBal", "-25000")>
    <InlineData("EvdeRia", MessageCodes.REQ_ALL_SEG_SMRY, GetType(ClientPosnRequest), "LoginID=DASHRM", MessageCodes.REQ_ALL_SEG_SMRY, GetType(stClSummaryDataResponse), "stSummData[ClientCode=DSH01].SPAN", "15000000")>
    <InlineData("Globe", MessageCodes.Req_TMTurnOver_NSE, GetType(ClientPosnRequest), "LoginID=DASHRM", MessageCodes.Req_TMTurnOver_NSE, GetType(TradePositionRes), "TradePos[ClientCode=101].TradeNo", "4900000")>
    <InlineData("Dorlalix", MessageCodes.EVNOBEX_ALLSEG_BRANCHTO_REQ, GetType(stEVNOBEXDataRequest), "LoginID=DASHRM", MessageCodes.EVNOBEX_ALLSEG_BRANCHTO_REQ, GetType(stAllSegmentBranchwiseTO), "Data[BranchID=DSHBR].NSEFO", "301000000")>
    <InlineData("EVNOBEX", MessageCodes.REQ_EVNOBEX_NSECASH, GetType(stEVNOBEXDataRequest), "LoginID=DASHRM", MessageCodes.REQ_EVNOBEX_NSECASH, GetType(stNFNOSegResponse), "NFNOSegment[ClientCode=DSH01].CashLedBal", "40000000")>
    <InlineData("Alvomex", MessageCodes.SENDGROSSMARGINREQUEST, GetType(ClientPosnRequest), "LoginID=DASHRM", MessageCodes.SENDGROSSMARGINREQUEST, GetType(stAlvomexGrossMargin), "stAlvomexGrossMarginDt[Segment=NF].Margin", "240000")>
    <InlineData("EvdeRia", MessageCodes.GET_JOBSTATUS, GetType(stEVNOBEXDataRequest), "LoginID=DASHRM;SymbolSeries=NSE", MessageCodes.GET_JOBSTATUS, GetType(stOptionGreekResponse), "OptionGreek(0).ClientCode", "1")>
    <InlineData("Galroria", MessageCodes.SHILPASUMMARYREP, GetType(ClientPosnRequest), "LoginID=OTHERRM", MessageCodes.SHILPASUMMARYREP, GetType(stSummaryReportRepsonse), "SummaryData(0).ClientCode", "DSH02")>
    <InlineData("Raldavel", MessageCodes.RALDAVEL_REAL_TIME_RISK, GetType(ClientPositionDataRequest), "LoginID=DASHRM", MessageCodes.RALDAVEL_REAL_TIME_RISK, GetType(stRealTimeRiskDataResponse), "stSRealTime[ClientCode=DSH02].BODLedger", "-25000")>
    Public Sub ClientFamilies_Reports(ByVal sFamily As String, ByVal eReq As MessageCodes, ByVal tReq As Type, ByVal sFields As String, ByVal eRes As MessageCodes, ByVal tRes As Type, ByVal sPath As String, ByVal sExpected As String)
        Assert.Equal(sExpected, Ask(eReq, tReq, sFields, eRes, tRes, sPath))
    End Sub

    ''' <summary>
    ''' mdlReq_EvlaLia's plain branch-client request lists the debit clients whose ledger entries are iFrom to iTo days old:
    ''' for 5 to 15 days a client owing since 10 days back (DSH03, put in for this case alone), not DSH02 (40 days, the T-30 list).
    ''' </summary>
    <Fact>
    Public Sub EvlaLia_BranchClientDetails_TakesTheDaysAsked()
        Seed()
        DatabaseTests.Exec("INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, BranchID) VALUES ('DSH03', 'Dash Three', 'DSHBR')",
            "INSERT INTO Ledger (ClientCode, Exchange, Segment, VoucherDate, Amount, DrCr) VALUES ('DSH03', 'NSE', 'EQUITY', DATEADD(day, -10, GETDATE()), 5000, 'D')")
        Try
            Assert.Equal("DSH03", Ask(MessageCodes.VelveFenPhodoBrClDetRequest, GetType(MiretorClientDetReqMaalPhodo), "iFrom=5;iTo=15",
                                      MessageCodes.VelveFenPhodoBrClDetRequest, GetType(MiretorClientDetRepMaalPhodo), "Data(0).ClientCode"))
        Finally
            DatabaseTests.Exec("DELETE FROM Ledger WHERE ClientCode = 'DSH03'", "DELETE FROM CUSTOMERMASTER WHERE ClientCode = 'DSH03'")
        End Try
    End Sub

    ''' <summary>mdlReq_Dorlalix's combined report II sends each commodity figure in its own field: DSH01's commodity ledger (put in for this case alone).</summary>
    <Fact>
    Public Sub Dorlalix_CombinedReportII_SendsTheCommodityLedger()
        Seed()
        DatabaseTests.Exec("INSERT INTO Ledger (ClientCode, Exchange, Segment, VoucherDate, Amount, DrCr) VALUES ('DSH01', 'MCX', 'COMMODITY', GETDATE(), 3000, 'C')")
        Try
            Assert.Equal("300000", Ask(MessageCodes.DORLALIX_COMBINED_REP_II_REQ, GetType(ClientPosnRequest), "LoginID=DASHRM",
                                       MessageCodes.DORLALIX_COMBINED_REP_II_REQ, GetType(stVENCombinedReportIIResponse), "stCombIIData[ClientCode=DSH01].CommLedbal"))
        Finally
            DatabaseTests.Exec("DELETE FROM Ledger WHERE ClientCode = 'DSH01' AND Segment = 'COMMODITY'")
        End Try
    End Sub
End Class
