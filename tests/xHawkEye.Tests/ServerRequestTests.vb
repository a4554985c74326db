Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports xHawkEyeStructures.mdlStructures

''' <summary>
''' The client program's first steps over a real socket: a short client connects to the server's listener (started through
''' mdlServer.StartServer, as the server does once its login and licence check are behind it), sends its version, logs in with
''' the client user of db/040_client_login.sql, downloads the BSE cash scrip master of db/060_client_master.sql, and sends a
''' request of a menu family. The SQL Server stand-in (stubs/SqlServer) serves the database, as test.sh starts it.
''' </summary>
Public Class ServerRequestTests
    Private Const cTimeOut As Integer = 10000
    Private Shared ReadOnly m_oLock As New Object
    Private Shared m_iPort As Integer

    ''' <summary>
    ''' What the server's start leaves set before it listens: the connection string, the data layer and the console form the
    ''' listener reads its settings from; once it listens, the allowed client version, that of the client program in
    ''' RequiredFiles (the start's ReleaseNewVersion, which saves it to the settings and says so in a box).
    ''' </summary>
    Friend Shared Function ServerPort() As Integer
        SyncLock m_oLock
            If m_iPort = 0 Then
                Dim sConn As String = DatabaseTests.ConnStr()
                xHawkEyeServer.mdlCommon.g_sConnStr = sConn
                xHawkEyeServer.mdlCommon.g_oBusLogic.ConnectionString = sConn
                xHawkEyeServer.mdlCommon.g_oFrmServer = New xHawkEyeServer.frmxHawkEyeServer
                Dim oProbe As New TcpListener(IPAddress.Loopback, 0)
                oProbe.Start()
                Dim iPort As Integer = CType(oProbe.LocalEndpoint, IPEndPoint).Port
                oProbe.Stop()
                Assert.True(xHawkEyeServer.mdlServer.StartServer(iPort.ToString))
                Dim sCfg As String = Path.GetTempFileName
                xHawkEyeServer.mdlCommon.g_oUserINFO = New ClassLibrary.clsPersistValues(sCfg)
                Using tmrAnswer As New Windows.Forms.Timer With {.Interval = 200}
                    AddHandler tmrAnswer.Tick, AddressOf ServerStartTests.AnswerModalBoxes
                    tmrAnswer.Start()
                    xHawkEyeServer.mdlCommon.ReleaseNewVersion(False)
                End Using
                File.Delete(sCfg)
                ' The console is not shown here: its log box is written from the UI thread only, which in these tests
                ' waits on the socket, so the requests' log lines go to the server's log file alone.
                xHawkEyeServer.mdlCommon.g_oFrmServer = Nothing
                m_iPort = iPort
            End If
            Return m_iPort
        End SyncLock
    End Function

    Friend Shared Sub SendMsg(ByVal ns As NetworkStream, ByVal MsgCd As MessageCodes, ByVal DataPayLoad() As Byte)
        Dim MH As New ClientServer.MSG_HEADER
        MH.MsgCd = MsgCd
        MH.MsgLen = DataPayLoad.Length + Marshal.SizeOf(MH)
        Dim aBytes() As Byte = ClientServer.mdlCommon.AddUp(ClientServer.mdlCommon.Struct2Bytes(MH), DataPayLoad)
        ns.Write(aBytes, 0, aBytes.Length)
    End Sub

    Friend Shared Function ReadBytes(ByVal ns As NetworkStream, ByVal iCount As Integer) As Byte()
        Dim aBytes(iCount - 1) As Byte
        Dim iDone As Integer = 0
        Do While iDone < iCount
            Dim iRead As Integer = ns.Read(aBytes, iDone, iCount - iDone)
            If iRead <= 0 Then Throw New IOException("The server closed the connection")
            iDone += iRead
        Loop
        Return aBytes
    End Function

    ''' <summary>
    ''' Reads messages until one with MsgCd arrives and returns its payload; the others (user details, menus, errors of
    ''' what the database does not hold) are skipped.
    ''' </summary>
    Friend Shared Function ReadUntil(ByVal ns As NetworkStream, ByVal MsgCd As MessageCodes) As Byte()
        Dim iHdr As Integer = Marshal.SizeOf(GetType(ClientServer.MSG_HEADER))
        Do
            Dim stHdr As ClientServer.MSG_HEADER = CType(ClientServer.mdlCommon.Bytes2Struct(ReadBytes(ns, iHdr), GetType(ClientServer.MSG_HEADER)), ClientServer.MSG_HEADER)
            Dim aPayLoad() As Byte = ReadBytes(ns, stHdr.MsgLen - iHdr)
            If stHdr.MsgCd = CUShort(MsgCd) Then Return aPayLoad
        Loop
    End Function

    Friend Shared Function Connect(Optional ByVal iPort As Integer = 0, Optional ByVal sVersion As String = "1.0.0.5") As TcpClient
        Dim oClient As New TcpClient
        oClient.Connect(IPAddress.Loopback, If(iPort = 0, ServerPort(), iPort))
        oClient.ReceiveTimeout = cTimeOut
        ' The version comes first: the server drops every other request of a client whose version it has not seen.
        SendMsg(oClient.GetStream, MessageCodes.VerNo, Text.Encoding.ASCII.GetBytes(sVersion.PadRight(15, vbNullChar)))
        Return oClient
    End Function

    Friend Shared Function Login(ByVal ns As NetworkStream, ByVal sPassword As String) As ClientLoginResponse
        Dim stReq As New ClientLoginRequestNEW
        stReq.ClientCode = "CLIENT1"
        stReq.Password = sPassword
        stReq.LocalIP = "127.0.0.1"
        stReq.PublicIP = ""
        stReq.HDSerialNumber = "HD01"
        stReq.MACAddress = "00-00-00-00-00-01"
        stReq.MachineID = "TESTPC"
        SendMsg(ns, MessageCodes.LOGIN_REQUEST, ClientServer.mdlCommon.Struct2Bytes(stReq))
        Return CType(ClientServer.mdlCommon.Bytes2Struct(ReadUntil(ns, MessageCodes.LOGIN_RESPONSE), GetType(ClientLoginResponse)), ClientLoginResponse)
    End Function

    <Fact>
    Public Sub Login_ShippedClientUser_GetsSuccessfulLoginResponse()
        Using oClient As TcpClient = Connect()
            Dim stRes As ClientLoginResponse = Login(oClient.GetStream, "CLIENT@123")
            Assert.True(stRes.Success)
            Assert.Equal("HO", stRes.BranchID)
            Assert.True(stRes.bisHO)
            Assert.Equal("127.0.0.1", stRes.BroadCastIP)
        End Using
    End Sub

    <Fact>
    Public Sub Login_WrongPassword_GetsFailureReplyWithTheReason()
        Using oClient As TcpClient = Connect()
            Dim stRes As ClientLoginResponse = Login(oClient.GetStream, "WRONG")
            Assert.False(stRes.Success)
            Assert.Equal("Invalid Password", stRes.Message)
        End Using
    End Sub

    <Fact>
    Public Sub MasterDownload_BSECash_SendsSizeThenTheScripsOfTheMaster()
        DatabaseTests.Exec("DELETE FROM ScripMaster WHERE Exch = 'B' AND ExchType = 'C'", "DELETE FROM ScripMasterDetails WHERE Exch = 'B' AND ExchType = 'C'",
            "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, Series, MktLot, AllowedInMaster, ISIN) VALUES ('B', 'C', 500325, 'RELIANCE', 'A', 1, 'Y', 'INE002A01018')",
            "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, Series, MktLot, AllowedInMaster, ISIN) VALUES ('B', 'C', 532540, 'TCS', 'A', 1, 'Y', 'INE467B01029')",
            "INSERT INTO ScripMaster (Exch, ExchType, ScripCode, Name, Series, MktLot, AllowedInMaster, ISIN) VALUES ('B', 'C', 500209, 'INFY', 'A', 1, 'Y', 'INE009A01021')",
            "INSERT INTO ScripMasterDetails (Exch, ExchType, ScripCode, FaceValue, Purpose) VALUES ('B', 'C', 500209, 5, 'DIVIDEND')")
        Using oClient As TcpClient = Connect()
            Dim ns As NetworkStream = oClient.GetStream
            Assert.True(Login(ns, "CLIENT@123").Success)
            Dim stReq As New xHawkEyeStructures.Custom.MasterDownloadRequest
            stReq.Segment = xHawkEyeStructures.Custom.ExchSegment.BSE
            SendMsg(ns, MessageCodes.REQ_MASTER_DATA_DOWNLOAD, ClientServer.mdlCommon.Struct2Bytes(stReq))

            Dim stSize As xHawkEyeStructures.Custom.MasterDownloadResponseSize = CType(ClientServer.mdlCommon.Bytes2Struct(ReadUntil(ns, MessageCodes.MASTER_FILE_SIZE_RESPONSE), GetType(xHawkEyeStructures.Custom.MasterDownloadResponseSize)), xHawkEyeStructures.Custom.MasterDownloadResponseSize)
            Assert.Equal(xHawkEyeStructures.Custom.ExchSegment.BSE, stSize.Segment)
            ' The size message carries the row count less one: the three BSE cash scrips put in above.
            Assert.Equal(2, stSize.RecdSize)

            Dim stRes As xHawkEyeStructures.Custom.MasterDownloadResponse = CType(ClientServer.mdlCommon.Bytes2Struct(ReadUntil(ns, MessageCodes.MASTER_FILE_RESPONSE_CASH), GetType(xHawkEyeStructures.Custom.MasterDownloadResponse)), xHawkEyeStructures.Custom.MasterDownloadResponse)
            Assert.Equal(xHawkEyeStructures.Custom.ExchSegment.BSE, stRes.Segment)
            Assert.True(stRes.DownloadComplete)
            Assert.True(stRes.Full)
            Assert.Equal(CUInt(500209), stRes.scripDetails(0).ScripCode)
            Assert.Equal("INFY", stRes.scripDetails(0).Symbol)
            Assert.Equal("DIVIDEND", stRes.scripDetails(0).Purpose)
            Assert.Equal(CUInt(500325), stRes.scripDetails(1).ScripCode)
            Assert.Equal("INE002A01018", stRes.scripDetails(1).ISIN)
            Assert.Equal(CUInt(532540), stRes.scripDetails(2).ScripCode)
            Assert.Equal(CUInt(0), stRes.scripDetails(3).ScripCode)
        End Using
    End Sub

    ''' <summary>
    ''' A request of the client-data menu (ClBuyTrades), whose dispatcher mdlReq_xHawkEye.ProcessBytesResHawkEye chains:
    ''' it reaches its handler, which answers with the trades or, with nothing in the database for them, with an error naming
    ''' the request. A request that reached no handler gets no answer at all.
    ''' </summary>
    <Fact>
    Public Sub ClientDataMenuRequest_ReachesItsHandler()
        Using oClient As TcpClient = Connect()
            Dim ns As NetworkStream = oClient.GetStream
            Dim stReq As New NetMarginBrWiseRequest
            stReq.CLCode = "CL001"
            stReq.BrCode = "HO"
            stReq.UsrType = ""
            SendMsg(ns, MessageCodes.ClBuyTrades, ClientServer.mdlCommon.Struct2Bytes(stReq))
            Dim iHdr As Integer = Marshal.SizeOf(GetType(ClientServer.MSG_HEADER))
            Do
                Dim stHdr As ClientServer.MSG_HEADER = CType(ClientServer.mdlCommon.Bytes2Struct(ReadBytes(ns, iHdr), GetType(ClientServer.MSG_HEADER)), ClientServer.MSG_HEADER)
                Dim aPayLoad() As Byte = ReadBytes(ns, stHdr.MsgLen - iHdr)
                If stHdr.MsgCd = CUShort(MessageCodes.TradeRes) Then Exit Do
                If stHdr.MsgCd = CUShort(MessageCodes.Error_Msg) Then
                    Dim stErr As ErrorMessage = CType(ClientServer.mdlCommon.Bytes2Struct(aPayLoad, GetType(ErrorMessage)), ErrorMessage)
                    Assert.Equal(MessageCodes.ClBuyTrades, stErr.MsgCd)
                    Exit Do
                End If
            Loop
        End Using
    End Sub

    ''' <summary>
    ''' The trade book: its request carries a date (an OLE date on the wire, as Mono can marshal it), reaches its handler
    ''' and is answered with the client's net quantity per scrip, from the day's trades.
    ''' </summary>
    <Fact>
    Public Sub TradeBookRequest_AnswersTheNetQuantityOfTheTrades()
        DatabaseTests.Exec("DELETE FROM CUSTOMERMASTER WHERE ClientCode = 'TB01'", "DELETE FROM Trades WHERE ClientCode = 'TB01'",
                           "INSERT INTO CUSTOMERMASTER (ClientCode, ClientName, BranchID) VALUES ('TB01', 'Trade Book Client', 'BR01')",
                           "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, Series, BuySell, Qty, Rate, Value) VALUES (0, 'N', 'C', GETDATE(), GETDATE(), 'TB01', 'BR01', '1594', 'INFY', 'EQ', 'B', 30, 1500, 45000)",
                           "INSERT INTO Trades (Seg, Exch, ExchType, TradeDate, TradeTime, ClientCode, BranchID, ScripCode, Symbol, Series, BuySell, Qty, Rate, Value) VALUES (0, 'N', 'C', GETDATE(), GETDATE(), 'TB01', 'BR01', '1594', 'INFY', 'EQ', 'S', 10, 1510, 15100)")
        Using oClient As TcpClient = Connect()
            Dim ns As NetworkStream = oClient.GetStream
            Assert.True(Login(ns, "CLIENT@123").Success)
            Dim stReq As New TradesRequest
            stReq.ClientCode = "TB01"
            stReq.SymbolSeries = ""
            stReq.Datadt = Today
            SendMsg(ns, MessageCodes.TradeBook, ClientServer.mdlCommon.Struct2Bytes(stReq))
            Dim stRes As TradesResponse = CType(ClientServer.mdlCommon.Bytes2Struct(ReadUntil(ns, MessageCodes.tradeBook), GetType(TradesResponse)), TradesResponse)
            Assert.Equal("1594", stRes.ScripCode)
            Assert.Equal("CNC", stRes.TradeFileData(0).Exchange)
            Assert.Equal(20, stRes.TradeFileData(0).Qty)
        End Using
    End Sub
End Class
