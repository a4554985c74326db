Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.clsUtilityStructures

''' <summary>
''' The report, position, master and utility requests of the client program over a real socket (ServerRequestTests'
''' client), one table of message codes per request family. The rows they answer from go in once: a client through the
''' client master request, e-mail settings, a voucher and a CTCL terminal through their save requests, and the day's trades,
''' BOD position, scrip rates, holding, margins and their history, ledger vouchers, limits, exchange figures, first trades,
''' trade differences, ban, zone and the broker's own lists (written by the imports, the SPAN calculation, the back office
''' and the server's forms) through clsADO.
''' Each case finds in its reply the text and the number the procedures computed from those rows.
''' </summary>
Public Class ReportRequestTests
    Private Shared ReadOnly m_oLock As New Object
    Private Shared m_bSeeded As Boolean

    Private Shared Sub Seed()
        SyncLock m_oLock
            If m_bSeeded Then Return
            DatabaseTests.Exec(
                "DELETE FROM Trades WHERE ClientCode = 'CLRPT1'", "DELETE FROM ClientPositionDaily WHERE ClientCode = 'CLRPT1'",
                "DELETE FROM Ledger WHERE ClientCode = 'CLRPT1'", "DELETE FROM MarketWidePosnLimit WHERE Symbol = 'RPTSCRIP'",
                "DELETE FROM ZoneId WHERE LoginID = 'CLIENT1'", "DELETE FROM ZoneRmrk WHERE Remarks = 'FUNDS AWAITED'",
                "DELETE FROM Util_VoucherTransaction WHERE BranchId = 'BRRPT'", "DELETE FROM ScripMaster WHERE ScripCode IN (9901, 99011)",
                "DELETE FROM HoldingData WHERE ClientCode = 'CLRPT1'", "DELETE FROM ScripMasterDetails WHERE ScripCode = 9901", "DELETE FROM SPANExposureMgn WHERE ClientCode = 'CLRPT1'",
                "DELETE FROM ExchScripStats WHERE Symbol = 'RPTSCRIP'", "DELETE FROM FOBanScrips WHERE Symbol = 'RPTSCRIP'",
                "DELETE FROM CUSTOMERMASTER WHERE ClientCode = 'CLRPT3'", "DELETE FROM Trades WHERE ClientCode = 'CLRPT3'", "DELETE FROM ILLIQUIDSCRIPS WHERE ScripCode IN ('9901', '9903')",
                "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, BranchID) VALUES ('CLRPT3', 'Other Branch Client', 'BRRP3')",
                "DELETE FROM CUSTOMERMASTER WHERE ClientCode = 'CLRPT4'", "DELETE FROM ClientPositionDaily WHERE ClientCode = 'CLRPT4'",
                "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, BranchID) VALUES ('CLRPT4', 'Idle Branch Client', 'BRRP4')",
                "INSERT INTO ClientPositionDaily (ClientCode, Seg, Exch, ExchType, ScripCode, ScripCodeNse, Series, NetQty, Rate) VALUES ('CLRPT4', 0, 'N', 'C', '9904', 'RPTIDLE', 'EQ', 5, 90)",
                "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, Series, BuySell, Qty, Rate, Value, TradeNo, TerminalID) VALUES (1, 'B', 'C', GETDATE(), GETDATE(), 'CLRPT3', 'BRRP3', '9903', 'RPTBSE', 'EQ', 'B', 5, 50, 250, '104', '1003')",
                "INSERT INTO ILLIQUIDSCRIPS (ScripCode, ScripName, ExchType) VALUES ('9901', 'RPTSCRIP', 1)", "INSERT INTO ILLIQUIDSCRIPS (ScripCode, ScripName, ExchType) VALUES ('9903', 'RPTBSE', 0)",
                "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, MktLot, LastRate, PreviousClose, AllowedInMaster) VALUES ('N', 'C', 9901, 'RPTSCRIP', 1, 110, 100, 'Y')",
                "INSERT INTO HoldingData (ClientCode, ScripCode, Qty, HoldingType) VALUES ('CLRPT1', '9901', 20, 'DP')",
                "INSERT INTO ScripMasterDetails (Exch, ExchType, ScripCode, HairCut) VALUES ('N', 'C', 9901, 25)",
                "INSERT INTO SPANExposureMgn (ClientCode, ScripName, SpanMgn, ExposureMgn, initspanmgn, initexpmgn) VALUES ('CLRPT1', 'RPTSCRIP', 9000, 3000, 8000, 3000)",
                "INSERT INTO ExchScripStats (Exch, Symbol, ExchQty) VALUES ('N', 'RPTSCRIP', 440)", "INSERT INTO FOBanScrips (Symbol) VALUES ('RPTSCRIP')",
                "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, MktLot, Expiry, LastRate, AllowedInMaster) VALUES ('N', 'D', 99011, 'RPTSCRIP', 50, 1482000000, 210, 'Y')",
                "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, Series, BuySell, Qty, Rate, Value, TradeNo, TerminalID) VALUES (1, 'N', 'C', GETDATE(), GETDATE(), 'CLRPT1', 'BRRPT', '9901', 'RPTSCRIP', 'EQ', 'B', 10, 100, 1000, '101', '1001')",
                "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, Series, BuySell, Qty, Rate, Value, TradeNo, TerminalID) VALUES (1, 'N', 'C', GETDATE(), GETDATE(), 'CLRPT1', 'BRRPT', '9901', 'RPTSCRIP', 'EQ', 'S', 4, 110, 440, '102', '1001')",
                "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, Expiry, BuySell, Qty, Rate, Value, TradeNo, TerminalID) VALUES (2, 'N', 'D', GETDATE(), GETDATE(), 'CLRPT1', 'BRRPT', '99011', 'RPTSCRIP', 1482000000, 'B', 50, 200, 10000, '103', '1001')",
                "INSERT INTO ClientPositionDaily (ClientCode, Seg, Exch, ExchType, ScripCode, ScripCodeNse, Series, NetQty, Rate) VALUES ('CLRPT1', 0, 'N', 'C', '9901', 'RPTSCRIP', 'EQ', 5, 90)",
                "INSERT INTO Ledger (ClientCode, Exchange, Segment, VoucherDate, Amount, DrCr) VALUES ('CLRPT1', 'NSE', 'EQUITY', GETDATE(), 1500, 'C')",
                "INSERT INTO Ledger (ClientCode, Exchange, Segment, VoucherDate, Amount, DrCr) VALUES ('CLRPT1', 'NFO', 'EQUITY', GETDATE(), 1000, 'C')",
                "INSERT INTO MarketWidePosnLimit (Symbol, MWPL, LimitQty, FOLimitQty) VALUES ('RPTSCRIP', 1000, 44, 500)",
                "INSERT INTO ZoneId (LoginID) VALUES ('CLIENT1')", "INSERT INTO ZoneRmrk (Remarks) VALUES ('FUNDS AWAITED')",
                "DELETE FROM SpanExposureMgnHistory WHERE ClientCode = 'CLRPT1'", "DELETE FROM FirstTrade WHERE ClientCode = 'CLRPT1'", "DELETE FROM TradeDiff WHERE TradersAccNo = 'CLRPT1'",
                "DELETE FROM GlobalValue WHERE Tag = 'RPTTAG'", "DELETE FROM CustomerTrade WHERE SrNo = 9", "DELETE FROM NEATMaster WHERE UserId = 'NEATRPT'", "DELETE FROM CTCL WHERE CTCLTerminalId = 'TRPT01'",
                "DELETE FROM Util_CircularTransaction WHERE ReqBy = 'BRRPT'", "DELETE FROM ClientPositionDaily WHERE ClientCode = 'CLRPT9'",
                "DELETE FROM ScripMasterMCX WHERE ScripCode = 99021", "INSERT INTO ScripMasterMCX (Exch, ExchType, ScripCode, Name, MktLot, Expiry) VALUES ('M', 'M', 99021, 'RPTGOLD', 1, 1482000000)",
                "INSERT INTO ClientPositionDaily (ClientCode, Type, Seg, Exch, ExchType, ScripCode, BuySell, TradeQty, TrdPrice) VALUES ('CLRPT9', 'TB', 1, 'B', 'C', '9901', 'B', 3, 50)", "DELETE FROM Util_ReqFields WHERE FieldId = 9901",
                "IF OBJECT_ID('dbo.LedgerBalances151226') IS NOT NULL DROP TABLE dbo.LedgerBalances151226", "CREATE TABLE dbo.LedgerBalances151226 (ClientCode varchar(20) NULL)",
                "INSERT INTO SpanExposureMgnHistory (ClientCode, ScripName, SPANHigh, ExposureHigh, DataDt) VALUES ('CLRPT1', 'RPTSCRIP', 600, 200, '2026-12-01')",
                "INSERT INTO SpanExposureMgnHistory (ClientCode, ScripName, SPANHigh, ExposureHigh, DataDt) VALUES ('CLRPT1', 'RPTOTHER', 400, 100, '2026-12-01')",
                "INSERT INTO FirstTrade (ClientCode, ScripCodeNse, Series, TradeQty, Exchange, DataDt, TradeNo, OrderNo, TerminalID) VALUES ('CLRPT1', 'RPTSCRIP', 'EQ', 10, 'NSE', GETDATE(), 101, 5001, 1001)",
                "INSERT INTO TradeDiff (BranchCode, TradersAccNo, ScripID, Series, BuySell, TradeQty, TrdPrice, LastRate, TradeNo, OrderNo, OrderTime, UserID) VALUES ('BRRPT', 'CLRPT1', 'RPTSCRIP', 'EQ', 1, 10, 100, 110, 101, 5001, GETDATE(), 1001)",
                "INSERT INTO GlobalValue (Tag, Param) VALUES ('RPTTAG', 'RPTVALUE')", "INSERT INTO CustomerTrade (SrNo, Parameter) VALUES (9, '45')",
                "INSERT INTO NEATMaster (UserId, Segment) VALUES ('NEATRPT', 'NSE')", "INSERT INTO Util_ReqFields (FieldId, IsReq) VALUES (9901, 1)",
                "INSERT INTO Util_CircularTransaction (CUId, CUTitle, CUDetails, ReqBy, ReqOn, UpdatedOn) VALUES (1, 'RPT CIRCULAR', 'Margins', 'BRRPT', 1, 1)")
            Using oClient As TcpClient = ServerRequestTests.Connect()
                Dim ns As NetworkStream = oClient.GetStream
                Dim stClient As New ClientMasterRequest
                stClient.ClientCode = "CLRPT1" : stClient.ClientName = "Report Client" : stClient.BranchCode = "BRRPT"
                stClient.FamilyCode = "FMRPT" : stClient.RegionCode = "RGRPT" : stClient.CPCode = "CPRPT" : stClient.TradingCode = "DLRPT" : stClient.MobNo = "9800011111" : stClient.EmailId = "rpt@example.com"
                stClient.AMDFlag = eAMDFlag.Added
                Request(ns, MessageCodes.eClientMasterReq, stClient, MessageCodes.eClientMasterReq, True)
                Dim stMail As New EmailSettings
                stMail.SMTPServer = "smtp.reports.test" : stMail.SenderID = "risk@reports.test" : stMail.UserName = "Risk Desk"
                stMail.Password = "mailpwd" : stMail.PORT = 25 : stMail.AMDFlag = eAMDFlag.MODIFY
                Request(ns, MessageCodes.eGetSMTPSettings, stMail, MessageCodes.Error_Msg)
                Dim stVchr As New VoucherUtility
                stVchr.VoucherNo = "BRRPT/1" : stVchr.Branch = "BRRPT" : stVchr.Amount = 750 : stVchr.Enteredby = "CLIENT1"
                Request(ns, MessageCodes.utility_savevoucher, stVchr, MessageCodes.Error_Msg)
                Request(ns, MessageCodes.GetCTCLRequest, CtclRequest(), MessageCodes.MsgCtclSaveRes)
            End Using
            m_bSeeded = True
        End SyncLock
    End Sub

    ''' <summary>
    ''' Sends a request and reads until the reply with ReplyCd, which it returns as text (Latin-1, one character a byte);
    ''' an error message on the way fails the test unless it is the awaited reply or holds sNote (the utilities send their
    ''' "saved" note as an error message). With bCompressed the reply is a table (sent in the dynamic reports' ByteDatanew
    ''' packet or in FileData packets), and the text is its rows' values.
    ''' </summary>
    Private Shared Function Request(ByVal ns As NetworkStream, ByVal MsgCd As MessageCodes, ByVal oReq As Object, ByVal ReplyCd As MessageCodes, Optional ByVal bCompressed As Boolean = False, Optional ByVal sNote As String = "") As Byte()
        If oReq IsNot Nothing Then ServerRequestTests.SendMsg(ns, MsgCd, If(TypeOf oReq Is Byte(), CType(oReq, Byte()), ClientServer.mdlCommon.Struct2Bytes(oReq)))
        Dim iHdr As Integer = Marshal.SizeOf(GetType(ClientServer.MSG_HEADER))
        Dim aTable As New List(Of Byte)
        Do
            Dim stHdr As ClientServer.MSG_HEADER = CType(ClientServer.mdlCommon.Bytes2Struct(ServerRequestTests.ReadBytes(ns, iHdr), GetType(ClientServer.MSG_HEADER)), ClientServer.MSG_HEADER)
            Dim aPayLoad() As Byte = ServerRequestTests.ReadBytes(ns, stHdr.MsgLen - iHdr)
            If stHdr.MsgCd = CUShort(MessageCodes.Error_Msg) AndAlso ReplyCd <> MessageCodes.Error_Msg AndAlso (sNote = "" OrElse Not Text.Encoding.ASCII.GetString(aPayLoad).Contains(sNote)) Then
                Assert.Fail(MsgCd.ToString & " answered an error: " & Text.Encoding.ASCII.GetString(aPayLoad).Replace(vbNullChar, ""))
            End If
            If stHdr.MsgCd <> CUShort(ReplyCd) Then Continue Do
            If Not bCompressed Then Return aPayLoad
            Dim dt As DataTable = Nothing
            If ReplyCd = MessageCodes.MENU_DYNAMICREPORTS OrElse ReplyCd = MessageCodes.g_k_DT_Report Then
                Dim oRecv As New ClassLibrary.clsSendRecvDT
                If ReplyCd = MessageCodes.g_k_DT_Report Then
                    oRecv.Add(CType(ClientServer.mdlCommon.Bytes2Struct(aPayLoad, GetType(ClassLibrary.mdlCommon.ByteData)), ClassLibrary.mdlCommon.ByteData))
                Else
                    oRecv.Add(CType(ClientServer.mdlCommon.Bytes2Struct(aPayLoad, GetType(ByteDatanew)), ByteDatanew).oByteData)
                End If
                dt = oRecv.GetDT(True)
            Else
                Dim stFile As ClientServer.mdlCustom.FileData = CType(ClientServer.mdlCommon.Bytes2Struct(aPayLoad, GetType(ClientServer.mdlCustom.FileData)), ClientServer.mdlCustom.FileData)
                aTable.AddRange(stFile.FileContent.Take(stFile.NoOfBytes))
                If stFile.DownloadComplete Then dt = New ClassLibrary.clsFileIO().DecompressDataTable(aTable.Take(stFile.FileSize).ToArray)
            End If
            If dt IsNot Nothing Then Return Text.Encoding.GetEncoding(28591).GetBytes(String.Join("|", dt.Rows.Cast(Of DataRow).SelectMany(Function(r) r.ItemArray).Select(Function(o) o.ToString)))
        Loop
    End Function

    ''' <summary>Logs in as CLIENT1, sends the request and checks that its reply holds sText and the number dNumber, and not sAbsent.</summary>
    Private Shared Sub AssertReply(ByVal MsgCd As MessageCodes, ByVal oReq As Object, ByVal ReplyCd As MessageCodes, ByVal sText As String, ByVal dNumber As Double, Optional ByVal bCompressed As Boolean = False, Optional ByVal sNote As String = "", Optional ByVal sAbsent As String = "")
        Seed()
        Using oClient As TcpClient = ServerRequestTests.Connect()
            Dim ns As NetworkStream = oClient.GetStream
            Assert.True(ServerRequestTests.Login(ns, "CLIENT@123").Success)
            Dim aReply() As Byte = Request(ns, MsgCd, oReq, ReplyCd, bCompressed, sNote)
            Dim sReply As String = Text.Encoding.GetEncoding(28591).GetString(aReply)
            Assert.Contains(sText, sReply)
            If sAbsent <> "" Then Assert.DoesNotContain(sAbsent, sReply)
            If dNumber <> 0 Then
                Dim colForms As New List(Of Byte()) From {BitConverter.GetBytes(dNumber), BitConverter.GetBytes(CSng(dNumber)),
                    BitConverter.GetBytes(CLng(dNumber))}
                If Math.Abs(dNumber) < Integer.MaxValue Then colForms.Add(BitConverter.GetBytes(CInt(dNumber)))
                Assert.True(colForms.Any(Function(a) sReply.Contains(Text.Encoding.GetEncoding(28591).GetString(a))), MsgCd.ToString & " reply lacks " & dNumber)
            End If
        End Using
    End Sub

    Private Shared Function PosnRequest(ByVal sLoginID As String, Optional ByVal sSegment As String = "", Optional ByVal sClient As String = "") As ClientPosnRequest
        Dim stReq As New ClientPosnRequest
        stReq.LoginID = sLoginID : stReq.Segment = sSegment : stReq.ClientCode = sClient : stReq.Series = "" : stReq.DealerID = ""
        stReq.MktIncDec = "" : stReq.BranchCode = "" : stReq.Lineage = "" : stReq.ScripName = "" : stReq.Exch = ""
        Return stReq
    End Function

    ''' <summary>Terminal TRPT01's CTCL activation as the client program fills it (every text field set).</summary>
    Private Shared Function CtclRequest() As xHawkEyeStructures.clsCTCLStructures.stCtclRequest
        Dim oData As Object = New xHawkEyeStructures.clsCTCLStructures.stDisplayData
        For Each oProp In oData.GetType.GetProperties
            oProp.SetValue(oData, "X")
        Next
        Dim stData = CType(oData, xHawkEyeStructures.clsCTCLStructures.stDisplayData)
        stData.MarketSegment = "NSE" : stData.NeatUserID = "NEATRPT" : stData.TerminalID = "TRPT01" : stData.PersonName = "RPT PERSON"
        stData.PhoneNo = "9800022222" : stData.Pincode = 400001 : stData.RefresherCourse = 1 : stData.DateOfActivation = 1450000000
        Return New xHawkEyeStructures.clsCTCLStructures.stCtclRequest With {.CtclReqData = stData}
    End Function

    ''' <summary>mdlRequestProcessing: what a login brings (user details, menu rights, mail account, client and ledger lists) and the session requests.</summary>
    <Theory>
    <InlineData(MessageCodes.LOGIN_REQUEST, MessageCodes.GET_USER_DETAILS, "client1@example.com", 9800000001.0)>
    <InlineData(MessageCodes.LOGIN_REQUEST, MessageCodes.USR_MENU_RIGHTS, "1|2|3", 0)>
    <InlineData(MessageCodes.LOGIN_REQUEST, MessageCodes.GET_EMAIL_DETAILS, "smtp.reports.test", 0)>
    <InlineData(MessageCodes.LOGIN_REQUEST, MessageCodes.GETCLIENTDETAILSDATA, "Report Client", 9800011111.0)>
    <InlineData(MessageCodes.LOGIN_REQUEST, MessageCodes.GETCLIENTDETAILSDATA3, "CLRPT1", 2500)>
    <InlineData(MessageCodes.LOGIN_REQUEST, MessageCodes.GETALLEXPIRYDATA, "N", 1482000000)>
    <InlineData(MessageCodes.LOGIN_REQUEST, MessageCodes.MENU_DYNAMICREPORTS, "Client List", 0)>
    <InlineData(MessageCodes.VALIDATE_ENTITY, MessageCodes.VALIDATE_ENTITY, "Report Client", 0)>
    <InlineData(MessageCodes.REQ_GET_REMARKS, MessageCodes.REQ_GET_REMARKS, "FUNDS AWAITED", 0)>
    <InlineData(MessageCodes.REQ_ZONE_REMARKS_VALIDATE, MessageCodes.RES_ZONE_REMARKS_VALIDATE, "ÿ", 0)>
    <InlineData(MessageCodes.CHANGE_PASSWORD_REQ, MessageCodes.RES_CHANGE_PASSWORD_REQ, "Password changed", 0)>
    <InlineData(MessageCodes.PLM_REQUEST, MessageCodes.PLM_RESPONSE, "Successfully set PLM", 0)>
    Public Sub RequestProcessing_AnswersFromTheLoginsRows(ByVal MsgCd As MessageCodes, ByVal ReplyCd As MessageCodes, ByVal sText As String, ByVal dNumber As Double)
        Dim oReq As Object = Nothing
        Select Case MsgCd
            Case MessageCodes.VALIDATE_ENTITY
                Dim stReq As New stClientDetailsLoadRequest
                stReq.LoginID = "CLIENT1"
                oReq = stReq
            Case MessageCodes.REQ_GET_REMARKS : oReq = New Byte(3) {}
            Case MessageCodes.REQ_ZONE_REMARKS_VALIDATE : oReq = Text.Encoding.ASCII.GetBytes("CLIENT1")
            Case MessageCodes.CHANGE_PASSWORD_REQ
                Dim stReq As New ClassLibrary.mdlCommon.ChangePasswordRequest
                stReq.LoginID = "CLIENT1" : stReq.OldPassword = "CLIENT@123" : stReq.NewPassword = "CLIENT@123"
                oReq = stReq
            Case MessageCodes.PLM_REQUEST
                Dim stReq As New PLMRequest
                stReq.LoginID = "CLIENT1"
                oReq = stReq
        End Select
        AssertReply(MsgCd, oReq, ReplyCd, sText, dNumber, ReplyCd = MessageCodes.MENU_DYNAMICREPORTS)
    End Sub

    ''' <summary>
    ''' mdlReq_Masters: the client master and the mail settings read back what their save requests stored; an exchange
    ''' added answers with the segment's exchanges.
    ''' </summary>
    <Theory>
    <InlineData(MessageCodes.eClientMasterReq, eAMDFlag.VIEW, MessageCodes.Error_Msg, "CLRPT1 Report Client BRRPT")>
    <InlineData(MessageCodes.eClientMasterReq, eAMDFlag.MODIFY, MessageCodes.eClientMasterReq, "12 Report Road")>
    <InlineData(MessageCodes.eGetSMTPSettings, eAMDFlag.Added, MessageCodes.eGetSMTPSettings, "risk@reports.test")>
    <InlineData(MessageCodes.eExchangeMasterReq, eAMDFlag.Added, MessageCodes.eExchangeMasterReq, "XRPT|Report Exchange")>
    Public Sub Masters_ReadBackWhatWasSaved(ByVal MsgCd As MessageCodes, ByVal AMDFlag As eAMDFlag, ByVal ReplyCd As MessageCodes, ByVal sText As String)
        Dim oReq As Object
        If MsgCd = MessageCodes.eClientMasterReq Then
            Dim stReq As New ClientMasterRequest
            stReq.ClientCode = "CLRPT1" : stReq.ClientName = "Report Client" : stReq.BranchCode = "BRRPT" : stReq.FamilyCode = "FMRPT"
            stReq.RegionCode = "RGRPT" : stReq.CPCode = "CPRPT" : stReq.TradingCode = "DLRPT" : stReq.MobNo = "9800011111" : stReq.EmailId = "rpt@example.com" : stReq.AMDFlag = AMDFlag
            stReq.Add1 = "12 Report Road"
            oReq = stReq
        ElseIf MsgCd = MessageCodes.eExchangeMasterReq Then
            Dim stReq As New MasterRequest
            stReq.Code = "XRPT" : stReq.Name = "Report Exchange" : stReq.Desc = "" : stReq.Status = 1 : stReq.AMDFlag = AMDFlag
            oReq = stReq
        Else
            Dim stReq As New EmailSettings
            stReq.AMDFlag = AMDFlag
            oReq = stReq
        End If
        AssertReply(MsgCd, oReq, ReplyCd, sText, 0, ReplyCd = MessageCodes.eClientMasterReq OrElse ReplyCd = MessageCodes.eExchangeMasterReq)
    End Sub

    ''' <summary>
    ''' mdlReq_Masters: the SPAN checks a terminal uploads are stored under the client that terminal opened, though another
    ''' terminal opened another client in between.
    ''' </summary>
    <Fact>
    Public Sub Masters_UploadIsStoredUnderItsTerminalsClient()
        Seed()
        DatabaseTests.Exec("DELETE FROM ClientRMSCheck WHERE Exchange = 'XRPTSPAN'")
        Using oClientA As TcpClient = ServerRequestTests.Connect(), oClientB As TcpClient = ServerRequestTests.Connect()
            For Each oOpen In {Tuple.Create(oClientA, "CLRPT1"), Tuple.Create(oClientB, "CLRPT3")}
                Dim stReq As New ClientMasterRequest
                stReq.ClientCode = oOpen.Item2 : stReq.ClientName = "" : stReq.BranchCode = "" : stReq.FamilyCode = "" : stReq.RegionCode = ""
                stReq.CPCode = "" : stReq.TradingCode = "" : stReq.MobNo = "" : stReq.EmailId = "" : stReq.Add1 = "" : stReq.AMDFlag = eAMDFlag.VIEW
                Request(oOpen.Item1.GetStream, MessageCodes.eClientMasterReq, stReq, MessageCodes.Error_Msg)
            Next
            Dim dt As New DataTable
            dt.Columns.Add("Exchange", GetType(String)) : dt.Columns.Add("Checked", GetType(Integer)) : dt.Columns.Add("Value", GetType(Double))
            dt.Rows.Add("XRPTSPAN", 1, 5000)
            Dim aTable() As Byte = New ClassLibrary.clsFileIO().CompressDataTable(dt)
            Dim stFile As New ClientServer.mdlCustom.FileData
            stFile.FileName = "SPANRPT" : stFile.FileSize = aTable.Length : stFile.NoOfBytes = CShort(aTable.Length) : stFile.DownloadComplete = True
            ReDim stFile.FileContent(9999)
            Array.Copy(aTable, stFile.FileContent, aTable.Length)
            ServerRequestTests.SendMsg(oClientA.GetStream, MessageCodes.eClientMasterSPAN, ClientServer.mdlCommon.Struct2Bytes(stFile))
            ' A stored upload is not answered, so the row is awaited.
            Dim sClient As String = ""
            For i As Integer = 1 To 100
                sClient = Convert.ToString(New ClassLibrary.clsADO().ExecuteScalarQuery("SELECT ClientCode FROM ClientRMSCheck WHERE Type = 'SPAN' AND Exchange = 'XRPTSPAN'", DatabaseTests.ConnStr()))
                If sClient <> "" Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.Equal("CLRPT1", sClient)
        End Using
    End Sub

    ''' <summary>
    ''' mdlReq_Utilities: a saved entry shows in the pending list the save answers with; the voucher number counts on; the
    ''' branch's circular is found by the search, and field 9901 is listed as required.
    ''' </summary>
    <Theory>
    <InlineData(MessageCodes.utility_getNewVoucherNo, MessageCodes.RET_NEXTVCHRNO, "BRRPT/2", 0)>
    <InlineData(MessageCodes.SAVE_JVENTRY, MessageCodes.RET_PENDINGJVS, "CLRPT1", 300)>
    <InlineData(MessageCodes.SAVE_JOURNALENTRY, MessageCodes.RET_PENDINGJOURNALS, "CLRPT2", 300)>
    <InlineData(MessageCodes.Utility_CMSReq, MessageCodes.RET_CMSPAYREQ, "", 30000)>
    <InlineData(MessageCodes.Util_GetSearchData, MessageCodes.Ret_UTIL_SEARCHCIR, "RPT CIRCULAR", 0)>
    <InlineData(MessageCodes.Util_GetReqdFields, MessageCodes.Ret_UTIL_GETREQDFIELDS, "", 9901)>
    Public Sub Utilities_SavedEntriesAreListed(ByVal MsgCd As MessageCodes, ByVal ReplyCd As MessageCodes, ByVal sText As String, ByVal dNumber As Double)
        Dim oReq As Object
        Select Case MsgCd
            Case MessageCodes.SAVE_JVENTRY
                Dim stReq As New JVUtility
                stReq.clientCode = "CLRPT1" : stReq.JVAmount = 300 : stReq.Remarks = "" : stReq.ReqBy = "BRRPT" : stReq.BranchId = "BRRPT"
                oReq = stReq
            Case MessageCodes.SAVE_JOURNALENTRY
                Dim stReq As New JournalUtility
                stReq.CrClient = "CLRPT1" : stReq.DbClient = "CLRPT2" : stReq.JAmount = 300 : stReq.Remarks = "" : stReq.ReqBy = "BRRPT" : stReq.BranchId = "BRRPT"
                oReq = stReq
            Case MessageCodes.Utility_CMSReq
                Dim stReq As New PaymentUtility
                stReq.PUAmount = 30000 : stReq.BranchId = "BRRPT" : stReq.ReqBy = "BRRPT"
                oReq = stReq
            Case MessageCodes.Util_GetSearchData, MessageCodes.Util_GetReqdFields
                Dim stReq As New ReportReq
                stReq.iReportType = eUtilReportType.rptCir : stReq.LoginId = "BRRPT"
                oReq = stReq
            Case Else
                Dim stReq As New VoucherUtility
                stReq.Branch = "BRRPT"
                oReq = stReq
        End Select
        AssertReply(MsgCd, oReq, ReplyCd, sText, dNumber, False, "Saved Successfully")
    End Sub

    ''' <summary>
    ''' mdlReq_xHawkEyeServer and mdlReq_TradeData: turnover, limits and trading-member reports over the day's trades
    ''' (bought 10 at 100, sold 4 at 110) and the BOD position of 5; mdlReq_xHawkEye's total turnover of the carried trades.
    ''' </summary>
    <Theory>
    <InlineData(MessageCodes.mcReqTurnOverData_FNO, MessageCodes.TotalNSECashTO, "RPTSCRIP", 44000)>
    <InlineData(MessageCodes.mcReqTurnOverData_Cash_Contract, MessageCodes.ScripWiseCombinedTO, "RPTSCRIP", 144000)>
    <InlineData(MessageCodes.mcReqTotalTOData, MessageCodes.TotalTurnover, "NSE Cash", 0)>
    <InlineData(MessageCodes.TotalTurnover, MessageCodes.TotalTurnover, "BSE CASH", 0)>
    <InlineData(MessageCodes.mcReqPosnLimitMarketWide_CombQty, MessageCodes.MarketWidePosnLimit, "RPTSCRIP", 500)>
    <InlineData(MessageCodes.mcReqPosnLimitTradingMember_CombQty, MessageCodes.TradingMemberPosnLimit, "RPTSCRIP", 2500)>
    <InlineData(MessageCodes.mcReqTradeWTPANNo, MessageCodes.TradesWTPANNo, "CLRPT1", 11000)>
    <InlineData(MessageCodes.mcReqTradingMemberIData, MessageCodes.mcReqTradingMemberIData, "CPRPT", -1056000)>
    Public Sub TurnoverAndTradingMember_ComputedFromTheTrades(ByVal MsgCd As MessageCodes, ByVal ReplyCd As MessageCodes, ByVal sText As String, ByVal dNumber As Double)
        AssertReply(MsgCd, PosnRequest("CLIENT1"), ReplyCd, sText, dNumber)
    End Sub

    ''' <summary>
    ''' mdlReq_ClientPosition(s) and mdlReq_ClientData: a client's position nets the BOD 5 with the day's 10 bought and 4
    ''' sold (11 at the last 110: 1210, sent as 12100000), 61 across cash and the 50 futures, the dealer's F&amp;O turnover
    ''' (10000, sent times 100) and the segment's BOD exchanges. The cash branch summary with Filter 1 holds BRRPT, whose
    ''' client traded, not BRRP4, whose client only holds a BOD position.
    ''' </summary>
    <Theory>
    <InlineData(MessageCodes.ClientwiseCashPosition, MessageCodes.MSG_CLIENT_POSITIONDATA_RESP_BOD_C, "RPTSCRIP", 12100000)>
    <InlineData(MessageCodes.ArbitrageAllSegmentPosition1, MessageCodes.ArbAllSegmentPosnRes, "RPTSCRIP", 61)>
    <InlineData(MessageCodes.ArbitReport3Request, MessageCodes.ArbitrageR3, "CLRPT1", 61)>
    <InlineData(MessageCodes.DealerwisePositionRequest, MessageCodes.DEALER_WISE_TURNOVER_RESPONSE, "DLRPT", 1000000)>
    <InlineData(MessageCodes.GetClientBOSegment, MessageCodes.GET_CLIENT_BO_SEGMENT, "NSE", 0)>
    <InlineData(MessageCodes.BrWiseClSummary, MessageCodes.g_k_stBrachwiseSummDataresponse_CM, "BRRPT", 0, "BRRP4")>
    Public Sub ClientPositions_NetBODAndTrades(ByVal MsgCd As MessageCodes, ByVal ReplyCd As MessageCodes, ByVal sText As String, ByVal dNumber As Double, Optional ByVal sAbsent As String = "")
        Dim oReq As Object = PosnRequest("CLIENT1")
        If MsgCd = MessageCodes.ClientwiseCashPosition Then
            Dim stReq As New ClientPositionDataRequest
            stReq.LoginID = "CLIENT1" : stReq.ClientCode = "CLRPT1" : stReq.Segment = "C" : stReq.Filter = "" : stReq.IsBod = 1
            oReq = stReq
        ElseIf MsgCd = MessageCodes.BrWiseClSummary Then
            Dim stReq As ClientPosnRequest = PosnRequest("CLIENT1")
            stReq.Filter = 1
            oReq = stReq
        End If
        AssertReply(MsgCd, oReq, ReplyCd, sText, dNumber, False, "", sAbsent)
    End Sub

    ''' <summary>mdlReq_CSS: the client service screen reads the client's details, holding (20 at 110, 25% haircut) and margin.</summary>
    <Theory>
    <InlineData(MessageCodes.GET_CSSCLIENTDETAILS, MessageCodes.CSS_CLIENTDETAILS, "rpt@example.com", 0)>
    <InlineData(MessageCodes.CSS_HoldingDATA, MessageCodes.CSS_HoldingDATA, "RPTSCRIP", 165000)>
    <InlineData(MessageCodes.CSS_CLIENTMGN_REQ, MessageCodes.CSS_CLIENTMGN_REQ, "", 900000)>
    Public Sub CSS_ClientScreenFromItsRows(ByVal MsgCd As MessageCodes, ByVal ReplyCd As MessageCodes, ByVal sText As String, ByVal dNumber As Double)
        Dim stReq As New xHawkEyeStructures.clsDashBoardStructures.stClientRequest
        stReq.ClientCode = "CLRPT1" : stReq.LoginID = "CLIENT1"
        AssertReply(MsgCd, stReq, ReplyCd, sText, dNumber)
    End Sub

    ''' <summary>
    ''' mdlReq_MoreReports, mdlReq_MarginData and mdlReq_mYReports: long futures per scrip, the stake in the exchange's
    ''' 440 traded (11, 2.5% sent as 250), the ban scrips traded, the F&amp;O M2M summary (50 futures at 210), the MTM summary's ledger
    ''' and the equity RMS report's buying (both sent times 100); the margin history's SPAN of one day (600 + 400), the MTM F&amp;O
    ''' summary's current margin (9000 + 3000), the first trade's order, the differing trade's last rate (110) and the cash
    ''' details' sale (440, sent times 10000).
    ''' The filters narrow: the NSE illiquid trades hold CLRPT1's
    ''' RPTSCRIP, not the BSE one of CLRPT3 (another branch); the M2M report of scrip RPTSCRIP holds CLRPT1, not CLRPT3.
    ''' </summary>
    <Theory>
    <InlineData(MessageCodes.ReqScripwise_Futures_Option_Posns, MessageCodes.ReqScripwise_Futures_Option_Posns_Res, "RPTSCRIP", 50)>
    <InlineData(MessageCodes.reqstakereport, MessageCodes.EMSG_STAKE_REPORT, "CLRPT1", 250)>
    <InlineData(MessageCodes.Reqbanscrip_BGN_SM, MessageCodes.REQ_BANSCRIPS_TRD, "RPTSCRIP", 0)>
    <InlineData(MessageCodes.M2MFNOSummaryI, MessageCodes.M2MFNOSummaryI, "CLRPT1", 1050000)>
    <InlineData(MessageCodes.MTMReportSummary, MessageCodes.MTMReportSummary, "CLRPT1", 250000)>
    <InlineData(MessageCodes.MSG_CODE_EQRMS_REQ, MessageCodes.MSG_CODE_EQRMS_REQ, "CLRPT1", 100000)>
    <InlineData(MessageCodes.MgnHistoryDetails, MessageCodes.MgnHistoryDetails, "CLRPT1", 100000)>
    <InlineData(MessageCodes.MTMFNOSUMMARY, MessageCodes.MTMFNOSUMMARY, "CLRPT1", 1200000)>
    <InlineData(MessageCodes.ReqFirstTradeDetails, MessageCodes.EMSG_FIRST_TRADE, "CLRPT1", 5001)>
    <InlineData(MessageCodes.Trades_Difference_Report, MessageCodes.MT_TRADEDIFFERENCWISE_POSITION, "CLRPT1", 11000)>
    <InlineData(MessageCodes.ReqHighDeliviriesDet2, MessageCodes.CF_SP4, "RPTSCRIP", 4400000)>
    <InlineData(MessageCodes.ReqIlliquidscrip_NSE_Trds, MessageCodes.MT_TARDERWISE_POSITION_N, "CLRPT1", 0, "CLRPT3")>
    <InlineData(MessageCodes.XM2MReport, MessageCodes.XM2MReportFCRes, "CLRPT1", 0, "CLRPT3")>
    Public Sub MoreAndMarginReports_ComputedFromTheRows(ByVal MsgCd As MessageCodes, ByVal ReplyCd As MessageCodes, ByVal sText As String, ByVal dNumber As Double, Optional ByVal sAbsent As String = "")
        Dim oReq As Object = PosnRequest("CLIENT1")
        Select Case MsgCd
            Case MessageCodes.M2MFNOSummaryI : oReq = New TradesRequest
            Case MessageCodes.XM2MReport
                Dim stReq As ClientPosnRequest = PosnRequest("CLIENT1")
                stReq.ScripName = "RPTSCRIP"
                oReq = stReq
            Case MessageCodes.MgnHistoryDetails : oReq = New TradesRequest With {.ClientCode = "CLRPT1"}
            Case MessageCodes.MTMFNOSUMMARY : oReq = New ClientReq With {.Loginid = "CLIENT1"}
            Case MessageCodes.ReqHighDeliviriesDet2
                Dim stReq As New ClientPositionDataRequest
                stReq.LoginID = "CLIENT1" : stReq.ClientCode = "CLRPT1" : stReq.Segment = "CF" : stReq.Filter = "" : stReq.IsBod = 0
                oReq = stReq
        End Select
        AssertReply(MsgCd, oReq, ReplyCd, sText, dNumber, False, "", sAbsent)
    End Sub

    ''' <summary>
    ''' mdlReq_xHawkEye's lists and display reports (the broker's lists, the display procedure of row 1 run for the login, the
    ''' ledger balance tables of the log database, the MCX contracts' expiries, the position conversion report of branch BRRPT,
    ''' whose one row is CLRPT1's 10 bought and 4 sold, the statement a query request carries, run and answered "Done") and
    ''' mdlReq_CTCL's terminals (TRPT01 saved by Seed, NEAT id NEATRPT).
    ''' </summary>
    <Theory>
    <InlineData(MessageCodes.DTDisplay, MessageCodes.g_k_DT_DispReport, "Turnover against funds", 0, True)>
    <InlineData(MessageCodes.DTReport1, MessageCodes.g_k_DT_Report, "Report Client", 0, True)>
    <InlineData(MessageCodes.DTReport2, MessageCodes.g_k_DT_Report, "Report Client", 0, True)>
    <InlineData(MessageCodes.PMLAData, MessageCodes.g_k_PMLA_Report, "Turnover against funds", 0, True)>
    <InlineData(MessageCodes.PMLAData, MessageCodes.g_k_PMLA_Report, "ReportCode|1", 0, True)>
    <InlineData(MessageCodes.RiskHeaders, MessageCodes.RiskHeadersResponse, "Shortfall", 0, False)>
    <InlineData(MessageCodes.WelvinorAnalysis, MessageCodes._ID_CLI_GET_WELVINORANALYSISItem, "NSE F&O", 0, True)>
    <InlineData(MessageCodes.ParamRequest, MessageCodes._ParmiterRequestResponse, "RPTTAG|RPTVALUE", 0, True)>
    <InlineData(MessageCodes.LedgerBalDate, MessageCodes._ledgerBaldateCrypts, "1|151226", 0, True)>
    <InlineData(MessageCodes.CustomerTrade, MessageCodes.GETCUSTOMERTRADEDATARESPONSE, "45|9", 0, True)>
    <InlineData(MessageCodes.WelvinorPositionConversionReport, MessageCodes.GETWELVINORPOSITIONCONVERSIONREPORTDATARESPONSE, "CLRPT1|Report Client|RPTSCRIP", 0, True)>
    <InlineData(MessageCodes.CommExpiry, MessageCodes.CommExpiryResponse, "17-Dec-2026|1", 0, True)>
    <InlineData(MessageCodes.QueryExecute, MessageCodes.Error_Msg, "Done", 0, False)>
    <InlineData(MessageCodes.CTCLUserIDLogin, MessageCodes.MsgCtclUserIdDisplayRes, "NEATRPT", 0, False)>
    <InlineData(MessageCodes.CTCLTerminalLogIn, MessageCodes.MsgCTCLTerminalIdDisplayRes, "RPT PERSON", 400001, False)>
    <InlineData(MessageCodes.GetCTCLRequest, MessageCodes.MsgCtclSaveRes, "", 0, False)>
    <InlineData(MessageCodes.GetCTCLData, MessageCodes.MsgCtclDataDisplayRes, "TRPT01", 1450000000, False)>
    Public Sub ListsAndCTCL_AnswerFromTheirRows(ByVal MsgCd As MessageCodes, ByVal ReplyCd As MessageCodes, ByVal sText As String, ByVal dNumber As Double, ByVal bCompressed As Boolean)
        Dim oReq As Object = PosnRequest("CLIENT1")
        Select Case MsgCd
            Case MessageCodes.DTReport1, MessageCodes.DTReport2
                Dim stReq As ClientPosnRequest = PosnRequest("CLIENT1")
                stReq.BranchCode = "1"
                oReq = stReq
            Case MessageCodes.CommExpiry
                oReq = PosnRequest("CLIENT1", "MCX")
            Case MessageCodes.WelvinorPositionConversionReport : oReq = PosnRequest("BRRPT")
            Case MessageCodes.QueryExecute : oReq = New xHawkEyeStructures.mdlStructureSalesMisEVNOBEX.stQuerySolutionNew With {.Sql = "UPDATE GlobalValue SET Param = 'RPTVALUE' WHERE Tag = 'RPTTAG'"}
            Case MessageCodes.CTCLUserIDLogin : oReq = New Byte(3) {}
            Case MessageCodes.CTCLTerminalLogIn : oReq = New xHawkEyeStructures.clsCTCLStructures.stDisplayCTCLReq With {.TerminalID = "TRPT01"}
            Case MessageCodes.GetCTCLRequest : oReq = CtclRequest()
            Case MessageCodes.GetCTCLData
                Dim stReq As New xHawkEyeStructures.clsCTCLStructures.stDisplayRqData
                stReq.MarketSegment = "'NSE'" : stReq.NBTest = "" : stReq.PurposeOfId = ""
                oReq = New xHawkEyeStructures.clsCTCLStructures.stDisplayRequest With {.DisplayRqData = stReq}
        End Select
        AssertReply(MsgCd, oReq, ReplyCd, sText, dNumber, bCompressed)
    End Sub

    ''' <summary>
    ''' mdlReq_MoreReports' position history: 400 rows go out as two full packets of 200, the second marked 0, so every
    ''' row reaches the client.
    ''' </summary>
    <Fact>
    Public Sub ClientPosnHistory_RowsFillingTheLastPacket_AllReachTheClient()
        Seed()
        Dim colRows As New List(Of String)
        For i As Integer = 1 To 400
            colRows.Add("(99001, 'CLHIST', 'BRHIST', 'N', 'C', 'H" & i & "', 'HSYM" & i & "', 'HSYM" & i & " EQ', 1, 10, 10)")
        Next
        DatabaseTests.Exec("DELETE FROM ClientPositionHistory WHERE ClientCode = 'CLHIST'",
            "INSERT INTO ClientPositionHistory (DataDt, ClientCode, BranchID, Exch, ExchType, ScripCode, Symbol, SymbolSeries, BOD, Rate, LastRate) VALUES " & String.Join(", ", colRows))
        Using oClient As TcpClient = ServerRequestTests.Connect()
            Dim ns As NetworkStream = oClient.GetStream
            Assert.True(ServerRequestTests.Login(ns, "CLIENT@123").Success)
            Dim stReq As ClientPosnRequest = PosnRequest("CLIENT1", "", "CLHIST")
            stReq.Expiry = 99001
            ServerRequestTests.SendMsg(ns, MessageCodes.ReqClientPosnHistory, ClientServer.mdlCommon.Struct2Bytes(stReq))
            Dim iRows As Integer = 0
            Dim stResp As stScripWiseQtyResponse
            Do
                stResp = CType(ClientServer.mdlCommon.Bytes2Struct(Request(ns, MessageCodes.ReqClientPosnHistory, Nothing, MessageCodes.Resp_ScripWiseDailyRateHistory_EQ), GetType(stScripWiseQtyResponse)), stScripWiseQtyResponse)
                iRows += stResp.stScripData.Where(Function(d) d.ClientCode.Trim = "CLHIST").Count
            Loop Until stResp.Pktcount = 0
            Assert.Equal(400, iRows)
        End Using
    End Sub

    ''' <summary>
    ''' mdlReq_Utilities: a cheque image small enough for one packet, sent before the payment request it belongs to, is
    ''' complete, so the request is saved and the branch's pending list comes back with it.
    ''' </summary>
    <Fact>
    Public Sub Utilities_ChequeSentBeforeItsRequest_RequestIsSaved()
        Seed()
        Using oClient As TcpClient = ServerRequestTests.Connect()
            Dim ns As NetworkStream = oClient.GetStream
            Assert.True(ServerRequestTests.Login(ns, "CLIENT@123").Success)
            Dim stImage As New xHawkEyeStructures.clsLimit.ChequeImage
            stImage.ImageData = New Byte(14999) {}
            stImage.ImageData(0) = 1 : stImage.ImageData(1) = 2 : stImage.ImageData(2) = 3
            stImage.DataRange = 3 : stImage.SendComplete = 1
            ServerRequestTests.SendMsg(ns, MessageCodes.SUTIL_SAVEREQUESTWITHCHQ, ClientServer.mdlCommon.Struct2Bytes(stImage))
            Dim stReq As New PaymentUtility
            stReq.iPUId = 1 : stReq.PUAmount = 4500 : stReq.PartyName = "CHEQUE PARTY" : stReq.ReqBy = "BRCHQ" : stReq.BranchId = "BRCHQ" : stReq.IsImageAdded = 1
            Dim aReply() As Byte = Request(ns, MessageCodes.SUTIL_SAVEREQUEST, stReq, MessageCodes.RET_PENDINGPAYMENTREQ, False, "Saved Successfully")
            Assert.Contains("CHEQUE PARTY", Text.Encoding.GetEncoding(28591).GetString(aReply))
        End Using
    End Sub
End Class
