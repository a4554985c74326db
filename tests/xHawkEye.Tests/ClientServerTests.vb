Imports System.Collections.Concurrent
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Threading
Imports ClientServer
Imports xHawkEyeStructures.mdlStructures

Public Class ClientServerTests
    Private Const cTimeOut As Integer = 5000

    Private Shared Function FreePort() As Integer
        Dim oProbe As New TcpListener(IPAddress.Loopback, 0)
        oProbe.Start()
        Dim iPort As Integer = CType(oProbe.LocalEndpoint, IPEndPoint).Port
        oProbe.Stop()
        Return iPort
    End Function

    ''' <summary>
    ''' Header + payload as mdlServer.SendMsg2Client builds them.
    ''' </summary>
    Private Shared Function Frame(ByVal DataPayLoad() As Byte, ByVal MsgCd As MessageCodes) As Byte()
        Dim MH As New MSG_HEADER
        MH.MsgCd = MsgCd
        MH.MsgLen = DataPayLoad.Length + Marshal.SizeOf(MH)
        Return mdlCommon.AddUp(mdlCommon.Struct2Bytes(MH), DataPayLoad)
    End Function

    Private Shared Function NewRequest(ByVal sClientCode As String) As ClientPosnRequest
        Dim stReq As New ClientPosnRequest
        stReq.DealerID = "DLR01"
        stReq.LoginID = "ADMIN"
        stReq.ClientCode = sClientCode
        stReq.MktIncDec = ""
        stReq.BranchCode = "HO"
        stReq.Series = "EQ"
        stReq.Segment = "NSEFO"
        stReq.Lineage = ""
        stReq.ScripName = "NIFTY"
        stReq.Exch = "NSE"
        stReq.Expiry = 1234567890123
        stReq.StrikePrice = 17500.5
        stReq.IntraDay = True
        stReq.Seg = xHawkEyeStructures.Custom.ExchSegment.NSEFO
        Return stReq
    End Function

    <Fact>
    Public Sub Message_SentBothWays_ArrivesAsSameMsgCdAndPayload()
        Dim iPort As Integer = FreePort()
        Dim oServer As New clsListener1(iPort.ToString, False, True, True, False, 0)
        Dim qPackets As New BlockingCollection(Of Tuple(Of Integer, UShort, Byte()))
        Dim qAccepted As New BlockingCollection(Of Integer)
        AddHandler oServer.ProcessDataPacket, Sub(SocketID As Integer, Bytes2Process() As Byte, MsgCd As UShort) qPackets.Add(Tuple.Create(SocketID, MsgCd, Bytes2Process))
        AddHandler oServer.onConnectionAccept, Sub(SocketID As Integer) qAccepted.Add(SocketID)
        Dim oClient As New clsClient
        Dim oRecd As New MemoryStream
        Dim oLock As New Object
        AddHandler oClient.SocketDataArrival, Sub(BytesRecd() As Byte)
                                                  SyncLock oLock
                                                      oRecd.Write(BytesRecd, 0, BytesRecd.Length)
                                                  End SyncLock
                                              End Sub
        oServer.Start()
        Try
            oClient.Connect("127.0.0.1", iPort, False, False, False, False)
            Dim iSocketID As Integer
            Assert.True(qAccepted.TryTake(iSocketID, cTimeOut))
            Assert.True(oServer.Exists(iSocketID))

            ' Client to server: two messages in one write, then one split over two writes.
            Dim aReq1() As Byte = mdlCommon.Struct2Bytes(NewRequest("CL001"))
            Dim aReq2() As Byte = mdlCommon.Struct2Bytes(NewRequest("CL002"))
            oClient.Send(mdlCommon.AddUp(Frame(aReq1, MessageCodes.ClientPositionWithBOD), Frame(aReq2, MessageCodes.VerNo)))
            Dim aThird() As Byte = Frame(aReq1, MessageCodes.ClientPositionCash)
            oClient.Send(aThird.Take(7).ToArray)
            Thread.Sleep(100)
            oClient.Send(aThird.Skip(7).ToArray)

            Dim oPkt As Tuple(Of Integer, UShort, Byte()) = Nothing
            Dim aExpected = {Tuple.Create(MessageCodes.ClientPositionWithBOD, aReq1, "CL001"), Tuple.Create(MessageCodes.VerNo, aReq2, "CL002"), Tuple.Create(MessageCodes.ClientPositionCash, aReq1, "CL001")}
            For Each oExp In aExpected
                Assert.True(qPackets.TryTake(oPkt, cTimeOut))
                Assert.Equal(iSocketID, oPkt.Item1)
                Assert.Equal(CUShort(oExp.Item1), oPkt.Item2)
                Assert.Equal(oExp.Item2, oPkt.Item3)
                Dim stGot As ClientPosnRequest = CType(mdlCommon.Bytes2Struct(oPkt.Item3, GetType(ClientPosnRequest)), ClientPosnRequest)
                Assert.Equal(oExp.Item3, stGot.ClientCode.Trim)
            Next

            ' Server to client through the listener's Send, as mdlServer.Send2Client does.
            Dim aReply() As Byte = mdlCommon.Struct2Bytes(NewRequest("CL003"))
            Assert.True(oServer.Send(iSocketID, Frame(aReply, MessageCodes.LoginResponse)))
            Dim iHdr As Integer = Marshal.SizeOf(GetType(MSG_HEADER))
            Dim sw As Stopwatch = Stopwatch.StartNew
            Do While sw.ElapsedMilliseconds < cTimeOut
                SyncLock oLock
                    If oRecd.Length >= iHdr + aReply.Length Then Exit Do
                End SyncLock
                Thread.Sleep(20)
            Loop
            Dim aGot() As Byte
            SyncLock oLock
                aGot = oRecd.ToArray
            End SyncLock
            Dim stHdr As MSG_HEADER = CType(mdlCommon.Bytes2Struct(aGot, GetType(MSG_HEADER)), MSG_HEADER)
            Assert.Equal(CUShort(MessageCodes.LoginResponse), stHdr.MsgCd)
            Assert.Equal(aGot.Length, stHdr.MsgLen)
            Assert.Equal(aReply, mdlCommon.ChopOff(aGot, iHdr))
        Finally
            oClient.Disconnect("test end")
            oServer.StopListening()
        End Try
    End Sub

    <Fact>
    Public Sub Message_WithLengthShorterThanHeader_DropsConnection()
        Dim iPort As Integer = FreePort()
        Dim oServer As New clsListener1(iPort.ToString, False, True, False, False, 0)
        Dim qAccepted As New BlockingCollection(Of Integer)
        Dim qGone As New BlockingCollection(Of Integer)
        Dim iPackets As Integer = 0
        AddHandler oServer.onConnectionAccept, Sub(SocketID As Integer) qAccepted.Add(SocketID)
        AddHandler oServer.onSocketDisconnected, Sub(SocketID As Integer) qGone.Add(SocketID)
        AddHandler oServer.ProcessDataPacket, Sub(SocketID As Integer, Bytes2Process() As Byte, MsgCd As UShort) Interlocked.Increment(iPackets)
        oServer.Start()
        Dim oClient As New clsClient
        Try
            oClient.Connect("127.0.0.1", iPort, False, False, False, False)
            Dim iSocketID, iGone As Integer
            Assert.True(qAccepted.TryTake(iSocketID, cTimeOut))
            Dim MH As New MSG_HEADER
            MH.MsgCd = MessageCodes.VerNo
            MH.MsgLen = 0
            oClient.Send(mdlCommon.Struct2Bytes(MH))
            Assert.True(qGone.TryTake(iGone, cTimeOut))
            Assert.Equal(iSocketID, iGone)
            Assert.False(oServer.Exists(iSocketID))
            Assert.Equal(0, iPackets)
        Finally
            oClient.Disconnect("test end")
            oServer.StopListening()
        End Try
    End Sub

    <Fact>
    Public Sub Bytes2Struct_Struct2Bytes_KeepsRequestFields()
        Dim stReq As ClientPosnRequest = NewRequest("CL0001234")
        Dim aBytes() As Byte = mdlCommon.Struct2Bytes(stReq)
        Dim stGot As ClientPosnRequest = CType(mdlCommon.Bytes2Struct(aBytes, GetType(ClientPosnRequest)), ClientPosnRequest)
        Assert.Equal(Marshal.SizeOf(GetType(ClientPosnRequest)), aBytes.Length)
        Assert.Equal("DLR01", stGot.DealerID.Trim)
        Assert.Equal("ADMIN", stGot.LoginID)
        Assert.Equal("CL0001234", stGot.ClientCode.Trim)
        Assert.Equal("NIFTY", stGot.ScripName.Trim)
        Assert.Equal("NSEFO", stGot.Segment)
        Assert.Equal("NSE", stGot.Exch.Trim)
        Assert.Equal(1234567890123L, stGot.Expiry)
        Assert.Equal(17500.5!, stGot.StrikePrice)
        Assert.True(stGot.IntraDay)
        Assert.Equal(xHawkEyeStructures.Custom.ExchSegment.NSEFO, stGot.Seg)
    End Sub

    ''' <summary>
    ''' Chunks as the server's senders cut them (mdlReq_Dorlalix): 10000-byte FileContent, SeqNo,
    ''' NoOfBytes, FileSize and DownloadComplete on the last, each sent through the wire bytes.
    ''' </summary>
    Private Shared Function Chunks(ByVal aData() As Byte, ByVal sFile As String) As List(Of mdlCustom.FileData)
        Dim lst As New List(Of mdlCustom.FileData)
        Dim FullData() As Byte = aData
        Dim uTotalSent As Long = 0
        Dim iCounter As Integer = 0
        Do While uTotalSent < aData.Length
            Dim BytesToBeSent(9999) As Byte
            Array.Copy(FullData, BytesToBeSent, Math.Min(BytesToBeSent.Length, FullData.Length))
            Dim filData As New mdlCustom.FileData
            filData.NoOfBytes = CShort(Math.Min(BytesToBeSent.Length, FullData.Length))
            uTotalSent += filData.NoOfBytes
            filData.SeqNo = iCounter
            filData.FileSize = aData.Length
            filData.FileName = sFile
            filData.FileContent = BytesToBeSent
            filData.DownloadComplete = (uTotalSent = aData.Length)
            If FullData.Length > BytesToBeSent.Length Then FullData = mdlCommon.ChopOff(FullData, BytesToBeSent)
            lst.Add(CType(mdlCommon.Bytes2Struct(mdlCommon.Struct2Bytes(filData), GetType(mdlCustom.FileData)), mdlCustom.FileData))
            iCounter += 1
        Loop
        Return lst
    End Function

    ''' <summary>
    ''' Mono marshals no Date field: each wire structure with a date carries it as an OLE date, kept across the round trip.
    ''' </summary>
    <Fact>
    Public Sub Bytes2Struct_Struct2Bytes_KeepsDates()
        Dim dtWhen As New Date(2026, 12, 14, 10, 30, 15)
        For Each oCase In {Tuple.Create(GetType(TradesRequest), "Datadt"), Tuple.Create(GetType(stdailyalertsdata), "dt"), Tuple.Create(GetType(xHawkEyeStructures.clsScripMaster.ContDesc), "Expiry"), Tuple.Create(GetType(xHawkEyeStructures.Custom.Tick_Data), "TickDt"),
                           Tuple.Create(GetType(xHawkEyeStructures.MCastTransmit.CashNSE_Trans.CashNSE_52WeekDetails), "Low52WkOn"), Tuple.Create(GetType(stGlobeMaxMgnUtiRes), "Time"),
                           Tuple.Create(GetType(IndicesData), "tTime"), Tuple.Create(GetType(xHawkEyeServer.mdlCommon.stClientDetails1), "LoginTime"), Tuple.Create(GetType(FileDet), "ModfDate")}
            Dim oStruct As ValueType = CType(Activator.CreateInstance(oCase.Item1), ValueType)
            oCase.Item1.GetProperty(oCase.Item2).SetValue(oStruct, dtWhen)
            Dim oBack As Object = mdlCommon.Bytes2Struct(mdlCommon.Struct2Bytes(oStruct), oCase.Item1)
            Assert.Equal(dtWhen, oCase.Item1.GetProperty(oCase.Item2).GetValue(oBack))
        Next
    End Sub

    <Fact>
    Public Sub FilePackets_RebuildFileFromChunks()
        Dim aData(24999) As Byte
        Dim oRnd As New Random(7)
        oRnd.NextBytes(aData)
        Dim lst As List(Of mdlCustom.FileData) = Chunks(aData, "MyDt1")
        Assert.Equal(3, lst.Count)
        Assert.True(lst(2).DownloadComplete)
        Dim oPkts As New clsFilePackets
        For Each i As Integer In {2, 0, 1}
            oPkts.Add(lst(i))
        Next
        Dim aBytes() As Byte = oPkts.GetAllBytes("MyDt1", New String() {})
        ReDim Preserve aBytes(lst(2).FileSize - 1)
        Assert.Equal(aData, aBytes)
        oPkts.Clear("MyDt1")
        Assert.Empty(oPkts.GetAllBytes("MyDt1", New String() {}))
    End Sub

    <Fact>
    Public Sub FilePackets_WithChunkMissing_GivesNothing()
        Dim aData(24999) As Byte
        Dim lst As List(Of mdlCustom.FileData) = Chunks(aData, "MyDt2")
        Dim oPkts As New clsFilePackets
        oPkts.Add(lst(0))
        oPkts.Add(lst(2))
        Assert.Empty(oPkts.GetAllBytes("MyDt2", New String() {}))
    End Sub
End Class
