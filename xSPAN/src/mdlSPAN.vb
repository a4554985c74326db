Imports System.Data.SqlClient
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.Custom

''' <summary>
''' SPAN margin calculation over the tables in mdlCommon. One calculation (CalcMargins) serves
''' every entry point: the per-segment recalculation the SPAN uploads run (CalcSpanExp with a segment
''' code), the recalculation for the clients of a trade batch (CalcSpanExp with a DataTable), the
''' what-if requests of the client program (CalcSpanExpSingleClient*) and RMS.mdlSPANNEW.CalcSpanExp,
''' which forwards here.
'''
''' Rules and where they come from:
''' 1. Scanning risk: per client and underlying, the loss of each risk-array scenario is summed over
'''    the positions (RA(i) × net quantity, a long unit losing RA(i)); the scanning risk is the worst
'''    scenario, not below 0. The readers store one long unit's scenario values in RAD.RA and put
'''    GetMax(RA) in SPANMgnPerLot (xHawkEyeServer SPAN.vb ReadFuturesInfo/UpdateDt), i.e. one long unit's margin
'''    is its worst scenario.
''' 2. Calendar spread charge: net delta (RAD.Delta × quantity) per expiry; long months are paired
'''    with short months, front months first, and each paired delta unit is charged the dSpread rate
'''    the reader stores for that leg pair (key underlying + leg1 + leg2, either order) or, without
'''    one, the underlying's base rate (xHawkEyeServer SPAN.vb ReadCCDefInfo → ContractDetails.IntraSpreads).
''' 3. Short option minimum: ContractDetails.SOM (somTiers, xHawkEyeServer SPAN.vb ReadCCDefInfo) per unit of
'''    short option quantity.
''' 4. Net option value: RAD.ANOV (premium × cvf, xHawkEyeServer SPAN.vb ReadOptionsInfo) × net quantity; long
'''    options lower the requirement, short options raise it.
'''    SpanMgn = Max(scanning risk + spread charge, SOM) − NOV, not below 0.
''' 5. Exposure margin on futures and short options: contract value × the exposure rate, which is
'''    RAD.NCDEXExpMgn where the exchange margin table gave one per contract (MCX/NCDEX, xHawkEyeServer SpanFile.vb
'''    UpdateExposureMarginMCX*), else RAD.ELMMarginLong/Short by side, else ContractDetails.ExpMgn of
'''    the underlying (NSE/BSE, xHawkEyeServer SpanFile.vb UpdateExposureMargin(BSE)). Currency options use the
'''    RBI reference rate and its OptExpMgn (table RBIRefRate, xHawkEyeServer frmRBIRefRate). AddExpMgn uses
'''    ContractDetails.AddExpMgn the same way.
''' 6. Commodity add-ons (the TendMgn, AddMgn, SpecialMgn columns of the MCX/NCDEX tables, xHawkEyeServer
'''    SpanFile.vb UpdateAllPS03SPANExp): AddMgn = value × AddLong/AddShort by side plus
'''    AddPreExpiryMargin; SpecialMgn = value × SpCashMarginLong/Short by side; TendMgn = value ×
'''    (TenderMgn + DeliveryLongMgn/DeliveryShortMgn by side). The exchange files carry tender and
'''    delivery rates only for contracts in that period, so they apply as loaded.
''' Contract value = |quantity| × price: futures at the last rate when the caller asks for it
''' (LASTRATE setting, xHawkEyeServer SpanFile.vb UpdateAllPS03SPANExp) and at the SPAN settlement price
''' otherwise; options at the underlying price (phyPf).
''' </summary>
Public Module mdlSPAN

    ''' <summary>MCX scrip name (upper case) → underlying, loaded by Underlying2Memory and merged by xHawkEyeServer MDIRiskPert.DelegatesAndMoreMenus.</summary>
    Public g_htScripMaster As New Hashtable

    ''' <summary>The reader's suffix types (xHawkEyeServer SPAN.vb): the key of a contract carries the type of the file it came from.</summary>
    Private ReadOnly m_aTypes() As String = {"SN", "SC", "MC", "TX", "NX", "NG", "BF", "BU", "DG", ""}

    ''' <summary>Margin components of one client and underlying.</summary>
    Private Structure SpanMargins
        Dim SpanMgn As Double
        Dim ExposureMgn As Double
        Dim AddExpMgn As Double
        Dim TendMgn As Double
        Dim AddMgn As Double
        Dim SpecialMgn As Double
    End Structure

    ''' <summary>One position line: net quantity in units (long positive).</summary>
    Private Class clsPosn
        Public Underlying As String
        Public Expiry As String
        Public CP As String
        Public Strike As Single
        Public Qty As Double
        Public LastRate As Double
    End Class

    ''' <summary>The largest scenario value of a risk array; 0 for none (xHawkEyeServer SPAN.vb UpdateDt: SPANMgnPerLot).</summary>
    Public Function GetMax(ByVal a() As Single) As Single
        Dim sngMax As Single = 0
        Try
            If a Is Nothing OrElse a.Length = 0 Then Return 0
            sngMax = a(0)
            For i As Integer = 1 To a.Length - 1
                If a(i) > sngMax Then sngMax = a(i)
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return sngMax
    End Function

