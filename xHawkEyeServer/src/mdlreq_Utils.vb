' Routes binary client requests by message code to handlers that turn the bytes into a request
' structure with Bytes2Struct, fetch data through g_oBusLogic or a stored procedure, and reply on
' the same socket ID. Two entry points split the codes: ProcessBytesResUtil handles the tick-data
' code, and ProcessBytesRemarks handles the remarks, fund, amount, scrip-name and stock codes.
' Large results go back as a series of packets, and a count or flag tells the client when the
' series ends. Exceptions are written to ErrorLog, and most handlers then send an error reply.
#Region " Imports "

Imports System.Net.Sockets
Imports xHawkEyeStructures
Imports ClassLibrary

#End Region
Module mdlreq_Utils

#Region "public routines"

    ''' <summary>
    ''' Returns False only for an unhandled code; an exception inside the handler is logged and the
    ''' function still returns True, because the result is set before the Try.
    ''' </summary>
    Public Function ProcessBytesResUtil(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes) As Boolean
        ProcessBytesResUtil = True
        Try
            Select Case Msgcd
                Case MessageCodes.TickDataStatus
                    HandleTickDataRequest(BytesRes, SocketID)
                Case Else
                    ProcessBytesResUtil = False
            End Select
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Same contract as ProcessBytesResUtil: True means the code matched one of the five cases
    ''' here, even if the handler then failed and logged an exception.
    ''' </summary>
    Public Function ProcessBytesRemarks(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes) As Boolean
        ProcessBytesRemarks = True
        Try
            Select Case Msgcd
                Case MessageCodes.ClientRemarksRequest
                    ClientRemarksRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.FundUtilizationRequest
                    FundUtilizationRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.clientAmountDetailsReq
                    clientAmountDetailsRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.getScripNamesReq
                    GetScripNamesRequest(BytesRes, SocketID, Msgcd)
                Case MessageCodes.StockUpdateRequest
                    StockUpdateRequest(BytesRes, SocketID, Msgcd)

                Case Else
                    ProcessBytesRemarks = False
            End Select
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Sends a TickDataCount packet first, then the rows sorted by TotalQty and TickDt in
    ''' TickDataResponse packets of up to 50 ticks. Example: 120 rows give pktsCnt = Ceiling(2.4) =
    ''' 3, then two full packets and a final packet with NoOfRecords 20 and DownloadComplete 1. iCtr
    ''' and iPktSeq start at the VB default of zero.
    ''' </summary>
    Private Function HandleTickDataRequest(ByVal BytesRecd() As Byte, ByVal iSocketID As Integer) As Integer
        Dim oReq As Custom.RequestTickData = New Custom.RequestTickData()
        Dim oRes As Custom.TickDataResponse
        Dim oResPktsCnt As Custom.TickDataPktsCount
        Dim oADO As clsADO
        Dim dt As DataTable
        Dim dv As DataView
        Dim iPktsCount As UInt32
        Dim iCtr As Integer
        Dim iPktSeq As Integer
        Dim iCntLastQty As Integer
        Dim r As DataRow

        Try
            oReq = ClientServer.mdlCommon.Bytes2Struct(BytesRecd, oReq.GetType())
            oRes = New Custom.TickDataResponse()
            oResPktsCnt = New Custom.TickDataPktsCount()
            oRes.Token = oReq.ScripCode
            oResPktsCnt.ScripCode = oReq.ScripCode
            oRes.Data = New Custom.Tick_Data(49) {}
            oADO = New clsADO()
            ' Proc_GetTickData gets the requested scrip code as its only parameter, and the result
            ' goes into a DataTable through g_sConnStr.
            oADO.BuildNewSQLCommand("Proc_GetTickData")
            oADO.AddParameterToSQLCommand(SqlDbType.Int, "@ScripCode", oReq.ScripCode, ParameterDirection.Input)
            dt = oADO.GetDataTableFromSP(g_sConnStr)
            dv = dt.DefaultView
            dv.Sort = "TotalQty, TickDt"
            ' With no rows, the else branch sends this count of 0 as the only reply.
            iPktsCount = 0
            oResPktsCnt.pktsCnt = iPktsCount
            If dv.Table.Rows.Count > 0 Then
                iPktsCount = Math.Ceiling(dv.Table.Rows.Count / 50)
                oResPktsCnt.pktsCnt = iPktsCount
                SendData2Clients(oResPktsCnt, MessageCodes.TickDataCount, iSocketID)
                ' The -1 start makes the first row use the stored lastQty column, since there is
                ' no earlier total to subtract.
                iCntLastQty = -1
                oRes.NoOfRecords = 50
                oRes.DownloadComplete = 0
                ' ToTable copies the rows in the view's sort order, so the quantity differences
                ' below compare neighbours in that order.
                For Each r In dv.ToTable().Rows
                    ' Prices are scaled by 100 before being stored, e.g. 12.34 becomes 1234.
                    oRes.Data(iCtr).LastRate = CDbl(r("LastRate")) * 100
                    oRes.Data(iCtr).ATP = CDbl(r("ATP")) * 100
                    oRes.Data(iCtr).LastTime = CUInt(r("LastTime"))
                    oRes.Data(iCtr).TickDt = CDate(r("tickdt"))
                    oRes.Data(iCtr).TotalQty = CUInt(r("TotalQty"))
                    ' LastQty is the rise in TotalQty over the previous row: previous 500 and
                    ' current 650 give 150. A rise of zero or less is reported as 1. If the
                    ' previous total was 0, the row's own lastQty is used.
                    If iCntLastQty > 0 Then
                        If CType(r("TotalQty"), Integer) - iCntLastQty > 0 Then
                            oRes.Data(iCtr).LastQty = CUInt(CType(r("TotalQty"), Integer) - iCntLastQty)
                        Else
                            oRes.Data(iCtr).LastQty = 1
                        End If
                    Else
                        oRes.Data(iCtr).LastQty = CUInt(r("lastQty"))
                    End If
                    oRes.Data(iCtr).High = CDbl(r("High")) * 100
                    oRes.Data(iCtr).Low = CDbl(r("Low")) * 100
                    iCntLastQty = CType(r("TotalQty"), Integer)
                    iCtr = iCtr + 1
                    If iCtr = 50 Then
                        iPktSeq = iPktSeq + 1
                        ' When the row count is an exact multiple of 50, the last full packet
                        ' carries DownloadComplete 1. Then iCtr is 0 after the loop and no tail
                        ' packet is sent; with 100 rows the second packet ends the download.
                        If iPktSeq * 50 = dv.Table.Rows.Count Then
                            oRes.DownloadComplete = 1
                        End If
                        oRes.TotalTicks = dv.Table.Rows.Count
                        SendData2Clients(oRes, MessageCodes.TickDataResponse, iSocketID)
                        iCtr = 0
                        ' Gives each following packet a new 50-entry array instead of writing into
                        ' the one just passed to SendData2Clients.
                        oRes.Data = New Custom.Tick_Data(49) {}
                    End If
                Next

                ' Sends the leftover rows with NoOfRecords set to how many of the 50 slots are
                ' filled.
                If iCtr > 0 Then
                    oRes.TotalTicks = dv.Table.Rows.Count
                    oRes.NoOfRecords = iCtr
                    oRes.DownloadComplete = 1
                    SendData2Clients(oRes, MessageCodes.TickDataResponse, iSocketID)
                End If
            Else
                SendData2Clients(oResPktsCnt, MessageCodes.TickDataCount, iSocketID)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' Whether ClientRemarks succeeds or fails, the client gets the business layer's message
    ''' through SendErrorMsg under the request's own message code.
    ''' </summary>
    Public Sub ClientRemarksRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)

        Dim oData As xHawkEyeStructures.mdlStructures.stClientRemarksRequest
        Dim oRes As ClassLibrary.mdlStructure.FuncResponse
        oRes = New ClassLibrary.mdlStructure.FuncResponse

        Try
            oData = New xHawkEyeStructures.mdlStructures.stClientRemarksRequest()
            oData = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, oData.GetType)

            oRes = g_oBusLogic.ClientRemarks(oData)
            If oRes.bStatus Then
                SendErrorMsg(SocketID, oRes.Msg, Msgcd)
            Else
                SendErrorMsg(SocketID, oRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' If the failure came before ClientRemarks returned, oRes is still the new
            ' FuncResponse created at the top, so its default Msg is sent.
            SendErrorMsg(SocketID, oRes.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the same stClientRemarksRequest layout as the remarks handler, passes it to
    ''' FundUtilization, and returns the resulting message through SendErrorMsg on both outcomes.
    ''' </summary>
    Public Sub FundUtilizationRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)

        Dim oData As xHawkEyeStructures.mdlStructures.stClientRemarksRequest
        Dim oRes As ClassLibrary.mdlStructure.FuncResponse
        oRes = New ClassLibrary.mdlStructure.FuncResponse

        Try
            oData = New xHawkEyeStructures.mdlStructures.stClientRemarksRequest()
            oData = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, oData.GetType)

            oRes = g_oBusLogic.FundUtilization(oData)
            If oRes.bStatus Then
                SendErrorMsg(SocketID, oRes.Msg, Msgcd)
            Else
                SendErrorMsg(SocketID, oRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, oRes.Msg, Msgcd)
        End Try
    End Sub


    ''' <summary>
    ''' Decodes an stStockUpdate, passes it to StockUpdate, and relays the returned message on both
    ''' outcomes.
    ''' </summary>
    Public Sub StockUpdateRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)

        Dim oData As xHawkEyeStructures.mdlStructures.stStockUpdate
        Dim oRes As ClassLibrary.mdlStructure.FuncResponse
        oRes = New ClassLibrary.mdlStructure.FuncResponse

        Try
            oData = New xHawkEyeStructures.mdlStructures.stStockUpdate()
            oData = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, oData.GetType)

            oRes = g_oBusLogic.StockUpdate(oData)
            If oRes.bStatus Then
                SendErrorMsg(SocketID, oRes.Msg, Msgcd)
            Else
                SendErrorMsg(SocketID, oRes.Msg, Msgcd)
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            SendErrorMsg(SocketID, oRes.Msg, Msgcd)
        End Try
    End Sub

    ''' <summary>
    ''' On success oRetObject is read as a DataTable. One stClientAmountDetails is sent whose
    ''' Pktcount equals the row count, because the divisor is 1, and whose Remarks holds the Amount
    ''' of row 0. On failure no reply is sent.
    ''' </summary>
    Public Sub clientAmountDetailsRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)

        Dim oData As xHawkEyeStructures.mdlStructures.stClientRemarksRequest
        Dim oRes As ClassLibrary.mdlStructure.FuncResponse
        oRes = New ClassLibrary.mdlStructure.FuncResponse

        Try
            oData = New xHawkEyeStructures.mdlStructures.stClientRemarksRequest()
            oData = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, oData.GetType)

            oRes = g_oBusLogic.clientAmountDetails(oData)
            If oRes.bStatus Then
                Dim dt As New DataTable
                dt = oRes.oRetObject

                Dim oRdata As xHawkEyeStructures.mdlStructures.stClientAmountDetails
                oRdata = New xHawkEyeStructures.mdlStructures.stClientAmountDetails

                oRdata.Pktcount = Math.Ceiling(dt.Rows.Count / 1)
                For i = 0 To dt.Rows.Count - 1
                    Dim k As Integer = i Mod 150
                    oRdata.Remarks = dt.Rows(0).Item("Amount").ToString
                Next
                SendData2Clients(oRdata, MessageCodes.clientAmountDetailsRes, SocketID)
            Else
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' On an exception the client gets an empty stClientAmountDetails under
            ' clientAmountDetailsErr instead of a SendErrorMsg reply.
            SendData2Clients(New xHawkEyeStructures.mdlStructures.stClientAmountDetails, MessageCodes.clientAmountDetailsErr, SocketID)
        End Try
    End Sub

    ''' <summary>
    ''' Only the NAME at every 50th row, and the last row's NAME, reach the client, because each
    ''' send carries the one Name field held at that moment. Example with 120 rows: sends at i = 49
    ''' with Pktcount 2 and at i = 99 with 1, then a final send with 0 that carries row 119.
    ''' </summary>
    Public Sub GetScripNamesRequest(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes)

        Dim oData As xHawkEyeStructures.mdlStructures.stClientRemarksRequest
        Dim oRes As ClassLibrary.mdlStructure.FuncResponse
        oRes = New ClassLibrary.mdlStructure.FuncResponse

        Try
            oData = New xHawkEyeStructures.mdlStructures.stClientRemarksRequest()
            oData = ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, oData.GetType)

            oRes = g_oBusLogic.GetScripNames(oData)
            If oRes.bStatus Then
                Dim dt As New DataTable
                dt = oRes.oRetObject

                Dim oRdata As xHawkEyeStructures.mdlStructures.stGetScripNames
                oRdata = New xHawkEyeStructures.mdlStructures.stGetScripNames

                ' Pktcount starts at Ceiling(rows / 50) and drops by one before each intermediate
                ' send.
                oRdata.Pktcount = Math.Ceiling(dt.Rows.Count / 50)
                For i = 0 To dt.Rows.Count - 1
                    Dim k As Integer = i Mod 100
                    oRdata.Name = dt.Rows(i).Item("NAME").ToString
                    If (i + 1) Mod 50 = 0 Then
                        ' A boundary that falls on the last row is skipped here so that the row
                        ' goes out once, in the final send with Pktcount 0. With 100 rows the
                        ' sends are Pktcount 1 at i = 49, then 0 with row 99.
                        If i = dt.Rows.Count - 1 Then
                        Else
                            oRdata.Pktcount = oRdata.Pktcount - 1
                            SendData2Clients(oRdata, MessageCodes.getScripNamesRes, SocketID)
                        End If
                    End If
                Next
                ' Pktcount 0 marks the end. With no rows this is the only packet, and its Name is
                ' left unset.
                oRdata.Pktcount = 0
                SendData2Clients(oRdata, MessageCodes.getScripNamesRes, SocketID)
            Else
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' As in the other handlers, oRes.Msg is the business layer's message if GetScripNames
            ' returned, otherwise the default of the FuncResponse created at the top.
            SendErrorMsg(SocketID, oRes.Msg, Msgcd)
        End Try
    End Sub


#End Region
End Module
