Imports ClassLibrary
Imports ClientServer
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports xHawkEyeStructures.mdlStructures

Partial Module mdlReq_xHawkEye

    Public Sub ProcessNCDEXLiveMarginRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim rReqObj As New xHawkEyeStructures.mdlStructures.ClientReq
            rReqObj = ClientServer.Bytes2Struct(Bytes2Process, rReqObj.GetType)

            Dim oComRet As ClassLibrary.mdlStructure.FuncResponse
            oComRet = g_oBusLogic.getNCDEXLiveMargin(rReqObj)

            If oComRet.bStatus = True Then
                Dim dt As New DataTable
                dt = oComRet.oRetObject

                Dim objstussr As New xHawkEyeStructures.mdlStructures.M2MSummaryRes
                objstussr.M2MCFSummary = New xHawkEyeStructures.mdlStructures.M2MSummary(49) {}
                objstussr.PktCount = Math.Ceiling((dt.Rows.Count) / 50)

                Dim Indx As Integer
                For Indx = 0 To dt.Rows.Count - 1
                    Dim Pkid As Integer = Indx Mod 50
                    With objstussr.M2MCFSummary(Pkid)
                        .clientCode = dt.Rows(Indx)("ClientCode").ToString.Trim
                        .LedBal = CDbl(dt.Rows(Indx)("LedBalNCDEX")) * 100
                        .FNOM2M = CDbl(dt.Rows(Indx)("NCDEXMTM")) * 100
                        .CurrSMgn = CDbl(dt.Rows(Indx)("SPANMgn")) * 100
                        .CurrEMgn = CDbl(dt.Rows(Indx)("ExposureMgn")) * 100
                        .OptBuyPrem = CDbl(dt.Rows(Indx)("OptBuyPrem")) * 100
                        .OptSellPrem = CDbl(dt.Rows(Indx)("OptSellPrem")) * 100
                        .IncDecTotalMgn = CDbl(dt.Rows(Indx)("IncDecTotalMgn")) * 100

                    End With
                    If (Indx + 1) Mod 50 = 0 Then
                        If Indx <> dt.Rows.Count - 1 Then
                            objstussr.PktCount = objstussr.PktCount - 1
                            SendData2Clients(objstussr, MessageCodes.ResNCDEXLiveMargin, SocketID)
                            objstussr.M2MCFSummary = New xHawkEyeStructures.mdlStructures.M2MSummary(49) {}
                        End If
                    End If
                Next
                objstussr.PktCount = 0
                SendData2Clients(objstussr, MessageCodes.ResNCDEXLiveMargin, SocketID)
             Else
                SendErrorMsg(SocketID, oComRet.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to  Process NCDEX Live Margin Request", Msgcd)
        End Try
    End Sub

    Public Function DeserializeFromBytes(ByVal binData() As Byte) As Object
        If binData Is Nothing Then
            Return Nothing
        End If
        If binData.Length = 0 Then
            Return Nothing
        End If
        Dim bf As New BinaryFormatter
        Return bf.Deserialize(New MemoryStream(binData))
    End Function

    Public Sub ProcessOfflineOrdersRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim dt As New DataTable
            dt.Clear()
            Static ccListeners5 As New Dictionary(Of Integer, ClassLibrary.clsSendRecvDT)
            Dim Recvobject As New ClassLibrary.mdlCommon.ByteData
            Recvobject = ClientServer.Bytes2Struct(Bytes2Process, Recvobject.GetType)
            Dim ccListener5 As ClassLibrary.clsSendRecvDT = SocketBuffer(ccListeners5, SocketID, Recvobject.SendComp)
            ccListener5.Add(Recvobject)
            If Recvobject.SendComp = True Then
                dt = ccListener5.GetDT(True)
                ccListener5.Clear()
                Dim oComRet As ClassLibrary.mdlStructure.FuncResponse
                oComRet = g_oBusLogic.setOfflineOrders(dt)
                If oComRet.bStatus = False Then
                    SendErrorMsg(SocketID, oComRet.Msg, Msgcd)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The collector of one socket's offline-order upload in dicBuffers, made on its first chunk.
    ''' With bLast (the chunk with SendComp set) the entry is removed, so the socket's next upload
    ''' starts a new collector; the caller assembles on the one returned.
    ''' </summary>
    Private Function SocketBuffer(ByVal dicBuffers As Dictionary(Of Integer, ClassLibrary.clsSendRecvDT), ByVal SocketID As Integer, ByVal bLast As Boolean) As ClassLibrary.clsSendRecvDT
        SyncLock dicBuffers
            Dim oBuffer As ClassLibrary.clsSendRecvDT = Nothing
            If Not dicBuffers.TryGetValue(SocketID, oBuffer) Then
                oBuffer = New ClassLibrary.clsSendRecvDT
                dicBuffers(SocketID) = oBuffer
            End If
            If bLast Then dicBuffers.Remove(SocketID)
            Return oBuffer
        End SyncLock
    End Function

    Private ReadOnly htdailyalertsLock As New Object

    Public Sub ProcessDailyAlerts(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try

            Dim objstreq As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            objstreq = ClientServer.Bytes2Struct(Bytes2Process, objstreq.GetType)
            SyncLock htdailyalertsLock
                If htdailyalerts IsNot Nothing Then
                    If htdailyalerts.ContainsValue(objstreq.LoginID) Then
                        If objstreq.Filter = 0 Then
                            For Each oldKey As Object In New ArrayList(htdailyalerts.Keys)
                                If Object.Equals(htdailyalerts(oldKey), objstreq.LoginID) Then htdailyalerts.Remove(oldKey)
                            Next
                        Else
                            htdailyalerts(SocketID) = objstreq.LoginID
                        End If
                    Else
                        htdailyalerts.Add(SocketID, objstreq.LoginID)
                    End If
                Else
                    htdailyalerts = New Hashtable
                    htdailyalerts.Add(SocketID, objstreq.LoginID)
                End If
            End SyncLock
            If htdailyalerts.Count > 0 Then

                If Not activeclientstimer.Enabled Then
                    If g_oUserINFO.ReadValue("activeclientstimer") <> "" Then
                    ElseIf objstreq.ScripName.Trim = "" Then
                        g_oUserINFO.WriteValue("activeclientstimer", 60000)
                        g_oUserINFO.SaveToFile(bisEncrypted)
                    Else
                        g_oUserINFO.WriteValue("activeclientstimer", CInt(objstreq.ScripName.Trim))
                        g_oUserINFO.SaveToFile(bisEncrypted)
                    End If

                    If g_oUserINFO.ReadValue("activeclientstimer") <> "" Then
                        time1 = g_oUserINFO.ReadValue("activeclientstimer")
                    Else
                        time1 = 60000
                    End If

                    activeclientstimer.Interval = time1
                    activeclientstimer.Start()

                End If
            Else
                activeclientstimer.Stop()
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub activeclientstimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles activeclientstimer.Elapsed
        Try
            Dim dt As DataTable
            dt = g_oBusLogic.getACTIVECLIENTSDATA()


            GLODTFORACTIVECLIENTS.Merge(dt)

            Dim webresponsehash As DictionaryEntry

            Dim Posndata() As Byte
            Dim alertsSnapshot As Hashtable
            SyncLock htdailyalertsLock
                alertsSnapshot = DirectCast(htdailyalerts.Clone(), Hashtable)
            End SyncLock
            For Each webresponsehash In alertsSnapshot
                ProcessDailyAlertsresp(Posndata, webresponsehash.Key, MessageCodes.ResDailyAlerts)
            Next

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub ProcessDailyAlertsresp(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim objdailyalerts As New xHawkEyeStructures.mdlStructures.stdailyalerts
            objdailyalerts.DailyAlertsData = New xHawkEyeStructures.mdlStructures.stdailyalertsdata(19) {}
            objdailyalerts.Pktcount = Math.Ceiling((GLODTFORACTIVECLIENTS.Rows.Count) / 20)
            Dim Indx As Integer
            For Indx = 0 To GLODTFORACTIVECLIENTS.Rows.Count - 1

                Dim Pktid As Integer = Indx Mod 20

                With objdailyalerts.DailyAlertsData(Pktid)
                    .num = GLODTFORACTIVECLIENTS.Rows(Indx)("srno").ToString.Trim
                    .dt = CDate(GLODTFORACTIVECLIENTS.Rows(Indx)("Date"))
                    .data = GLODTFORACTIVECLIENTS.Rows(Indx)("Data")

                End With

                If (Indx + 1) Mod 20 = 0 Then
                    If Indx <> GLODTFORACTIVECLIENTS.Rows.Count - 1 Then
                        objdailyalerts.Pktcount = objdailyalerts.Pktcount - 1
                        SendData2Clients(objdailyalerts, MessageCodes.ResDailyAlerts, SocketID)
                        objdailyalerts.DailyAlertsData = New xHawkEyeStructures.mdlStructures.stdailyalertsdata(19) {}
                    End If
                End If
            Next
            objdailyalerts.Pktcount = 0

            SendData2Clients(objdailyalerts, MessageCodes.ResDailyAlerts, SocketID)

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Public Sub ProcessOfflineOrdersRequestmcx(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim dt As New DataTable
            dt.Clear()
            Static ccListeners7 As New Dictionary(Of Integer, ClassLibrary.clsSendRecvDT)
            Dim Recvobject As New ClassLibrary.mdlCommon.ByteData
            Recvobject = ClientServer.Bytes2Struct(Bytes2Process, Recvobject.GetType)
            Dim ccListener7 As ClassLibrary.clsSendRecvDT = SocketBuffer(ccListeners7, SocketID, Recvobject.SendComp)
            ccListener7.Add(Recvobject)
            If Recvobject.SendComp = True Then
                dt = ccListener7.GetDT(True)
                ccListener7.Clear()
                Dim oComRet As ClassLibrary.mdlStructure.FuncResponse
                oComRet = g_oBusLogic.setOfflineOrdersmcx(dt)
                If oComRet.bStatus = False Then
                    SendErrorMsg(SocketID, oComRet.Msg, Msgcd)
                    Exit Sub
                End If
                If g_slClients.Count > 0 Then
                    Dim clientid As Integer
                    For clientid = 0 To g_slClients.Count - 1
                        ProcessOfflineOrdersHORequest(Bytes2Process, g_slClients.Item(g_slClients.GetKey(clientid)), MessageCodes.ResOfflineOrdersho)
                    Next
                End If
                SendData2Clients(-1, MessageCodes.ResMcxOfflineOrders, SocketID)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub ProcessGenerateFileRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim dt As New DataTable
            dt.Clear()
            Static ccListener10 As New ClassLibrary.clsSendRecvDT
            Dim Recvobject As New ClassLibrary.mdlCommon.ByteData
            Recvobject = ClientServer.Bytes2Struct(Bytes2Process, Recvobject.GetType)
            ccListener10.Add(Recvobject)
            If Recvobject.SendComp = True Then
                dt = ccListener10.GetDT(True)
                ccListener10.Clear()
                Dim oComRet As ClassLibrary.mdlStructure.FuncResponse
                oComRet = g_oBusLogic.setGenerateFile(dt)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub ProcessScripProDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim objClientPosnDataReq As New xHawkEyeStructures.mdlStructures.ClientPositionDataRequest
            objClientPosnDataReq = ClientServer.Bytes2Struct(Bytes2Process, objClientPosnDataReq.GetType)

            Dim objFIO As New ClassLibrary.clsFileIO
            Dim oComRet As ClassLibrary.mdlStructure.FuncResponse
            oComRet = g_oBusLogic.getScripProDetails(objClientPosnDataReq)

            If oComRet.bStatus = True Then
                Dim dt As New DataTable
                dt = oComRet.oRetObject
                Dim btarr() As Byte
                btarr = objFIO.CompressDataTable(dt)

                Dim Filelen As Long
                Filelen = btarr.Length

                Dim FileAr(CInt(Filelen \ 9999)) As ClientServer.mdlCustom.FileData

                Dim PktIndx As Integer = 0
                Dim SendLen As Long = 0
                Do While SendLen < Filelen
                    Dim NewAr(9999) As Byte
                    Global.System.Array.Copy(btarr, NewAr, Math.Min(NewAr.Length, btarr.Length))

                    FileAr(PktIndx).NoOfBytes = Math.Min(NewAr.Length, btarr.Length)
                    SendLen = SendLen + FileAr(PktIndx).NoOfBytes
                    FileAr(PktIndx).SeqNo = PktIndx
                    FileAr(PktIndx).FileSize = Filelen
                    FileAr(PktIndx).FileName = "ProDetails"
                    FileAr(PktIndx).FileContent = NewAr
                    FileAr(PktIndx).DownloadComplete = SendLen = Filelen

                    If btarr.Length > NewAr.Length Then btarr = ClientServer.ChopOff(btarr, NewAr)

                    SendData2Clients(FileAr(PktIndx), MessageCodes.ResScripProDetails, SocketID)
                    PktIndx += 1
                Loop

            Else
                SendErrorMsg(SocketID, oComRet.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub ProcessOfflineOrdersHORequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim objFIO As New ClassLibrary.clsFileIO
            Dim oComRet As ClassLibrary.mdlStructure.FuncResponse
            oComRet = g_oBusLogic.setOfflineOrdersHO()

            If oComRet.bStatus = True Then
                Dim dt As New DataTable
                dt = oComRet.oRetObject
                Dim btarr() As Byte
                btarr = objFIO.CompressDataTable(dt)

                Dim Filelen As Long
                Filelen = btarr.Length

                Dim FileAr(CInt(Filelen \ 9999)) As ClientServer.mdlCustom.FileData

                Dim PktIndx As Integer = 0
                Dim SendLen As Long = 0
                Do While SendLen < Filelen
                    Dim NewAr(9999) As Byte
                    Global.System.Array.Copy(btarr, NewAr, Math.Min(NewAr.Length, btarr.Length))

                    FileAr(PktIndx).NoOfBytes = Math.Min(NewAr.Length, btarr.Length)
                    SendLen = SendLen + FileAr(PktIndx).NoOfBytes
                    FileAr(PktIndx).SeqNo = PktIndx
                    FileAr(PktIndx).FileSize = Filelen
                    FileAr(PktIndx).FileName = "OfflineOrders"
                    FileAr(PktIndx).FileContent = NewAr
                    FileAr(PktIndx).DownloadComplete = SendLen = Filelen

                    If btarr.Length > NewAr.Length Then btarr = ClientServer.ChopOff(btarr, NewAr)

                    SendData2Clients(FileAr(PktIndx), MessageCodes.ResOfflineOrdersho, SocketID)
                    PktIndx += 1
                Loop

            Else
                SendErrorMsg(SocketID, oComRet.Msg, Msgcd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub ProcessScripwiseCashSummaryRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal sSegment As String, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim objRequest As New xHawkEyeStructures.mdlStructures.ClientPosnRequest
            objRequest = ClientServer.Bytes2Struct(Bytes2Process, objRequest.GetType)

            Dim DTCASHSummary As New DataTable

            Dim oComRet As ClassLibrary.mdlStructure.FuncResponse
            oComRet = g_oBusLogic.GetScripwiseCashSummary(objRequest, gblVar.ClientType)

            If oComRet.bStatus = True Then
                Dim DTCLSUMMARY As New DataTable
                DTCLSUMMARY = oComRet.oRetObject

                Dim CLSUMMDATA As New xHawkEyeStructures.mdlStructures.stClSummaryDataResponse
                CLSUMMDATA.stSummData = New xHawkEyeStructures.mdlStructures.stClientSummaryData(59) {}
                CLSUMMDATA.PktCount = Math.Ceiling((DTCLSUMMARY.Rows.Count) / 60)

                Dim Indx As Integer
                For Indx = 0 To DTCLSUMMARY.Rows.Count - 1

                    Dim Pkid As Integer = Indx Mod 60
                    With CLSUMMDATA.stSummData(Pkid)
                        .BranchID = DTCLSUMMARY.Rows(Indx)("BSECode").ToString.Trim
                        .ScripCodeNse = DTCLSUMMARY.Rows(Indx)("NSECode").ToString.Trim
                        .ClientCode = DTCLSUMMARY.Rows(Indx)("Series").ToString.Trim
                        .ClientName = DTCLSUMMARY.Rows(Indx)("SymbolSeries").ToString.Trim
                        .BOD = CDbl(DTCLSUMMARY.Rows(Indx)("BOD")) * 100
                        .LedgerBal = CDbl(DTCLSUMMARY.Rows(Indx)("Rate")) * 100
                        .Holding = CDbl(DTCLSUMMARY.Rows(Indx)("BuyQty")) * 100
                        .ProfitLoss = CDbl(DTCLSUMMARY.Rows(Indx)("BuyAvgRate")) * 100
                        .BuyValue = CDbl(DTCLSUMMARY.Rows(Indx)("BuyValue")) * 100
                        .NetTurnOver = CDbl(DTCLSUMMARY.Rows(Indx)("SellQty")) * 100
                        .TotalTurnOver = CDbl(DTCLSUMMARY.Rows(Indx)("SellAvgRate")) * 100
                        .SellValue = CDbl(DTCLSUMMARY.Rows(Indx)("SellValue")) * 100
                        .NetLedger = CDbl(DTCLSUMMARY.Rows(Indx)("LTP")) * 100
                        .NetSummPerc = CDbl(DTCLSUMMARY.Rows(Indx)("NetQty")) * 100
                        .SPAN = CDbl(DTCLSUMMARY.Rows(Indx)("BkdPL")) * 100
                        .Exposure = CDbl(DTCLSUMMARY.Rows(Indx)("M2M")) * 100
                        If DTCLSUMMARY.Columns.IndexOf("Bkd+M2M") <> -1 Then
                            .AHCMargin = CDbl(DTCLSUMMARY.Rows(Indx)("Bkd+M2M")) * 100
                        End If


                    End With

                    If (Indx + 1) Mod 60 = 0 Then
                        If Indx <> DTCLSUMMARY.Rows.Count - 1 Then
                            SendData2Clients(CLSUMMDATA, MessageCodes.ResClientsScripwiseCashSummary, SocketID)
                            CLSUMMDATA.stSummData = New xHawkEyeStructures.mdlStructures.stClientSummaryData(59) {}
                            CLSUMMDATA.PktCount = CLSUMMDATA.PktCount - 1
                        End If
                    End If

                Next
                CLSUMMDATA.PktCount = 0
                SendData2Clients(CLSUMMDATA, MessageCodes.ResClientsScripwiseCashSummary, SocketID)

            Else
                SendErrorMsg(SocketID, oComRet.Msg, MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(SocketID, "Unable to process Client Summary Request", MsgCd)
        End Try
    End Sub

End Module
