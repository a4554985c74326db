' Answers two dashboard requests that arrive as raw bytes. The dispatcher routes each one by
' message code to a handler. The handler decodes the bytes into a request structure, asks the
' shared business-logic object for a DataTable and streams its rows back to the requesting socket.
' Rows are packed into a 100-slot array and sent as a series of packets whose Pktcount field
' counts down, ending at zero. An unsuccessful lookup or an exception sends an error message to
' the same socket instead.
Imports System.Net.Sockets
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports ClientServer
Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.mdlStructureSynergy
Module mdlReq_Synergy

    Public g_dtExch As New DataTable

#Region "SynergyDashBoard"

    ''' <summary>
    ''' Returns False only for message codes it does not route. Because the flag starts True, an
    ''' exception caught here is logged and the function still returns True.
    ''' </summary>
    Public Function ProcessBytesResSynDashBoard(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        Dim bSuccess As Boolean = True
        Try
            Select Case Msgcd
                Case MessageCodes.cs_FO_GET_JOBBER_DETAILS
                    ProcessJobberDetails(BytesRes, SocketID, Msgcd)
                Case MessageCodes.cs_FO_GET_SCRIPWISE_MARGIN_JOB_DETAILS
                    ProcessScripWiseMgnJobberDetails(BytesRes, SocketID, Msgcd)
                Case Else
                    bSuccess = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bSuccess
    End Function

    Private Sub ProcessJobberDetails(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim SynDSreq As New SynDataReqStructNew
            SynDSreq = DirectCast(Bytes2Struct(Bytes2Process, SynDSreq.GetType()), SynDataReqStructNew)
            ' The business layer signals success through bStatus and returns the rows boxed in
            ' oRetObject, which is then cast back to a DataTable.
            Dim FuncJobb As FuncResponse = g_oBusLogic.GetJobbersDetails(SynDSreq)
            If (FuncJobb.bStatus = True) Then
                Dim dtJbdata As New DataTable

                dtJbdata = DirectCast(FuncJobb.oRetObject, DataTable)
                Dim st As New stSynJobberDashBoard
                st.stRespData = New stSynJobberDB(99) {}
                ' Pktcount starts at the total number of packets, so 250 rows gives ceiling(2.5) =
                ' 3.
                st.Pktcount = Math.Ceiling(dtJbdata.Rows.Count / 100)
                For i = 0 To dtJbdata.Rows.Count - 1
                    Dim dr As DataRow = dtJbdata.Rows(i)
                    ' Row i goes to slot i Mod 100, so rows 100 to 199 fill slots 0 to 99 of a
                    ' fresh array.
                    Dim iIndex As Integer = i Mod 100
                    With st.stRespData(iIndex)
                        .Branchcode = CStr(dr.Item("BranchCode")).Trim
                        .FamilyCode = CStr(dr.Item("FamilyCode")).Trim
                        .JobberCode = CStr(dr.Item("JobberCode")).Trim
                        .JobberName = CStr(dr.Item("JobberName")).Trim
                        ' Numeric columns are scaled by 100 before sending, so 12.5 is sent as
                        ' 1250.
                        .SpanMgn = CDbl(dr.Item("SpanMgn")) * 100
                        .ExpMgn = CDbl(dr.Item("ExpMgn")) * 100
                        .TenderMgn = CDbl(dr.Item("TenderMgn")) * 100
                        .AddMgn = CDbl(dr.Item("AddMgn")) * 100
                        .SpecialMgn = CDbl(dr.Item("SpecialMgn")) * 100
                        .TotalMgn = CDbl(dr.Item("TotalMgn")) * 100
                        .CashCollateral = CDbl(dr.Item("CashCollateral")) * 100
                        .MarginPerc = CDbl(dr.Item("MarginPerc")) * 100
                        .TotalMTM = CDbl(dr.Item("TotalMTM")) * 100
                        .LedBal = CDbl(dr.Item("LedBal")) * 100
                        .MTMPerc = CDbl(dr.Item("MTMPerc")) * 100
                        .AlertLevel = CStr(dr.Item("AlertLevel")).Trim
                    End With

                    ' A full page is sent after every hundredth row, unless that row is the last
                    ' one; in that case the page is left for the final send. With 250 rows,
                    ' packets go out after rows 99 and 199, carrying Pktcount 2 and 1.
                    If (i + 1) Mod 100 = 0 AndAlso i <> 0 Then
                        If i <> dtJbdata.Rows.Count - 1 Then
                            st.Pktcount -= 1
                            SendData2Clients(st, MessageCodes.cs_FO_GET_JOBBER_DETAILS, iSocketId)
                            ' A fresh array keeps a short final page from carrying older rows in
                            ' slots it never overwrites.
                            st.stRespData = New stSynJobberDB(99) {}
                        End If
                    End If
                Next
                ' The closing packet always carries Pktcount 0. With 200 rows it holds rows 100 to
                ' 199. With 250 rows it holds 50 rows and 50 default slots. With no rows it is
                ' sent empty.
                st.Pktcount = 0
                SendData2Clients(st, MessageCodes.cs_FO_GET_JOBBER_DETAILS, iSocketId)
            Else
                ' A False status is reported to the client as no data, while an exception gets the
                ' separate message in the Catch block.
                SendErrorMsg(iSocketId, "No Data Found For Jobber Details", MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process Jobber Details", MsgCd)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same paging as the jobber handler, but each slot describes a scrip. The scrip name
    ''' goes into JobberName, and only the margin and MTM fields are filled, so the other fields
    ''' keep their defaults.
    ''' </summary>
    Private Sub ProcessScripWiseMgnJobberDetails(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As MessageCodes)
        Try
            Dim SynDSreq As New SynDataReqStructNew
            SynDSreq = DirectCast(Bytes2Struct(Bytes2Process, SynDSreq.GetType()), SynDataReqStructNew)
            Dim FuncJobb As FuncResponse = g_oBusLogic.GetScripwiseMgnJobbersDetails(SynDSreq)
            If (FuncJobb.bStatus = True) Then
                Dim dtJbdata As New DataTable

                dtJbdata = DirectCast(FuncJobb.oRetObject, DataTable)
                Dim st As New stSynJobberDashBoard
                st.stRespData = New stSynJobberDB(99) {}
                st.Pktcount = Math.Ceiling(dtJbdata.Rows.Count / 100)

                For i = 0 To dtJbdata.Rows.Count - 1
                    Dim dr As DataRow = dtJbdata.Rows(i)
                    Dim iIndex As Integer = i Mod 100
                    With st.stRespData(iIndex)
                        .JobberName = CStr(dr.Item("ScripName")).Trim
                        .SpanMgn = CDbl(dr.Item("SpanMgn")) * 100
                        .ExpMgn = CDbl(dr.Item("ExpMgn")) * 100
                        .TenderMgn = CDbl(dr.Item("TenderMgn")) * 100
                        .AddMgn = CDbl(dr.Item("AddMgn")) * 100
                        .SpecialMgn = CDbl(dr.Item("SpecialMgn")) * 100
                        .TotalMgn = CDbl(dr.Item("TotalMgn")) * 100
                        .ScripMgnPerc = CDbl(dr.Item("ScripMgnPerc")) * 100
                        .ScripMTM = CDbl(dr.Item("ScripMTM")) * 100
                    End With

                    If (i + 1) Mod 100 = 0 AndAlso i <> 0 Then
                        If i <> dtJbdata.Rows.Count - 1 Then
                            st.Pktcount -= 1
                            SendData2Clients(st, MessageCodes.cs_FO_GET_SCRIPWISE_MARGIN_JOB_DETAILS, iSocketId)
                            st.stRespData = New stSynJobberDB(99) {}
                        End If
                    End If
                Next
                ' Ends the sequence with Pktcount 0, the same way the jobber handler does.
                st.Pktcount = 0
                SendData2Clients(st, MessageCodes.cs_FO_GET_SCRIPWISE_MARGIN_JOB_DETAILS, iSocketId)
            Else
                SendErrorMsg(iSocketId, "No Data Found For Scrip Wise Margin Job Details", MsgCd)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            SendErrorMsg(iSocketId, "Unable to  Process Scrip Wise Margin Job Details", MsgCd)
        End Try
    End Sub

#End Region

End Module
