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
''' (NSE cash DSH01 buys 10 RELIANCE at 2400 and sells 10 at 2500; NSE F&O DSH01 buys 100 NIFTY at 20100, DSH02 sells 50
''' at 20000 against 25 bought at 19800 the day before), their margins, ledgers, holdings and a cheque.
''' </summary>
Public Class DashboardRequestTests
    Private Shared m_bSeeded As Boolean

    Private Shared Sub Seed()
        If m_bSeeded Then Return
        Dim oADO As New clsADO
        Dim sConn As String = DatabaseTests.ConnStr()
        For Each sSql As String In {
            "DELETE FROM Trades", "DELETE FROM ClientPositionDaily", "DELETE FROM SPANExposureMgn", "DELETE FROM Ledger",
            "DELETE FROM HoldingData", "DELETE FROM ChequeUpload", "DELETE FROM CUSTOMERMASTER WHERE ClientCode IN ('DSH01', 'DSH02')",
            "DELETE FROM LoginMaster WHERE LoginID = 'DASHRM'", "DELETE FROM DashClientProfile WHERE ClientCode = 'DSH01'",
            "INSERT INTO LoginMaster (LoginID, Pwd, BranchID, ISHO) VALUES ('DASHRM', 'X', 'DSHBR', 0)",
            "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, BranchID, FamilyCode, DealerCode, Mobile, MarginLimit) VALUES ('DSH01', 'Dash One', 'DSHBR', 'FAM1', 'D01', '9800000001', 500000)",
            "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, BranchID, FamilyCode, DealerCode, Mobile, MarginLimit) VALUES ('DSH02', 'Dash Two', 'DSHBR', 'FAM1', 'D01', '9800000002', 100000)",
            "INSERT INTO DashClientProfile (ClientCode, Category, DPId, POA, LAS, RMCode, MACode) VALUES ('DSH01', 'HNI', 'IN300001', 'Y', 'N', 'RM01', 'S01')",
            "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, Series, BuySell, Qty, Rate, Value, TradeNo, OrderNo, TerminalID) VALUES (0, 'N', 'C', GETDATE(), GETDATE(), 'DSH01', 'DSHBR', '2885', 'RELIANCE', 'EQ', 'B', 10, 2400, 24000, '1', '11', '101')",
            "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, Series, BuySell, Qty, Rate, Value, TradeNo, OrderNo, TerminalID) VALUES (0, 'N', 'C', GETDATE(), GETDATE(), 'DSH01', 'DSHBR', '2885', 'RELIANCE', 'EQ', 'S', 10, 2500, 25000, '2', '12', '101')",
            "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, BuySell, Qty, Rate, Value, TradeNo, OrderNo, TerminalID) VALUES (2, 'N', 'D', GETDATE(), GETDATE(), 'DSH01', 'DSHBR', '35001', 'NIFTY', 'B', 100, 20100, 2010000, '3', '13', '102')",
            "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, BuySell, Qty, Rate, Value, TradeNo, OrderNo, TerminalID) VALUES (2, 'N', 'D', GETDATE(), GETDATE(), 'DSH02', 'DSHBR', '35001', 'NIFTY', 'S', 50, 20000, 1000000, '4', '14', '102')",
            "INSERT INTO ClientPositionDaily (ClientCode, Seg, Exch, ExchType, ScripCode, ScripCodeNse, SymbolSeries, BuyQty, NetQty, Rate, Value) VALUES ('DSH02', 2, 'N', 'D', '35001', 'NIFTY', 'NIFTY', 25, 25, 19800, 495000)",
            "INSERT INTO SPANExposureMgn (ClientCode, ScripName, SpanMgn, ExposureMgn, initspanmgn, initexpmgn) VALUES ('DSH01', 'NIFTY', 150000, 30000, 100000, 20000)",
            "INSERT INTO SPANExposureMgn (ClientCode, ScripName, SpanMgn, ExposureMgn, initspanmgn, initexpmgn) VALUES ('DSH02', 'NIFTY', 50000, 10000, 0, 0)",
            "INSERT INTO Ledger (ClientCode, Exchange, Segment, VoucherDate, Amount, DrCr) VALUES ('DSH01', 'NSE', 'EQUITY', GETDATE(), 400000, 'C')",
            "INSERT INTO Ledger (ClientCode, Exchange, Segment, VoucherDate, Amount, DrCr) VALUES ('DSH02', 'NSE', 'EQUITY', DATEADD(day, -40, GETDATE()), 25000, 'D')",
            "INSERT INTO HoldingData (ClientCode, ScripCode, Qty, HoldingType) VALUES ('DSH01', 'RELIANCE', 50, 'BEN')",
            "INSERT INTO ChequeUpload (ClientCode, ChequeNo, Amount) VALUES ('DSH02', '777', 15000)"}
            Assert.True(oADO.ExecuteNonQuery(sSql, sConn), sSql)
        Next
        m_bSeeded = True
    End Sub

    ''' <summary>A request structure with its string properties empty and the given "name=value;..." set.</summary>
    Private Shared Function Request(ByVal tReq As Type, ByVal sFields As String) As Object
        Dim oReq As Object = Activator.CreateInstance(tReq)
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

    ''' <summary>The value at a path such as "stRespData(0).TurnOver" of a reply, as text.</summary>
    Private Shared Function ValueAt(ByVal oRes As Object, ByVal sPath As String) As String
        Dim oCur As Object = oRes
        For Each sPart As String In sPath.Split("."c)
            Dim sName As String = sPart.Split("("c)(0)
            Dim t As Type = oCur.GetType
            Dim oProp As PropertyInfo = t.GetProperty(sName)
            oCur = If(oProp IsNot Nothing, oProp.GetValue(oCur), t.GetField(sName, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oCur))
            If sPart.Contains("(") Then oCur = CType(oCur, Array).GetValue(CInt(sPart.Split("("c)(1).TrimEnd(")"c)))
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
    <InlineData(1, MessageCodes.msgResDashBCEOTurnover, "stRespData(0).Segment", "NC")>
    <InlineData(1, MessageCodes.msgResDashBCEOTurnover, "stRespData(1).TurnOver", "301000000")>
    <InlineData(2, MessageCodes.msgResDashBCEOActiveTraders, "stRespData(1).TotalClients", "2")>
    <InlineData(32, MessageCodes.msgResDashBCEOCTGNTrades, "SPANMgn", "20000000")>
    Public Sub DashBoard_CEOReports(ByVal iReport As Integer, ByVal eRes As MessageCodes, ByVal sPath As String, ByVal sExpected As String)
        Dim tRes As Type = If(eRes = MessageCodes.msgResDashBCEOCTGNTrades, GetType(stCDBData), GetType(stCDBDataResponse))
        Assert.Equal(sExpected, Ask(MessageCodes.msgReqDashBCEO, GetType(DataReqStruct), "iReport=" & iReport, eRes, tRes, sPath))
    End Sub
End Class