#Region "Entry points"
    ''' <summary>
    ''' Recalculates every client's margins of one segment code (F, FTM, FDW, C, M, MTM, E, NTM, X, B,
    ''' BU, DG, NG, BM, ...: xHawkEyeServer SPAN.vb and SpanFile.vb) and, when bUpdateDB, writes them to the
    ''' segment's SPANExposureMgn* table. bLastRate values futures at the last rate.
    ''' </summary>
    Public Sub CalcSpanExp(ByVal sSeg As String, Optional ByVal bUpdateDB As Boolean = True, Optional ByVal bLastRate As Boolean = False, Optional ByVal sClientCode As String = "")
        Try
            Dim dtPosn As DataTable = GetPositions(sSeg, sClientCode)
            If dtPosn Is Nothing Then Exit Sub
            Dim dtMgn As DataTable = CalcMargins(dtPosn, sSeg, bLastRate)
            If bUpdateDB Then
                Dim lstClients As List(Of String) = Nothing
                If sClientCode <> "" Then lstClients = New List(Of String)(New String() {sClientCode})
                SaveMargins(dtMgn, sSeg, lstClients, True, True)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>Recalculates every segment code of a segment (ExchSegment.All: all of them), e.g. the morning SPAN run (xHawkEyeServer MDIRiskPert.FileMenu).</summary>
    Public Sub CalcSpanExp(ByVal bUpdateDB As Boolean, ByVal bLastRate As Boolean, ByVal Seg As ExchSegment)
        Try
            For Each sCode As String In SegCodes(Seg)
                CalcSpanExp(sCode, bUpdateDB, bLastRate)
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Recalculates the margins of the clients found in a batch of trades (column sClientCol; the
    ''' scrip column only names the contracts traded, and a client's margin depends on all of his
    ''' positions, so all of them are taken) and writes them (xHawkEyeServer clsReadTrdFile, clsTrades). The
    ''' flags, as the callers pass them: bSPAN writes SpanMgn, bExposure the exposure columns,
    ''' bLastRate values futures at the last rate, bComm writes the commodity add-on columns, bGuru
    ''' uses the MCX GURU table (MGU), bTM the clearing-member (TM) table, bNSEComm/bBSEComm the NSE/BSE
    ''' commodity table.
    ''' </summary>
    Public Sub CalcSpanExp(ByVal dt As DataTable, ByVal sScripCol As String, ByVal sClientCol As String, ByVal Seg As ExchSegment, _
                           ByVal bSPAN As Boolean, ByVal bExposure As Boolean, ByVal bLastRate As Boolean, ByVal bComm As Boolean, _
                           ByVal bGuru As Boolean, ByVal bTM As Boolean, ByVal bNSEComm As Boolean, ByVal bBSEComm As Boolean)
        Try
            Dim sCode As String
            If bNSEComm Then
                sCode = "NG"
            ElseIf bBSEComm Then
                sCode = "BM"
            ElseIf bGuru Then
                sCode = "MGU"
            Else
                sCode = SegCodes(Seg)(0)
            End If
            If bTM Then sCode = TMCode(sCode)
            CalcForClients(dt, sClientCol, "", sCode, bSPAN, bExposure, bLastRate)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>NCDEX trades (xHawkEyeServer clsReadTrdFile, clsTrades): table SPANExposureMgnNCDEX.</summary>
    Public Sub CalcSpanNCDEX(ByVal dt As DataTable, ByVal sScripCol As String, ByVal sClientCol As String, ByVal bSPAN As Boolean, ByVal bExposure As Boolean)
        CalcForClients(dt, sClientCol, "", "E", bSPAN, bExposure, False)
    End Sub

    ''' <summary>DGCX trades: table SPANExposureMgnDGCX.</summary>
    Public Sub CalcSpanDGCX(ByVal dt As DataTable, ByVal sScripCol As String, ByVal sClientCol As String, ByVal bSPAN As Boolean, ByVal bExposure As Boolean)
        CalcForClients(dt, sClientCol, "", "DG", bSPAN, bExposure, False)
    End Sub

    ''' <summary>IPSTA trades: table SPANExposureMgnIPSTA.</summary>
    Public Sub CalcSpanIPSTA(ByVal dt As DataTable, ByVal sScripCol As String, ByVal sClientCol As String, ByVal bSPAN As Boolean, ByVal bExposure As Boolean)
        CalcForClients(dt, sClientCol, "", "IPSTA", bSPAN, bExposure, False)
    End Sub

    ''' <summary>
    ''' BSE trades (xHawkEyeServer clsReadTrdFile): bFO True for F&amp;O (SPANExposureMgnBSE), False for currency
    ''' (SPANExposureMgnBSECurr). The second client column is read where the first is blank.
    ''' </summary>
    Public Sub CalcSpanExpBSE(ByVal dt As DataTable, ByVal sScripCol As String, ByVal sClientCol As String, ByVal sClientCol2 As String, _
                              ByVal bSPAN As Boolean, ByVal bExposure As Boolean, ByVal bLastRate As Boolean, ByVal bFO As Boolean)
        CalcForClients(dt, sClientCol, sClientCol2, If(bFO, "B", "BU"), bSPAN, bExposure, bLastRate)
    End Sub

    ''' <summary>
    ''' What-if margins of the positions in dt (columns ClientCode, Contract, opttype, expiry,
    ''' strikeprice, qty, LastRate: xHawkEyeServer mdlReq_MarginData) for NSE F&amp;O. Returns one row per client and
    ''' underlying: ClientCode, ScripName, SpanMgn, ExposureMgn, AddExpMgn, TendMgn, AddMgn, SpecialMgn.
    ''' Nothing is written.
    ''' </summary>
    Public Function CalcSpanExpSingleClient(ByVal dt As DataTable, ByVal sScripCol As String, ByVal sClientCol As String, ByVal bSPAN As Boolean, ByVal bExposure As Boolean) As DataTable
        Return CalcMargins(dt, "F", True, sClientCol)
    End Function

    ''' <summary>As CalcSpanExpSingleClient, MCX commodity positions.</summary>
    Public Function CalcSpanExpSingleClientComm(ByVal dt As DataTable, ByVal sScripCol As String, ByVal sClientCol As String, ByVal bSPAN As Boolean, ByVal bExposure As Boolean) As DataTable
        Return CalcMargins(dt, "M", True, sClientCol)
    End Function

    ''' <summary>As CalcSpanExpSingleClient, NCDEX commodity positions.</summary>
    Public Function CalcSpanExpSingleClientNCDEXComm(ByVal dt As DataTable, ByVal sScripCol As String, ByVal sClientCol As String, ByVal bSPAN As Boolean, ByVal bExposure As Boolean) As DataTable
        Return CalcMargins(dt, "E", True, sClientCol)
    End Function

    ''' <summary>As CalcSpanExpSingleClient, currency positions (NSE currency; the request code is passed on by the caller).</summary>
    Public Function CalcSpanExpSingleClientCurr(ByVal dt As DataTable, ByVal sScripCol As String, ByVal sClientCol As String, ByVal bSPAN As Boolean, ByVal bExposure As Boolean, ByVal iMsgCd As Integer) As DataTable
        Return CalcMargins(dt, "C", True, sClientCol)
    End Function

    ''' <summary>
    ''' Loads the MCX scrip names and their underlyings into g_htScripMaster (ScripMasterMCX, the
    ''' query xHawkEyeServer MDIRiskPert.DelegatesAndMoreMenus uses to refresh the same table). Runs on a pool thread at start.
    ''' </summary>
    Public Sub Underlying2Memory(ByVal state As Object)
        Try
            Dim oADO As New ClassLibrary.clsADO
            Dim dt As DataTable = oADO.GetDataTable("SELECT name,underlying From Scripmastermcx with(nolock) where exchtype='M'", g_sSpanConnStr)
            If dt Is Nothing Then Exit Sub
            SyncLock g_htScripMaster.SyncRoot
                For Each dr As DataRow In dt.Rows
                    Dim sName As String = dr("Name").ToString.ToUpper
                    If sName <> "" AndAlso dr("underlying").ToString <> "" Then g_htScripMaster(sName) = dr("underlying").ToString.ToUpper
                Next
            End SyncLock
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region

#Region "Segments, tables, positions"
    ''' <summary>Segment codes of a segment; the first is the segment's own table.</summary>
    Private Function SegCodes(ByVal Seg As ExchSegment) As String()
        Select Case Seg
            Case ExchSegment.NSEFO : Return New String() {"F"}
            Case ExchSegment.NSECurr : Return New String() {"C"}
            Case ExchSegment.MCXComm : Return New String() {"M"}
            Case ExchSegment.MCXCurr, ExchSegment.MCXSXFNO : Return New String() {"X"}
            Case ExchSegment.NCDEXComm : Return New String() {"E"}
            Case ExchSegment.BSEFO : Return New String() {"B"}
            Case ExchSegment.BSECURR : Return New String() {"BU"}
            Case ExchSegment.DGCEX : Return New String() {"DG"}
            Case ExchSegment.NSEComm : Return New String() {"NG"}
            Case ExchSegment.BSEComm : Return New String() {"BM"}
            Case ExchSegment.IPSTA : Return New String() {"IPSTA"}
            Case ExchSegment.All, ExchSegment.AllFNO
                Return New String() {"F", "C", "M", "X", "E", "B", "BU", "DG", "NG"}
            Case ExchSegment.AllComm : Return New String() {"M", "E", "NG", "BM"}
            Case ExchSegment.AllCurr : Return New String() {"C", "X", "BU"}
            Case Else : Return New String() {"F"}
        End Select
    End Function

    ''' <summary>The clearing-member code of a segment code (xHawkEyeServer SPAN.vb: F→FTM, C→CTM, M→MTM, X→XTM, E→NTM, BU→TBU).</summary>
    Private Function TMCode(ByVal sCode As String) As String
        Select Case sCode
            Case "E" : Return "NTM"
            Case "BU" : Return "TBU"
            Case Else : Return sCode & "TM"
        End Select
    End Function

    ''' <summary>The margin table of a segment code (xHawkEyeServer SPAN.vb ReadSpanFile, SpanFile.vb UpdateAllPS03SPANExp).</summary>
    Private Function MarginTable(ByVal sCode As String) As String
        Select Case sCode.ToUpper
            Case "F" : Return "SPANExposureMgn"
            Case "FTM" : Return "SPANExposureMgnTM"
            Case "FDW" : Return "SPANExposureMgnDW"
            Case "C" : Return "SPANExposureMgnRest"
            Case "CTM" : Return "SPANExposureMgnRestTM"
            Case "CDW" : Return "SPANExposureMgnRestDW"
            Case "M" : Return "SPANExposureMgnMCX"
            Case "MTM" : Return "SPANExposureMgnMCXTM"
            Case "MDW" : Return "SPANExposureMgnMCXDW"
            Case "MGU" : Return "SPANExposureMgnMCXGU"
            Case "MECO" : Return "SPANExposureMgnMCXECO"
            Case "X" : Return "SPANExposureMgnMCXCurr"
            Case "XTM" : Return "SPANExposureMgnMCXCurrTM"
            Case "XDW" : Return "SPANExposureMgnMCXCurrDW"
            Case "E" : Return "SPANExposureMgnNCDEX"
            Case "NTM" : Return "SPANExposureMgnNCDEXTM"
            Case "NDW" : Return "SPANExposureMgnNCDEXDW"
            Case "B" : Return "SPANExposureMgnBSE"
            Case "BU" : Return "SPANExposureMgnBSECurr"
            Case "TBU" : Return "SPANExposureMgnBSECurrTM"
            Case "DG" : Return "SPANExposureMgnDGCX"
            Case "IPSTA" : Return "SPANExposureMgnIPSTA"
            Case "NG", "BM" : Return "SPANExposureMgnNew"
            Case Else : Return "SPANExposureMgn"
        End Select
    End Function

    ''' <summary>The reader's file type of a segment code, tried first when looking up risk arrays.</summary>
    Private Function SpanType(ByVal sCode As String) As String
        Select Case sCode.ToUpper
            Case "F", "FTM", "FDW" : Return "SN"
            Case "C", "CTM", "CDW" : Return "SC"
            Case "M", "MTM", "MDW", "MGU", "MECO" : Return "MC"
            Case "X", "XTM", "XDW" : Return "TX"
            Case "E", "NTM", "NDW" : Return "NX"
            Case "B" : Return "BF"
            Case "BU", "TBU" : Return "BU"
            Case "DG" : Return "DG"
            Case "NG" : Return "NG"
            Case Else : Return ""
        End Select
    End Function

    Private Function IsCommCode(ByVal sCode As String) As Boolean
        Return MarginTable(sCode).StartsWith("SPANExposureMgnMCX") AndAlso Not MarginTable(sCode).StartsWith("SPANExposureMgnMCXCurr") _
            OrElse MarginTable(sCode).StartsWith("SPANExposureMgnNCDEX") OrElse MarginTable(sCode) = "SPANExposureMgnNew"
    End Function

    Private Function IsCurrCode(ByVal sCode As String) As Boolean
        Dim sType As String = SpanType(sCode)
        Return sType = "SC" OrElse sType = "TX" OrElse sType = "BU"
    End Function

    ''' <summary>
    ''' Net positions of a segment code, of one client or (sClientCode "") of all, in the columns
    ''' CalcSpanExpSingleClient takes. They come from the margin-calculation procedures the data layer
    ''' already calls per client for the what-if screens (xHawkEyeDataLayer mdlCommon g_SP_PROC_GetActualMarginCalc*,
    ''' parameter @ClientCode); segments without one follow the same naming.
    ''' </summary>
    Private Function GetPositions(ByVal sCode As String, ByVal sClientCode As String) As DataTable
        Dim sProc As String
        Select Case SpanType(sCode)
            Case "SN" : sProc = "PROC_GetActualMarginCalc"
            Case "MC" : sProc = "PROC_GetActualMarginCalcMCXComm"
            Case "SC" : sProc = "PROC_GetActualMarginCalcNSECurr"
            Case "NX" : sProc = "PROC_GetActualMarginCalcNCDEXComm"
            Case "TX" : sProc = "PROC_GetActualMarginCalcMCXCurr"
            Case "BF" : sProc = "PROC_GetActualMarginCalcBSEFO"
            Case "BU" : sProc = "PROC_GetActualMarginCalcBSECurr"
            Case "DG" : sProc = "PROC_GetActualMarginCalcDGCX"
            Case "NG" : sProc = "PROC_GetActualMarginCalcNSEComm"
            Case Else : sProc = "PROC_GetActualMarginCalc" & sCode
        End Select
        Dim oADO As New ClassLibrary.clsADO
        oADO.BuildNewSQLCommand(sProc)
        oADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientCode, ParameterDirection.Input)
        Return oADO.GetDataTableFromSP(g_sSpanConnStr)
    End Function

    Private Sub CalcForClients(ByVal dt As DataTable, ByVal sClientCol As String, ByVal sClientCol2 As String, ByVal sCode As String, ByVal bSPAN As Boolean, ByVal bExposure As Boolean, ByVal bLastRate As Boolean)
        Try
            If dt Is Nothing Then Exit Sub
            Dim lstClients As New List(Of String)
            For Each dr As DataRow In dt.Rows
                Dim sClient As String = dr(sClientCol).ToString.Trim
                If sClient = "" AndAlso sClientCol2 <> "" Then sClient = dr(sClientCol2).ToString.Trim
                If sClient <> "" AndAlso Not lstClients.Contains(sClient) Then lstClients.Add(sClient)
            Next
            Dim dtAll As DataTable = Nothing
            For Each sClient As String In lstClients
                Dim dtPosn As DataTable = GetPositions(sCode, sClient)
                If dtPosn Is Nothing Then Continue For
                If dtAll Is Nothing Then dtAll = dtPosn.Clone
                For Each dr As DataRow In dtPosn.Rows
                    dtAll.ImportRow(dr)
                Next
            Next
            If lstClients.Count = 0 Then Exit Sub
            If dtAll Is Nothing Then dtAll = New DataTable
            SaveMargins(CalcMargins(dtAll, sCode, bLastRate), sCode, lstClients, bSPAN, bExposure)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes margins per client and underlying: the clients' existing rows are first set to 0 (a
    ''' position closed since the last run needs no margin), then each row is updated or, when new,
    ''' inserted. Init* columns are left alone; the callers fill them afterwards.
    ''' lstClients Nothing = the whole table.
    ''' </summary>
    Private Sub SaveMargins(ByVal dtMgn As DataTable, ByVal sCode As String, ByVal lstClients As List(Of String), ByVal bSPAN As Boolean, ByVal bExposure As Boolean)
        Dim sTbl As String = MarginTable(sCode)
        Dim lstCols As New List(Of String)
        If bSPAN Then lstCols.Add("SpanMgn")
        If bExposure Then
            lstCols.Add("ExposureMgn")
            If sTbl = "SPANExposureMgn" Then lstCols.Add("AddExpMgn")
            If IsCommCode(sCode) Then lstCols.AddRange(New String() {"TendMgn", "AddMgn", "SpecialMgn"})
        End If
        If lstCols.Count = 0 Then Exit Sub
        Dim sZero As String = String.Join(",", lstCols.ConvertAll(Function(s) s & "=0").ToArray)
        Dim sSet As String = String.Join(",", lstCols.ConvertAll(Function(s) s & "=@" & s).ToArray)
        Using oConn As New SqlConnection(g_sSpanConnStr)
            oConn.Open()
            If lstClients Is Nothing Then
                Using oCmd As New SqlCommand("UPDATE " & sTbl & " SET " & sZero, oConn)
                    oCmd.ExecuteNonQuery()
                End Using
            Else
                For Each sClient As String In lstClients
                    Using oCmd As New SqlCommand("UPDATE " & sTbl & " SET " & sZero & " WHERE ClientCode=@ClientCode", oConn)
                        oCmd.Parameters.AddWithValue("@ClientCode", sClient)
                        oCmd.ExecuteNonQuery()
                    End Using
                Next
            End If
            For Each dr As DataRow In dtMgn.Rows
                Dim iRows As Integer
                Using oCmd As New SqlCommand("UPDATE " & sTbl & " SET " & sSet & " WHERE ClientCode=@ClientCode AND ScripName=@ScripName", oConn)
                    AddMarginParams(oCmd, dr, lstCols)
                    iRows = oCmd.ExecuteNonQuery()
                End Using
                If iRows = 0 Then
                    Using oCmd As New SqlCommand("INSERT INTO " & sTbl & " (ClientCode,ScripName," & String.Join(",", lstCols.ToArray) & ") VALUES (@ClientCode,@ScripName," & _
                                                 String.Join(",", lstCols.ConvertAll(Function(s) "@" & s).ToArray) & ")", oConn)
                        AddMarginParams(oCmd, dr, lstCols)
                        oCmd.ExecuteNonQuery()
                    End Using
                End If
            Next
        End Using
    End Sub

    Private Sub AddMarginParams(ByVal oCmd As SqlCommand, ByVal dr As DataRow, ByVal lstCols As List(Of String))
        oCmd.Parameters.AddWithValue("@ClientCode", dr("ClientCode").ToString)
        oCmd.Parameters.AddWithValue("@ScripName", dr("ScripName").ToString)
        For Each sCol As String In lstCols
            oCmd.Parameters.AddWithValue("@" & sCol, Math.Round(CDbl(dr(sCol)), 2))
        Next
    End Sub
#End Region

#Region "Calculation"
    ''' <summary>
    ''' Margins of the positions in dtPosn (ClientCode, Contract, opttype, expiry, strikeprice, qty,
    ''' LastRate; Underlying optional) per client and underlying.
    ''' </summary>
    Private Function CalcMargins(ByVal dtPosn As DataTable, ByVal sCode As String, ByVal bLastRate As Boolean, Optional ByVal sClientCol As String = "ClientCode") As DataTable
        Dim dtRes As New DataTable
        dtRes.Columns.Add("ClientCode", GetType(String))
        dtRes.Columns.Add("ScripName", GetType(String))
        For Each sCol As String In New String() {"SpanMgn", "ExposureMgn", "AddExpMgn", "TendMgn", "AddMgn", "SpecialMgn"}
            dtRes.Columns.Add(sCol, GetType(Double))
        Next
        Try
            If dtPosn Is Nothing OrElse dtPosn.Rows.Count = 0 Then Return dtRes
            If Not dtPosn.Columns.Contains(sClientCol) Then sClientCol = "ClientCode"
            ' Group the lines by client, then by underlying, in the order met.
            Dim oGroups As New Dictionary(Of String, Dictionary(Of String, List(Of clsPosn)))
            Dim lstOrder As New List(Of String)
            For Each dr As DataRow In dtPosn.Rows
                Dim oPosn As clsPosn = ReadPosn(dr)
                If oPosn Is Nothing OrElse oPosn.Qty = 0 Then Continue For
                Dim sClient As String = dr(sClientCol).ToString.Trim
                If Not oGroups.ContainsKey(sClient) Then
                    oGroups.Add(sClient, New Dictionary(Of String, List(Of clsPosn)))
                    lstOrder.Add(sClient)
                End If
                If Not oGroups(sClient).ContainsKey(oPosn.Underlying) Then oGroups(sClient).Add(oPosn.Underlying, New List(Of clsPosn))
                oGroups(sClient)(oPosn.Underlying).Add(oPosn)
            Next
            For Each sClient As String In lstOrder
                For Each oKV As KeyValuePair(Of String, List(Of clsPosn)) In oGroups(sClient)
                    Dim stMgn As SpanMargins = CalcUnderlying(oKV.Key, oKV.Value, sCode, bLastRate)
                    dtRes.Rows.Add(sClient, oKV.Key, stMgn.SpanMgn, stMgn.ExposureMgn, stMgn.AddExpMgn, stMgn.TendMgn, stMgn.AddMgn, stMgn.SpecialMgn)
                Next
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return dtRes
    End Function

    Private Function ReadPosn(ByVal dr As DataRow) As clsPosn
        Dim oPosn As New clsPosn
        Dim dt As DataTable = dr.Table
        oPosn.Underlying = dr("Contract").ToString.Trim.ToUpper
        ' A commodity scrip name is priced under its underlying (xHawkEyeServer MDIRiskPert.DelegatesAndMoreMenus g_htScripMaster).
        If Not g_htContractDetails.ContainsKey(oPosn.Underlying) Then
            If dt.Columns.Contains("Underlying") AndAlso dr("Underlying").ToString.Trim <> "" Then
                oPosn.Underlying = dr("Underlying").ToString.Trim.ToUpper
            ElseIf g_htScripMaster.ContainsKey(oPosn.Underlying) Then
                oPosn.Underlying = g_htScripMaster(oPosn.Underlying).ToString
            End If
        End If
        If TypeOf dr("expiry") Is Date Then
            oPosn.Expiry = CDate(dr("expiry")).ToString("yyyyMMdd")
        Else
            oPosn.Expiry = dr("expiry").ToString.Trim
        End If
        Dim sOpt As String = If(dt.Columns.Contains("opttype"), dr("opttype").ToString.Trim.ToUpper, "")
        If sOpt = "C" OrElse sOpt.EndsWith("CE") OrElse sOpt.EndsWith("CA") Then
            oPosn.CP = "C"
        ElseIf sOpt = "P" OrElse sOpt.EndsWith("PE") OrElse sOpt.EndsWith("PA") Then
            oPosn.CP = "P"
        Else
            oPosn.CP = ""
        End If
        If dt.Columns.Contains("strikeprice") Then oPosn.Strike = CSng(Conv2Dbl(dr("strikeprice")))
        oPosn.Qty = Conv2Dbl(dr("qty"))
        If dt.Columns.Contains("LastRate") Then oPosn.LastRate = Conv2Dbl(dr("LastRate"))
        Return oPosn
    End Function

    Private Function CalcUnderlying(ByVal sUnderlying As String, ByVal lstPosn As List(Of clsPosn), ByVal sCode As String, ByVal bLastRate As Boolean) As SpanMargins
        Dim stMgn As New SpanMargins
        Dim stCD As ContractDetails = GetContract(sUnderlying)
        Dim aLoss(-1) As Double
        Dim htDelta As New SortedDictionary(Of String, Double)
        Dim dNOV As Double = 0
        Dim dShortOpt As Double = 0
        For Each oPosn As clsPosn In lstPosn
            Dim stRAD As RAD
            Dim sExpiry As String = ResolveExpiry(stCD, oPosn.Expiry)
            If Not FindRAD(sUnderlying, sExpiry, oPosn, sCode, stRAD) Then
                ErrorLog("SPAN: no risk array for " & sUnderlying & " " & oPosn.Expiry & " " & oPosn.CP & " " & oPosn.Strike)
                Continue For
            End If
            ' Rule 1: scenario losses of the portfolio.
            If stRAD.RA IsNot Nothing Then
                If stRAD.RA.Length > aLoss.Length Then ReDim Preserve aLoss(stRAD.RA.Length - 1)
                For i As Integer = 0 To stRAD.RA.Length - 1
                    aLoss(i) += stRAD.RA(i) * oPosn.Qty
                Next
            End If
            ' Rule 2: net delta per expiry.
            If htDelta.ContainsKey(sExpiry) Then
                htDelta(sExpiry) += stRAD.Delta * oPosn.Qty
            Else
                htDelta.Add(sExpiry, stRAD.Delta * oPosn.Qty)
            End If
            Dim bLong As Boolean = oPosn.Qty > 0
            Dim dPrice As Double
            If oPosn.CP <> "" Then
                ' Rules 3 and 4.
                dNOV += stRAD.ANOV * oPosn.Qty
                If Not bLong Then dShortOpt += -oPosn.Qty
                ' Rule 5: long options carry no exposure margin.
                If bLong Then Continue For
                dPrice = stCD.Price
            Else
                dPrice = If(bLastRate AndAlso oPosn.LastRate > 0, oPosn.LastRate, stRAD.Price)
                If dPrice = 0 Then dPrice = oPosn.LastRate
                If dPrice = 0 Then dPrice = stCD.Price
            End If
            Dim dExpRate As Double = If(stRAD.NCDEXExpMgn > 0, stRAD.NCDEXExpMgn, If(bLong, stRAD.ELMMarginLong, stRAD.ELMMarginShort))
            If dExpRate = 0 Then dExpRate = stCD.ExpMgn
            If oPosn.CP <> "" AndAlso IsCurrCode(sCode) AndAlso g_htRBIRefRate.ContainsKey(sUnderlying) Then
                Dim stRBI As RBIRefRate = g_htRBIRefRate(sUnderlying)
                dPrice = stRBI.RefRate
                dExpRate = stRBI.OptExpMgn / 100
            End If
            Dim dValue As Double = Math.Abs(oPosn.Qty) * dPrice
            stMgn.ExposureMgn += dValue * dExpRate
            stMgn.AddExpMgn += dValue * stCD.AddExpMgn
            ' Rule 6.
            stMgn.AddMgn += dValue * (If(bLong, stRAD.AddLong, stRAD.AddShort) + stRAD.AddPreExpiryMargin)
            stMgn.SpecialMgn += dValue * If(bLong, stRAD.SpCashMarginLong, stRAD.SpCashMarginShort)
            stMgn.TendMgn += dValue * (stRAD.TenderMgn + If(bLong, stRAD.DeliveryLongMgn, stRAD.DeliveryShortMgn))
        Next
        Dim dScan As Double = 0
        For i As Integer = 0 To aLoss.Length - 1
            If aLoss(i) > dScan Then dScan = aLoss(i)
        Next
        Dim dSpread As Double = SpreadCharge(sUnderlying, stCD, htDelta)
        Dim dSOM As Double = stCD.SOM * dShortOpt
        stMgn.SpanMgn = Math.Max(Math.Max(dScan + dSpread, dSOM) - dNOV, 0)
        Return stMgn
    End Function

    ''' <summary>Rule 2: pairs long-delta months with short-delta months, front months first.</summary>
    Private Function SpreadCharge(ByVal sUnderlying As String, ByVal stCD As ContractDetails, ByVal htDelta As SortedDictionary(Of String, Double)) As Double
        Dim lstLong As New List(Of KeyValuePair(Of String, Double))
        Dim lstShort As New List(Of KeyValuePair(Of String, Double))
        For Each oKV As KeyValuePair(Of String, Double) In htDelta
            If oKV.Value > 0 Then lstLong.Add(oKV)
            If oKV.Value < 0 Then lstShort.Add(New KeyValuePair(Of String, Double)(oKV.Key, -oKV.Value))
        Next
        Dim dCharge As Double = 0
        Dim iShort As Integer = 0
        Dim dShortLeft As Double = If(lstShort.Count > 0, lstShort(0).Value, 0)
        For Each oLong As KeyValuePair(Of String, Double) In lstLong
            Dim dLongLeft As Double = oLong.Value
            While dLongLeft > 0 AndAlso iShort < lstShort.Count
                Dim dPair As Double = Math.Min(dLongLeft, dShortLeft)
                dCharge += dPair * SpreadRate(sUnderlying, stCD, oLong.Key, lstShort(iShort).Key)
                dLongLeft -= dPair
                dShortLeft -= dPair
                If dShortLeft <= 0 Then
                    iShort += 1
                    If iShort < lstShort.Count Then dShortLeft = lstShort(iShort).Value
                End If
            End While
        Next
        Return dCharge
    End Function

    Private Function SpreadRate(ByVal sUnderlying As String, ByVal stCD As ContractDetails, ByVal sExp1 As String, ByVal sExp2 As String) As Double
        Dim sKey As String = sUnderlying & sExp1 & sExp2
        If g_htContractDetails.ContainsKey(sKey) Then
            Dim stLeg As ContractDetails = g_htContractDetails(sKey)
            If stLeg.IntraSpreads <> 0 Then Return stLeg.IntraSpreads
        End If
        Return stCD.IntraSpreads
    End Function

    Private Function GetContract(ByVal sUnderlying As String) As ContractDetails
        If g_htContractDetails.ContainsKey(sUnderlying) Then Return CType(g_htContractDetails(sUnderlying), ContractDetails)
        Return New ContractDetails
    End Function

    ''' <summary>A year-month expiry (yyyyMM) takes the listed expiry of that month.</summary>
    Private Function ResolveExpiry(ByVal stCD As ContractDetails, ByVal sExpiry As String) As String
        If stCD.Expiries IsNot Nothing AndAlso Array.IndexOf(stCD.Expiries, sExpiry) = -1 Then
            For Each sExp As String In stCD.Expiries
                If sExp IsNot Nothing AndAlso sExpiry <> "" AndAlso sExp.StartsWith(sExpiry) Then Return sExp
            Next
        End If
        Return sExpiry
    End Function

    ''' <summary>
    ''' The risk array of a position under the keys the readers build (xHawkEyeServer SPAN.vb ReadFuturesInfo,
    ''' ReadOptionsInfo; SPANNEW.vb): futures U+E+"F0", U+E+type+"0", U+E+type+"F0", U+E+"B0",
    ''' U+Left(E,8)+"BUF0"; options U+E+type+CP+strike("#0.00"), U+E+CP+strike, U+E+"BU"+CP+strike,
    ''' U+E+CP+strike("#.00"). The segment's own type is tried first.
    ''' </summary>
    Private Function FindRAD(ByVal sU As String, ByVal sE As String, ByVal oPosn As clsPosn, ByVal sCode As String, ByRef stRAD As RAD) As Boolean
        Dim lstTypes As New List(Of String)
        lstTypes.Add(SpanType(sCode))
        For Each sType As String In m_aTypes
            If Not lstTypes.Contains(sType) Then lstTypes.Add(sType)
        Next
        Dim lstKeys As New List(Of String)
        If oPosn.CP = "" Then
            lstKeys.Add(sU & sE & "F0")
            For Each sType As String In lstTypes
                If sType <> "" Then
                    lstKeys.Add(sU & sE & sType & "0")
                    lstKeys.Add(sU & sE & sType & "F0")
                End If
            Next
            lstKeys.Add(sU & sE & "B0")
            lstKeys.Add(sU & Left(sE, 8) & "BUF0")
        Else
            Dim sCP As String = oPosn.CP
            For Each sType As String In lstTypes
                If sType <> "" Then lstKeys.Add(sU & sE & sType & sCP & oPosn.Strike.ToString("#0.00"))
            Next
            lstKeys.Add(sU & sE & sCP & oPosn.Strike.ToString)
            lstKeys.Add(sU & sE & "BU" & sCP & oPosn.Strike.ToString)
            lstKeys.Add(sU & sE & sCP & oPosn.Strike.ToString("#.00"))
        End If
        For Each sKey As String In lstKeys
            If g_htRiskArrays.ContainsKey(sKey) Then
                stRAD = CType(g_htRiskArrays(sKey), RAD)
                Return True
            End If
        Next
        Return False
    End Function
#End Region
End Module
