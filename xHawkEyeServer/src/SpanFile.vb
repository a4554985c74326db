' Loads exchange margin data into the server's shared in-memory tables and into the database.
' ReadSpanMaster parses a tagged SPAN file with regular expressions and bulk-copies one row per
' futPf block, then calls a stored procedure with the file name. The UpdateExposureMargin
' functions read margin tables, scale each margin column by 100 and upsert the results into
' g_htContractDetails or g_htRiskArrays, keyed by scrip name, or by scrip name, expiry and a
' segment suffix. The Update*SPANExp functions need g_htRiskArrays filled first. They run
' CalcSpanExp for a segment, then copy the freshly computed margins into the Init* columns of that
' segment's table.
Imports System.IO
Imports System.Text.RegularExpressions
Imports ClassLibrary.mdlCommon
Imports xSPAN.mdlCommon
Imports xSPAN.mdlSPAN
Module SpanFile
    Private Const cSymbol As String = "SYMBOL"
    ''' <summary>
    ''' Serves both as a column name of the staging DataTable and as the destination table name
    ''' passed to BulkCopy.
    ''' </summary>
    Private Const cSPANRate As String = "SPAN"
    Private Const cClsPrice As String = "CLOSINGPRICE"
    Private Const cSPANPerc As String = "SpanPercent"

    ''' <summary>
    ''' Builds an in-memory table with one row per futPf block and pushes it to the database in one
    ''' bulk copy. Nothing is written unless every block parses, because BulkCopy runs only after
    ''' the loop finishes.
    ''' </summary>
    Public Sub ReadSpanMaster(ByVal sFullPath As String, ByVal frmScripMast As frmScripMastImport)
        Try
            Dim objMaster As New ClassLibrary.clsADO
            Dim dtSpanX As New DataTable
            Dim sFilePaths() As String
            Dim drPSpan As DataRow
            ' Splits the path on backslashes so that its last element, the bare file name, can be
            ' passed to the stored procedure. For example, "D:\In\file1.xml" gives "file1.xml". A
            ' path without backslashes yields the whole string.
            sFilePaths = Split(sFullPath, "\")
            dtSpanX.Columns.Add(cSymbol)
            dtSpanX.Columns.Add(cClsPrice, GetType(Double))
            dtSpanX.Columns.Add(cSPANRate, GetType(Double))
            dtSpanX.Columns.Add(cSPANPerc, GetType(Double))
            ' FileShare.ReadWrite lets the file be read even while another process still has it
            ' open for writing.
            Dim objStreamS As New FileStream(sFullPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim content As String
            ' Disposing the StreamReader also closes the underlying FileStream, so no separate
            ' Close is needed for objStreamS.
            Using objSWS As New StreamReader(objStreamS)
                content = objSWS.ReadToEnd()
            End Using
            ' In each pattern, [^>]* lets the opening tag carry attributes. The lazy (.*?) stops
            ' at the first matching closing tag, so consecutive futPf blocks are captured as
            ' separate matches rather than as one long span.
            Dim futPfPattern As String = "<futPf[^>]*>(.*?)</futPf>"
            Dim pfCodePattern As String = "<pfCode[^>]*>(.*?)</pfCode>"
            Dim ClsPricePattern As String = "<priceScan[^>]*>(.*?)</priceScan>"
            ' Matches any <p> element inside the block. Only the first match is used further down.
            Dim rateScanPattern As String = "<p>(.*?)</p>"

            ' Singleline lets "." cross line breaks, so a futPf block spread over several lines is
            ' still captured whole. IgnoreCase accepts any tag casing.
            Dim futPfMatches As MatchCollection = Regex.Matches(content, futPfPattern, RegexOptions.IgnoreCase Or RegexOptions.Multiline Or RegexOptions.Singleline)
            For Each matc As Match In futPfMatches
                ' The three inner searches run on the text of the current block only, so each
                ' row's symbol, price and rate come from the same futPf block.
                Dim pfCodeMatches As MatchCollection = Regex.Matches(matc.Value, pfCodePattern, RegexOptions.IgnoreCase Or RegexOptions.Multiline Or RegexOptions.Singleline)
                Dim ClsPriceMatches As MatchCollection = Regex.Matches(matc.Value, ClsPricePattern, RegexOptions.IgnoreCase Or RegexOptions.Multiline Or RegexOptions.Singleline)
                Dim matcRate As MatchCollection = Regex.Matches(matc.Value, rateScanPattern, RegexOptions.IgnoreCase Or RegexOptions.Multiline Or RegexOptions.Singleline)
                ' A new row is created per block. It is added only after all its fields are set.
                drPSpan = dtSpanX.NewRow
                ' Only the first pfCode, priceScan and <p> of each block are used. If a block
                ' lacks any of them, indexing (0) throws, control jumps to the Catch, and the
                ' whole file is skipped. The tags are stripped by literal text replacement to
                ' leave the inner value.
                Dim pfCode As String = pfCodeMatches(0).Value.Replace("<pfCode>", "").Replace("</pfCode>", "")
                ' The string-to-Double conversion here is implicit. Non-numeric text throws and
                ' aborts the import in the same way as a missing element.
                Dim ClsPrice As Double = ClsPriceMatches(0).Value.Replace("<priceScan>", "").Replace("</priceScan>", "")
                Dim rate As Double = matcRate(0).Value.Replace("<p>", "").Replace("</p>", "")
                drPSpan.Item(cSymbol) = pfCode
                ' The priceScan value is stored in the SPAN column and the first <p> value in the
                ' CLOSINGPRICE column.
                drPSpan.Item(cSPANRate) = ClsPrice
                drPSpan.Item(cClsPrice) = rate
                ' Computes the priceScan value as a percentage of the <p> value, rounded to 4
                ' places. For example, 300 / 1500 * 100 = 20. A <p> value of 0 gives Infinity, or
                ' NaN when both are 0, because this is Double division.
                drPSpan.Item(cSPANPerc) = Math.Round(ClsPrice / rate * 100, 4)
                dtSpanX.Rows.Add(drPSpan)
                ' Reports progress to the import form once per parsed block.
                frmScripMast.UpdateStatus(pfCode.ToString)
            Next
            dtSpanX.AcceptChanges()
            ' Copies the staged rows into the table named by cSPANRate, then runs
            ' Proc_SPANImportNew. The procedure runs second, so it sees the rows just copied.
            Call objMaster.BulkCopy(dtSpanX, cSPANRate, g_sConnStr, 300, 500)
            Call objMaster.BuildNewSQLCommand("Proc_SPANImportNew")
            ' The file name from the split above is the only parameter passed to the procedure.
            Call objMaster.AddParameterToSQLCommand(SqlDbType.VarChar, "@FName", sFilePaths(sFilePaths.GetUpperBound(0)).ToString, ParameterDirection.Input)
            Call objMaster.ExecuteStoredProcedure(g_sConnStr)
        Catch ex As Exception
            ' Errors are logged and not rethrown, so the caller gets no signal that the import
            ' failed.
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Upserts exposure and additional exposure margins into g_htContractDetails, keyed by
    ''' ScripName exactly as returned, without trimming. Returns True after the loop. It returns
    ''' False, the default, when the DAL returns Nothing or an exception is logged.
    ''' </summary>
    Public Function UpdateExposureMargin() As Boolean
        Try
            Dim dtExpMgn As DataTable
            dtExpMgn = g_oDAL.getExpMgn()
            If Not dtExpMgn Is Nothing Then
                For Each dWRt As DataRow In dtExpMgn.Rows
                    ' If ScripName appears in more than one row, the first occurrence adds the key
                    ' and later ones take this branch, so the last row wins.
                    If g_htContractDetails.ContainsKey(dWRt.Item("ScripName").ToString) Then
                        Dim sContract As ContractDetails = g_htContractDetails(dWRt.Item("ScripName").ToString)
                        ' Both margin columns are passed through Divide with 100 before being
                        ' stored.
                        sContract.ExpMgn = Divide(dWRt.Item("exposuremgn"), 100)
                        sContract.AddExpMgn = Divide(dWRt.Item("AddExpMgn"), 100)
                        ' The modified entry is assigned back so the table holds the new values
                        ' whether the lookup gives a copy or a reference.
                        g_htContractDetails(dWRt.Item("ScripName").ToString) = sContract
                    Else
                        Dim sContract As New ContractDetails
                        sContract.ExpMgn = Divide(dWRt.Item("exposuremgn"), 100)
                        sContract.AddExpMgn = Divide(dWRt.Item("AddExpMgn"), 100)
                        ' Add is reached only when the key is absent, so it cannot hit a
                        ' duplicate-key error from this loop.
                        g_htContractDetails.Add(dWRt.Item("ScripName").ToString, sContract)
                    End If
                Next
                Return True
            Else
                dtExpMgn = Nothing
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Same upsert as UpdateExposureMargin but from the BSE margin source. Only ExpMgn is set, so
    ''' an existing contract keeps whatever AddExpMgn it already had.
    ''' </summary>
    Public Function UpdateExposureMarginBSE() As Boolean
        Try
            Dim dtExpMgn As DataTable
            dtExpMgn = g_oDAL.getExpMgnBSE
            If Not dtExpMgn Is Nothing Then
                For Each dWRt As DataRow In dtExpMgn.Rows
                    If g_htContractDetails.ContainsKey(dWRt.Item("ScripName").ToString) Then
                        Dim sContract As ContractDetails = g_htContractDetails(dWRt.Item("ScripName").ToString)
                        sContract.ExpMgn = Divide(dWRt.Item("exposuremgn"), 100)
                        g_htContractDetails(dWRt.Item("ScripName").ToString) = sContract
                    Else
                        Dim sContract As New ContractDetails
                        sContract.ExpMgn = Divide(dWRt.Item("exposuremgn"), 100)
                        g_htContractDetails.Add(dWRt.Item("ScripName").ToString, sContract)
                    End If
                Next
                Return True
            Else
                dtExpMgn = Nothing
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Upserts exposure margin from ExposureMarginNSECurr into g_htContractDetails. Unlike the two
    ''' functions above, it trims ScripName before every lookup, write and Add, so padded names map
    ''' onto the same keys.
    ''' </summary>
    Public Function UpdateExposureMarginNSECurr() As Boolean
        Try
            Dim dtExpMgn As DataTable
            Dim objADO As New ClassLibrary.clsADO
            ' NOLOCK reads without taking shared locks, so the load does not wait on concurrent
            ' writers.
            Dim stradoView As String = "SELECT ScripName, ExposureMgn FROM ExposureMarginNSECurr WITH (NOLOCK) "
            dtExpMgn = objADO.GetDataTable(stradoView, g_sConnStr)
            If Not dtExpMgn Is Nothing Then
                For Each dWRt As DataRow In dtExpMgn.Rows
                    If g_htContractDetails.ContainsKey(dWRt.Item("ScripName").ToString.Trim) Then
                        Dim sContract As ContractDetails = g_htContractDetails(dWRt.Item("ScripName").ToString.Trim)
                        ' The column is requested as "exposuremgn" although the query selects
                        ' ExposureMgn. DataRow lookup by name falls back to a case-insensitive
                        ' match, so both resolve to the same column.
                        sContract.ExpMgn = Divide(dWRt.Item("exposuremgn"), 100)
                        g_htContractDetails(dWRt.Item("ScripName").ToString.Trim) = sContract
                    Else
                        Dim sContract As New ContractDetails
                        sContract.ExpMgn = Divide(dWRt.Item("exposuremgn"), 100)
                        g_htContractDetails.Add(dWRt.Item("ScripName").ToString.Trim, sContract)
                    End If
                Next
                Return True
            Else
                dtExpMgn = Nothing
                objADO = Nothing
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Runs Proc_resetexportstatus. Returns True when it completes and False on any exception. This
    ''' function does not call ErrorLog.
    ''' </summary>
    Public Function resetdatabasecount() As Boolean
        Try
            Dim objADO1 As New ClassLibrary.clsADO
            objADO1.BuildNewSQLCommand("Proc_resetexportstatus")
            objADO1.ExecuteStoredProcedure(g_sConnStr)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Upserts MCX margin fields from ExposureMarginMCX into g_htRiskArrays. Each key is ScripName,
    ''' then Expiry as text, then "F0". For example, ScripName "ABC" with Expiry 123 gives
    ''' "ABC123F0". These keys are distinct from the "MC0" keys written by UpdateExposureMarginMCX.
    ''' </summary>
    Public Function UpdateExposureMarginMCXComm1() As Boolean
        Try
            Dim dtExpMgn As DataTable
            Dim objADO As New ClassLibrary.clsADO
            Dim stradoView As String = "SELECT ScripName, ExposureMgn, Expiry,AddLong,AddShort,AddPreExpiryMargin,SpCashMarginLong,SpCashMarginShort, ELMLongMargin, ELMShortMargin, DeliveryMargin FROM ExposureMarginMCX WITH (NOLOCK) "
            dtExpMgn = objADO.GetDataTable(stradoView, g_sConnStr)
            If Not dtExpMgn Is Nothing Then
                For Each dWRt As DataRow In dtExpMgn.Rows
                    Dim sRAD As RAD
                    Dim sContDesc As String = dWRt.Item("ScripName").ToString() + dWRt.Item("Expiry").ToString() + "F0"
                    If g_htRiskArrays.ContainsKey(sContDesc) Then
                        sRAD = g_htRiskArrays(sContDesc)
                        ' Every margin column is passed through Divide with 100 before being
                        ' stored on the RAD entry.
                        sRAD.NCDEXExpMgn = Divide(dWRt.Item("exposuremgn"), 100)
                        sRAD.AddLong = Divide(dWRt.Item("AddLong"), 100)
                        sRAD.AddShort = Divide(dWRt.Item("AddShort"), 100)
                        sRAD.AddPreExpiryMargin = Divide(dWRt.Item("AddPreExpiryMargin"), 100)
                        sRAD.SpCashMarginLong = Divide(dWRt.Item("SpCashMarginLong"), 100)
                        sRAD.SpCashMarginShort = Divide(dWRt.Item("SpCashMarginShort"), 100)
                        sRAD.ELMMarginLong = Divide(dWRt.Item("ELMLongMargin"), 100)
                        sRAD.ELMMarginShort = Divide(dWRt.Item("ELMShortMargin"), 100)
                        ' DeliveryMargin is stored only in DeliveryLongMgn. No short-side delivery
                        ' field is set here.
                        sRAD.DeliveryLongMgn = Divide(dWRt.Item("DeliveryMargin"), 100)

                        ' The updated RAD is written back under the same key so the change is kept
                        ' in the table.
                        g_htRiskArrays(sContDesc) = sRAD
                    Else
                        Dim sContract As New RAD
                        ' New entries record their own key in ContDesc, so the RAD carries the
                        ' same contract description it is stored under.
                        sContract.ContDesc = sContDesc
                        sContract.NCDEXExpMgn = Divide(dWRt.Item("exposuremgn"), 100)
                        sContract.AddLong = Divide(dWRt.Item("AddLong"), 100)
                        sContract.AddShort = Divide(dWRt.Item("AddShort"), 100)
                        sContract.AddPreExpiryMargin = Divide(dWRt.Item("AddPreExpiryMargin"), 100)
                        sContract.SpCashMarginLong = Divide(dWRt.Item("SpCashMarginLong"), 100)
                        sContract.SpCashMarginShort = Divide(dWRt.Item("SpCashMarginShort"), 100)
                        sContract.ELMMarginLong = Divide(dWRt.Item("ELMLongMargin"), 100)
                        sContract.ELMMarginShort = Divide(dWRt.Item("ELMShortMargin"), 100)
                        sContract.DeliveryLongMgn = Divide(dWRt.Item("DeliveryMargin"), 100)
                        g_htRiskArrays.Add(sContDesc, sContract)
                    End If
                Next
                Return True
            Else
                dtExpMgn = Nothing
                objADO = Nothing
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Upserts NCDEX margins into g_htRiskArrays with keys of ScripName, Expiry and "NX0". The SQL
    ''' aliases ActualExposure as ExposureMgn, so NCDEXExpMgn here comes from ActualExposure. These
    ''' keys are the same ones UpdateExposureMarginNCDEX and UpdateExposureMarginNew write, so
    ''' whichever runs last sets the shared fields.
    ''' </summary>
    Public Function UpdateExposureMarginNCDEXOld() As Boolean
        Try
            Dim dtExpMgn As DataTable
            Dim objADO As New ClassLibrary.clsADO
            Dim stradoView As String = "SELECT ScripName, ActualExposure ExposureMgn, Expiry,AddLong,AddShort,AddPreExpiryMargin,SpCashMarginLong,SpCashMarginShort FROM ExposureMarginNCDEX WITH (NOLOCK) "
            dtExpMgn = objADO.GetDataTable(stradoView, g_sConnStr)
            If Not dtExpMgn Is Nothing Then
                For Each dWRt As DataRow In dtExpMgn.Rows
                    Dim sRAD As RAD
                    Dim sContDesc As String = dWRt.Item("ScripName").ToString() + dWRt.Item("Expiry").ToString() + "NX0"
                    If g_htRiskArrays.ContainsKey(sContDesc) Then
                        sRAD = g_htRiskArrays(sContDesc)
                        sRAD.NCDEXExpMgn = Divide(dWRt.Item("exposuremgn"), 100)
                        sRAD.AddLong = Divide(dWRt.Item("AddLong"), 100)
                        sRAD.AddShort = Divide(dWRt.Item("AddShort"), 100)
                        sRAD.AddPreExpiryMargin = Divide(dWRt.Item("AddPreExpiryMargin"), 100)
                        sRAD.SpCashMarginLong = Divide(dWRt.Item("SpCashMarginLong"), 100)
                        sRAD.SpCashMarginShort = Divide(dWRt.Item("SpCashMarginShort"), 100)

                        ' Assigning back stores the modified RAD so the update is not lost.
                        g_htRiskArrays(sContDesc) = sRAD

                    Else
                        Dim sContract As New RAD
                        sContract.ContDesc = sContDesc
                        sContract.NCDEXExpMgn = Divide(dWRt.Item("exposuremgn"), 100)
                        sContract.AddLong = Divide(dWRt.Item("AddLong"), 100)
                        sContract.AddShort = Divide(dWRt.Item("AddShort"), 100)
                        sContract.AddPreExpiryMargin = Divide(dWRt.Item("AddPreExpiryMargin"), 100)
                        sContract.SpCashMarginLong = Divide(dWRt.Item("SpCashMarginLong"), 100)
                        sContract.SpCashMarginShort = Divide(dWRt.Item("SpCashMarginShort"), 100)
                        g_htRiskArrays.Add(sContDesc, sContract)
                    End If
                Next
                Return True
            Else
                dtExpMgn = Nothing
                objADO = Nothing
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds g_htNMTokens as a map from an upper-cased contract name to its scrip code, for
    ''' NCDEX rows with Exch 'N' and a positive Expiry. Returns True even when the query yields no
    ''' rows, leaving the map empty. Returns False only when an exception is logged.
    ''' </summary>
    Public Function SPANDet2Memory() As Boolean
        Try
            ' A fresh Hashtable replaces the previous one on every call, so entries from an
            ' earlier load never survive.
            g_htNMTokens = New Hashtable
            Dim objADO As New ClassLibrary.clsADO
            ' The contract name is the right-trimmed name followed by the expiry. The expiry is
            ' converted by dbo.ntod, formatted with SQL Server style 106 (day, month abbreviation,
            ' year), and stripped of spaces.
            Dim stradoView As String = "SELECT scripcode, rtrim([name])+replace(convert(varchar,dbo.ntod(expiry),106),' ','') ContName  " & _
                                       " FROM ScripMasterNCDEX (NOLOCK) WHERE Exch='N' and Expiry>0"
            Dim dtCustDet As DataTable = objADO.GetDataTable(stradoView, g_sConnStr)
            Dim drScripDets As DataRow
            Dim sContractName As String

            Dim lngScripCode As UInteger

            If Not dtCustDet Is Nothing AndAlso dtCustDet.Rows.Count > 0 Then
                For inn As Integer = 0 To dtCustDet.Rows.Count - 1
                    drScripDets = dtCustDet.Rows(inn)
                    ' Upper-casing makes later lookups independent of the month abbreviation's
                    ' casing, provided callers upper-case their keys too.
                    sContractName = Conv2Str(drScripDets.Item("ContName")).ToUpper
                    lngScripCode = Conv2UInt(drScripDets.Item("ScripCode"))
                    ' A duplicate contract name overwrites the earlier scrip code, so the last row
                    ' returned wins.
                    If g_htNMTokens.Contains(sContractName) Then
                        g_htNMTokens(sContractName) = lngScripCode
                    Else
                        g_htNMTokens.Add(sContractName, lngScripCode)
                    End If
                Next
            End If
            Return True
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Function
    ''' <summary>
    ''' Upserts NCDEX margins, including TenderMgn, into g_htRiskArrays under ScripName, Expiry and
    ''' "NX0". Each value is converted with Conv2Sng and divided by 100. For example, an exposuremgn
    ''' of 2.5 is stored as 0.025.
    ''' </summary>
    Public Function UpdateExposureMarginNCDEX() As Boolean
        Try
            Dim dtExpMgn As DataTable
            Dim objADO As New ClassLibrary.clsADO
            Dim strSql As String = "SELECT ScripName, Expiry, ExposureMgn, addLong, AddShort, TenderMgn, SpCashMarginLong, SpCashMarginShort FROM ExposureMarginNCDEX WITH (NOLOCK) "
            dtExpMgn = objADO.GetDataTable(strSql, g_sConnStr)
            If Not dtExpMgn Is Nothing Then
                For Each dtFP As DataRow In dtExpMgn.Rows
                    Dim sExp As String = dtFP("Expiry").ToString
                    Dim sKey As String = dtFP("ScripName").ToString & sExp & "NX0"
                    If g_htRiskArrays.ContainsKey(sKey) Then
                        Dim srsk As New RAD
                        ' The RAD created by New is discarded here. The value that is modified and
                        ' stored comes from the table lookup on the next line.
                        srsk = Nothing
                        srsk = CType(g_htRiskArrays(sKey), RAD)
                        srsk.NCDEXExpMgn = Conv2Sng(dtFP("exposuremgn")) / 100
                        srsk.TenderMgn = Conv2Sng(dtFP("TenderMgn")) / 100
                        srsk.AddLong = Conv2Sng(dtFP("addLong")) / 100
                        srsk.AddShort = Conv2Sng(dtFP("AddShort")) / 100
                        srsk.SpCashMarginLong = Conv2Sng(dtFP("SpCashMarginLong")) / 100
                        srsk.SpCashMarginShort = Conv2Sng(dtFP("SpCashMarginShort")) / 100
                        g_htRiskArrays(sKey) = srsk
                    Else
                        ' Entries added on this path do not get ContDesc assigned, unlike those
                        ' from UpdateExposureMarginMCXComm1.
                        Dim srsk As New RAD
                        srsk.NCDEXExpMgn = Conv2Sng(dtFP("exposuremgn")) / 100
                        srsk.TenderMgn = Conv2Sng(dtFP("TenderMgn")) / 100
                        srsk.AddLong = Conv2Sng(dtFP("addLong")) / 100
                        srsk.AddShort = Conv2Sng(dtFP("AddShort")) / 100
                        srsk.SpCashMarginLong = Conv2Sng(dtFP("SpCashMarginLong")) / 100
                        srsk.SpCashMarginShort = Conv2Sng(dtFP("SpCashMarginShort")) / 100
                        g_htRiskArrays.Add(sKey, srsk)
                    End If
                Next
                Return True
            Else
                dtExpMgn = Nothing
                objADO = Nothing
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Upserts MCX margins into g_htRiskArrays under ScripName, Expiry and "MC0". It covers
    ''' exposure, tender, additional, special cash, ELM and delivery margins, each converted with
    ''' Conv2Sng and divided by 100.
    ''' </summary>
    Public Function UpdateExposureMarginMCX() As Boolean
        Try
            Dim dtExpMgn As DataTable
            Dim objADO As New ClassLibrary.clsADO
            Dim strSql As String = "SELECT ScripName, Expiry, InitialMargin, ExposureMgn, addLong, AddShort, TenderMgn, SpCashMarginLong, SpCashMarginShort, ELMLongMargin, ELMShortMargin,  DeliveryMargin FROM ExposureMarginMCX WITH (NOLOCK) "
            dtExpMgn = objADO.GetDataTable(strSql, g_sConnStr)
            If Not dtExpMgn Is Nothing Then
                For Each dtFP As DataRow In dtExpMgn.Rows
                    Dim sExp As String = dtFP("Expiry").ToString
                    Dim sKey As String = dtFP("ScripName").ToString & sExp & "MC0"
                    If g_htRiskArrays.ContainsKey(sKey) Then
                        Dim srsk As New RAD
                        ' The stored RAD replaces the one just created by New, so existing values
                        ' not assigned below are kept.
                        srsk = g_htRiskArrays(sKey)
                        srsk.NCDEXExpMgn = Conv2Sng(dtFP("exposuremgn")) / 100
                        srsk.TenderMgn = Conv2Sng(dtFP("TenderMgn")) / 100
                        srsk.AddLong = Conv2Sng(dtFP("addLong")) / 100
                        srsk.AddShort = Conv2Sng(dtFP("AddShort")) / 100
                        srsk.SpCashMarginLong = Conv2Sng(dtFP("SpCashMarginLong")) / 100
                        srsk.SpCashMarginShort = Conv2Sng(dtFP("SpCashMarginShort")) / 100
                        srsk.ELMMarginLong = Conv2Sng(dtFP("ELMLongMargin")) / 100
                        srsk.ELMMarginShort = Conv2Sng(dtFP("ELMShortMargin")) / 100
                        srsk.DeliveryLongMgn = Conv2Sng(dtFP("DeliveryMargin")) / 100
                        ' Writing back under the same key commits the updated fields.
                        g_htRiskArrays(sKey) = srsk
                    Else
                        Dim srsk As New RAD
                        srsk.NCDEXExpMgn = Conv2Sng(dtFP("exposuremgn")) / 100
                        srsk.TenderMgn = Conv2Sng(dtFP("TenderMgn")) / 100
                        srsk.AddLong = Conv2Sng(dtFP("addLong")) / 100
                        srsk.AddShort = Conv2Sng(dtFP("AddShort")) / 100
                        srsk.SpCashMarginLong = Conv2Sng(dtFP("SpCashMarginLong")) / 100
                        srsk.SpCashMarginShort = Conv2Sng(dtFP("SpCashMarginShort")) / 100
                        srsk.ELMMarginLong = Conv2Sng(dtFP("ELMLongMargin")) / 100
                        srsk.ELMMarginShort = Conv2Sng(dtFP("ELMShortMargin")) / 100
                        srsk.DeliveryLongMgn = Conv2Sng(dtFP("DeliveryMargin")) / 100
                        g_htRiskArrays.Add(sKey, srsk)
                    End If
                Next
                Return True
            Else
                dtExpMgn = Nothing
                objADO = Nothing
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Loads margins for one segment from ExposureMarginnew into g_htRiskArrays. It uses the same
    ''' "NX0" key suffix and field set as UpdateExposureMarginNCDEX, so rows for the same scrip and
    ''' expiry overwrite each other's entries.
    ''' </summary>
    Public Function UpdateExposureMarginNew(ByVal seg As xHawkEyeStructures.Custom.ExchSegment) As Boolean
        Try
            Dim dtExpMgn As DataTable
            Dim objADO As New ClassLibrary.clsADO
            ' seg is concatenated into the SQL as the enum's numeric value, so the filter compares
            ' the seg column against that number.
            Dim strSql As String = "SELECT ScripName, Expiry, ExposureMgn, addLong, AddShort, TenderMgn, SpCashMarginLong, SpCashMarginShort FROM ExposureMarginnew WITH (NOLOCK) where seg= " & seg
            dtExpMgn = objADO.GetDataTable(strSql, g_sConnStr)
            If Not dtExpMgn Is Nothing Then
                For Each dtFP As DataRow In dtExpMgn.Rows
                    Dim sExp As String = dtFP("Expiry").ToString
                    ' For example, ScripName "ABC" with Expiry 7 gives the key "ABC7NX0", whatever
                    ' segment was requested.
                    Dim sKey As String = dtFP("ScripName").ToString & sExp & "NX0"
                    If g_htRiskArrays.ContainsKey(sKey) Then
                        Dim srsk As New RAD
                        srsk = CType(g_htRiskArrays(sKey), RAD)
                        srsk.NCDEXExpMgn = Conv2Sng(dtFP("exposuremgn")) / 100
                        srsk.TenderMgn = Conv2Sng(dtFP("TenderMgn")) / 100
                        srsk.AddLong = Conv2Sng(dtFP("addLong")) / 100
                        srsk.AddShort = Conv2Sng(dtFP("AddShort")) / 100
                        srsk.SpCashMarginLong = Conv2Sng(dtFP("SpCashMarginLong")) / 100
                        srsk.SpCashMarginShort = Conv2Sng(dtFP("SpCashMarginShort")) / 100
                        g_htRiskArrays(sKey) = srsk
                    Else
                        Dim srsk As New RAD
                        srsk.NCDEXExpMgn = Conv2Sng(dtFP("exposuremgn")) / 100
                        srsk.TenderMgn = Conv2Sng(dtFP("TenderMgn")) / 100
                        srsk.AddLong = Conv2Sng(dtFP("addLong")) / 100
                        srsk.AddShort = Conv2Sng(dtFP("AddShort")) / 100
                        srsk.SpCashMarginLong = Conv2Sng(dtFP("SpCashMarginLong")) / 100
                        srsk.SpCashMarginShort = Conv2Sng(dtFP("SpCashMarginShort")) / 100
                        g_htRiskArrays.Add(sKey, srsk)
                    End If
                Next
                Return True
            Else
                dtExpMgn = Nothing
                objADO = Nothing
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Chooses a segment code, a SPAN exposure table and a snapshot UPDATE from the file name, then
    ''' lets seg override that choice. If g_htRiskArrays holds data, it runs the matching
    ''' CalcSpanExp and copies the current margins into the Init* columns. Returns True only on that
    ''' path.
    ''' </summary>
    Public Function UpdateAllPS03SPANExp(ByVal sPS03Name As String, ByVal seg As xHawkEyeStructures.Custom.ExchSegment) As Boolean
        Try
            Dim segm As String = "", sSPANExpTbl As String = "", sFNO As Boolean = False, sUpd As String
            ' This first text is kept only when neither Select Case below assigns sUpd.
            sUpd = "UPDATE " & sSPANExpTbl.Trim & " SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn"
            ' The name is trimmed and upper-cased first. For example, " ps03mcx " selects segment
            ' "M" and updates both SPANExposureMgnMCX and SPANExposureMgnMCXTM.
            Select Case sPS03Name.Trim.ToUpper
                Case "PS03", "PS03BACKOFFICE", "PS03_ADJ", "PS03_GRD"
                    segm = "F"
                    sSPANExpTbl = "SPANExposureMgn"
                    sUpd = "UPDATE " & sSPANExpTbl.Trim & " SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn,InitAddExpMgn=AddExpMgn"
                    ' For the main PS03 family, sFNO is True only when the user setting LASTRATE
                    ' is exactly "1". An empty setting leaves it False.
                    Dim sLastRate As String = g_oUserINFO.ReadValue("LASTRATE")
                    If sLastRate <> "" AndAlso sLastRate = "1" Then sFNO = True
                Case "PS03BSEFNO"
                    segm = "B"
                    sSPANExpTbl = "SPANExposureMgnBSE"
                    sUpd = "UPDATE " & sSPANExpTbl.Trim & " SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn"
                Case "PS03BSECURR"
                    segm = "BU"
                    sSPANExpTbl = "SPANExposureMgnBSECurr"
                    sUpd = "UPDATE " & sSPANExpTbl.Trim & " SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn"
                Case "PS03CURRENCY"
                    segm = "C"
                    sSPANExpTbl = "SPANExposureMgnRest"
                    sUpd = "UPDATE " & sSPANExpTbl.Trim & " SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn"
                Case "PS03MCX"
                    segm = "M"
                    sSPANExpTbl = "SPANExposureMgnMCX"
                    sUpd = "UPDATE " & sSPANExpTbl.Trim & " SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn,InitTendMgn=TendMgn,InitAddMgn=AddMgn,InitSpecialMgn=SpecialMgn;"
                    ' MCX and NCDEX also snapshot a companion table whose name is the main table
                    ' name with "TM" appended. Both statements are sent in one batch, separated by
                    ' a semicolon.
                    sUpd = sUpd & "UPDATE " & sSPANExpTbl.Trim & "TM SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn,InitTendMgn=TendMgn,InitAddMgn=AddMgn,InitSpecialMgn=SpecialMgn"
                Case "PS03MCXCURR"
                    segm = "X"
                    sSPANExpTbl = "SPANExposureMgnMCXCurr"
                    sUpd = "UPDATE " & sSPANExpTbl.Trim & " SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn"
                Case "PS03NCDEX", "PS04BASE_NCDEX", "PS06BASE_NCDEX", "NCDEX COMMODITY PS03", "PS03NEWNCDEX"
                    segm = "E"
                    sSPANExpTbl = "SPANExposureMgnNCDEX"
                    sUpd = "UPDATE " & sSPANExpTbl.Trim & " SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn,InitTendMgn=TendMgn,InitAddMgn=AddMgn,InitSpecialMgn=SpecialMgn;"
                    sUpd = sUpd & "UPDATE " & sSPANExpTbl.Trim & "TM SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn,InitTendMgn=TendMgn,InitAddMgn=AddMgn,InitSpecialMgn=SpecialMgn"
                    sFNO = True
                Case "PS04MCX"
                    segm = "M"
                    sSPANExpTbl = "SPANExposureMgnMCXGU"
                    sUpd = "UPDATE " & sSPANExpTbl.Trim & " SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn,InitTendMgn=TendMgn,InitAddMgn=AddMgn,InitSpecialMgn=SpecialMgn"
                Case "BSECOMM_POCM", "BSECOMM_POTM"
                    segm = "M"
                    sSPANExpTbl = "SPANExposureMgnNew"
                    sUpd = "UPDATE " & sSPANExpTbl.Trim & " SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn,InitTendMgn=TendMgn,InitAddMgn=AddMgn,InitSpecialMgn=SpecialMgn;"
                    sFNO = True
                Case Else

            End Select
            ' The seg check runs after the name check. For NSEF_GOLD and BSECommodities it
            ' replaces any segment, table and SQL chosen from the file name.
            Select Case seg
                Case xHawkEyeStructures.Custom.ExchSegment.NSEF_GOLD
                    segm = "NG"
                    sSPANExpTbl = "SPANExposureMgnNew"
                    sUpd = "UPDATE " & sSPANExpTbl.Trim & " SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn,InitTendMgn=TendMgn,InitAddMgn=AddMgn,InitSpecialMgn=SpecialMgn;"
                    sFNO = True
                Case xHawkEyeStructures.Custom.ExchSegment.BSECommodities
                    segm = "BM"
                    sSPANExpTbl = "SPANExposureMgnNew"
                    sUpd = "UPDATE " & sSPANExpTbl.Trim & " SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn,InitTendMgn=TendMgn,InitAddMgn=AddMgn,InitSpecialMgn=SpecialMgn;"
                    sFNO = True
            End Select

            ' With no risk arrays loaded, nothing is calculated or updated and the function falls
            ' through to False.
            If g_htRiskArrays.Count > 0 Then
                Dim objADO As New ClassLibrary.clsADO
                Select Case seg
                    Case xHawkEyeStructures.Custom.ExchSegment.NSEF_GOLD, xHawkEyeStructures.Custom.ExchSegment.BSECommodities
                        ' These two segments use the calculation in RMS.mdlSPANNEW, keyed by the
                        ' enum. All others use the module-level CalcSpanExp with the string
                        ' segment code.
                        RMS.mdlSPANNEW.CalcSpanExp(seg, sFNO)
                    Case Else
                        Call CalcSpanExp(segm, True, sFNO)

                End Select
                ' The snapshot runs after the calculation, so the Init* columns receive the values
                ' just computed rather than stale ones.
                objADO.ExecuteNonQuery(sUpd, g_sConnStr)
                objADO = Nothing
                Return True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' NSE F&amp;O path: computes SPAN and exposure for segment "F", then snapshots SpanMgn,
    ''' ExposureMgn and AddExpMgn into their Init columns. Needs g_htRiskArrays filled first,
    ''' otherwise it returns False without doing anything.
    ''' </summary>
    Public Function UpdatePS03SPANExp() As Boolean
        Try
            If g_htRiskArrays.Count > 0 Then
                Dim objADO As New ClassLibrary.clsADO
                Call CalcSpanExp("F")
                Dim sUpd As String = "UPDATE SPANExposureMgn SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn,InitAddExpMgn=AddExpMgn"
                objADO.ExecuteNonQuery(sUpd, g_sConnStr)
                objADO = Nothing
                Return True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Same pattern for segment "FDW" and table SPANExposureMgnDw. Only the SPAN and exposure
    ''' columns are snapshotted.
    ''' </summary>
    Public Function UpdatePS03SPANExpDw() As Boolean
        Try
            If g_htRiskArrays.Count > 0 Then
                Dim objADO As New ClassLibrary.clsADO
                Call CalcSpanExp("FDW")
                Dim sUpd As String = "UPDATE SPANExposureMgnDw SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn"
                objADO.ExecuteNonQuery(sUpd, g_sConnStr)
                objADO = Nothing
                Return True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Same pattern for segment "C" and table SPANExposureMgnRest.
    ''' </summary>
    Public Function UpdatePS03SPANExpRest() As Boolean
        Try
            If g_htRiskArrays.Count > 0 Then
                Dim objADO As New ClassLibrary.clsADO
                Call CalcSpanExp("C")
                Dim sUpd As String = "UPDATE SPANExposureMgnRest SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn"
                objADO.ExecuteNonQuery(sUpd, g_sConnStr)
                objADO = Nothing
                Return True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Same pattern for segment "M" and table SPANExposureMgnMCX. Only InitSPANMgn and InitExpMgn
    ''' are copied.
    ''' </summary>
    Public Function UpdatePS03SPANExpMCX() As Boolean
        Try
            If g_htRiskArrays.Count > 0 Then
                Dim objADO As New ClassLibrary.clsADO
                Call CalcSpanExp("M")
                Dim sUpd As String = "UPDATE SPANExposureMgnMCX SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn"
                objADO.ExecuteNonQuery(sUpd, g_sConnStr)
                objADO = Nothing
                Return True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' MCX snapshot as in UpdatePS03SPANExpMCX. When gblVar.isClearingMem is set, it also computes
    ''' segment "MTM" and normalizes the Init columns of SPANExposureMgnMCXTM.
    ''' </summary>
    Public Function UpdatePS04SPANExpMCX() As Boolean
        Try
            If g_htRiskArrays.Count > 0 Then
                Dim objADO As New ClassLibrary.clsADO
                Call CalcSpanExp("M")
                Dim SQL As String = "UPDATE SPANExposureMgnMCX SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn"
                objADO.ExecuteNonQuery(SQL, g_sConnStr)
                objADO = Nothing
                ' The TM calculation runs after the main snapshot has been written, so the two
                ' tables are updated in sequence.
                If gblVar.isClearingMem Then
                    Call CalcSpanExp("MTM", True, True)
                    SQL = "UPDATE SPANExposureMgnMCXTM SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    ' A new clsADO is created because the earlier reference was set to Nothing
                    ' above.
                    objADO = New ClassLibrary.clsADO
                    objADO.ExecuteNonQuery(SQL, g_sConnStr)
                    SQL = "UPDATE SPANExposureMgnMCXTM SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    objADO.ExecuteNonQuery(SQL, g_sConnStr)
                    ' Replaces NULL with 0 in all five Init columns, so later arithmetic on these
                    ' columns does not propagate NULL.
                    SQL = "Update SPANExposureMgnMCXTM SET InitSPANMgn= CASE WHEN InitSPANMgn  IS NULL THEN 0 ELSE InitSPANMgn END , InitExpMgn= CASE WHEN InitExpMgn IS NULL THEN 0 ELSE InitExpMgn END, InitTendMgn= CASE WHEN InitTendMgn IS NULL THEN 0 ELSE InitTendMgn END , InitAddMgn= CASE WHEN InitAddMgn IS NULL THEN 0 ELSE InitAddMgn END , InitSpecialMgn= CASE WHEN InitSpecialMgn IS NULL THEN 0 ELSE InitSpecialMgn END"
                    objADO.ExecuteNonQuery(SQL, g_sConnStr)
                End If
                Return True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' NCDEX counterpart of UpdatePS04SPANExpMCX. It uses segment "E" with table
    ''' SPANExposureMgnNCDEX, and for clearing members segment "NTM" with SPANExposureMgnNCDEXTM.
    ''' </summary>
    Public Function UpdatePS06SPANExpNCDEX() As Boolean
        Try
            If g_htRiskArrays.Count > 0 Then
                Dim objADO As New ClassLibrary.clsADO
                Call CalcSpanExp("E")
                Dim SQL As String = "UPDATE SPANExposureMgnNCDEX SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn"
                objADO.ExecuteNonQuery(SQL, g_sConnStr)
                objADO = Nothing
                If gblVar.isClearingMem Then
                    Call CalcSpanExp("NTM", True, True)
                    SQL = "UPDATE SPANExposureMgnNCDEXTM SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    objADO = New ClassLibrary.clsADO
                    objADO.ExecuteNonQuery(SQL, g_sConnStr)
                    SQL = "UPDATE SPANExposureMgnNCDEXTM SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    objADO.ExecuteNonQuery(SQL, g_sConnStr)
                    ' Same NULL-to-zero normalization across all five Init columns of the NCDEX TM
                    ' table.
                    SQL = "Update SPANExposureMgnNCDEXTM SET InitSPANMgn= CASE WHEN InitSPANMgn  IS NULL THEN 0 ELSE InitSPANMgn END , InitExpMgn= CASE WHEN InitExpMgn IS NULL THEN 0 ELSE InitExpMgn END, InitTendMgn= CASE WHEN InitTendMgn IS NULL THEN 0 ELSE InitTendMgn END , InitAddMgn= CASE WHEN InitAddMgn IS NULL THEN 0 ELSE InitAddMgn END , InitSpecialMgn= CASE WHEN InitSpecialMgn IS NULL THEN 0 ELSE InitSpecialMgn END"
                    objADO.ExecuteNonQuery(SQL, g_sConnStr)
                End If
                Return True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Same pattern for segment "X" and table SPANExposureMgnMCXCurr.
    ''' </summary>
    Public Function UpdatePS03SPANExpMCXCurr() As Boolean
        Try
            If g_htRiskArrays.Count > 0 Then
                Dim objADO As New ClassLibrary.clsADO
                Call CalcSpanExp("X")
                Dim sUpd As String = "UPDATE SPANExposureMgnMCXCurr SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn"
                objADO.ExecuteNonQuery(sUpd, g_sConnStr)
                objADO = Nothing
                Return True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Function

    ''' <summary>
    ''' Same as the first half of UpdatePS06SPANExpNCDEX: segment "E" snapshot without the
    ''' clearing-member step.
    ''' </summary>
    Public Function UpdatePS03SPANNCDEX() As Boolean
        Try
            If g_htRiskArrays.Count > 0 Then
                Dim objADO As New ClassLibrary.clsADO
                Call CalcSpanExp("E")
                Dim sUpd As String = "UPDATE SPANExposureMgnNCDEX SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn"
                objADO.ExecuteNonQuery(sUpd, g_sConnStr)
                objADO = Nothing
                Return True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the scrip master rows for the file type named by sPS03Name were updated
    ''' today. The name selects the table and the Exch/ExchType filter. Names containing HOLDING or
    ''' ISIN override the choice. The result is True only when the scalar query returns exactly
    ''' "UPDATED".
    ''' </summary>
    Public Function chkScripMasterUpload(ByVal sPS03Name As String) As Boolean
        Try
            Dim stradoView As String = ""
            Select Case sPS03Name.Trim.ToUpper
                Case "PS03", "PS03BACKOFFICE", "PS03_ADJ", "PS03_GRD"
                    ' Style 112 renders dates as yyyymmdd. Comparing those strings orders them
                    ' chronologically, so ">= today's string" keeps only rows updated today or
                    ' later. GROUP BY means no rows give no result, and the function returns
                    ' False.
                    stradoView = "SELECT CASE WHEN MAX(RECORDUPDATEDON)= 0 THEN 'NOT UPDATED' ELSE 'UPDATED' END  FROM Scripmaster WITH(NOLOCK) WHERE(Convert(varchar, dbo.ntod(RECORDUPDATEDON), 112) >= Convert(varchar, getdate(), 112)) And Exch='N' and ExchType='D'  GROUP BY  Exch,Exchtype"
                Case "PS03BSEFNO"
                    stradoView = "SELECT CASE WHEN MAX(RECORDUPDATEDON)= 0 THEN 'NOT UPDATED' ELSE 'UPDATED' END FROM Scripmaster WITH(NOLOCK) WHERE(Convert(varchar, dbo.ntod(RECORDUPDATEDON), 112) >= Convert(varchar, getdate(), 112))And Exch='B' and ExchType='D'  GROUP BY  Exch,Exchtype"
                Case "PS03BSECURR"
                    stradoView = "SELECT CASE WHEN MAX(RECORDUPDATEDON)= 0 THEN 'NOT UPDATED' ELSE 'UPDATED' END FROM Scripmaster WITH(NOLOCK) WHERE(Convert(varchar, dbo.ntod(RECORDUPDATEDON), 112) >= Convert(varchar, getdate(), 112))And Exch='B' and ExchType='U'  GROUP BY  Exch,Exchtype"
                Case "PS03CURRENCY"
                    stradoView = " SELECT CASE WHEN MAX(RECORDUPDATEDON)= 0 THEN 'NOT UPDATED' ELSE 'UPDATED' END  FROM Scripmaster WITH(NOLOCK) WHERE(Convert(varchar, dbo.ntod(RECORDUPDATEDON), 112) >= Convert(varchar, getdate(), 112))And Exch='N' and ExchType='U'  GROUP BY  Exch,Exchtype"
                Case "PS03MCX"
                    stradoView = "SELECT CASE WHEN MAX(RECORDUPDATEDON)= 0 THEN 'NOT UPDATED' ELSE 'UPDATED' END FROM ScripmasterMcx WITH(NOLOCK) WHERE(Convert(varchar, dbo.ntod(RECORDUPDATEDON), 112) >= Convert(varchar, getdate(), 112))AND Exch='M' and Exchtype='M' GROUP BY  Exch,Exchtype "
                Case "PS03MCXCURR"
                    stradoView = "SELECT CASE WHEN MAX(RECORDUPDATEDON)= 0 THEN 'NOT UPDATED' ELSE 'UPDATED' END FROM ScripmasterMcx WITH(NOLOCK) WHERE(Convert(varchar, dbo.ntod(RECORDUPDATEDON), 112) >= Convert(varchar, getdate(), 112))AND Exch='M' and Exchtype='U' GROUP BY  Exch,Exchtype"
                Case "PS03NCDEX"
                    ' The NCDEX master is filtered by date only, with no Exch or ExchType
                    ' condition.
                    stradoView = "SELECT CASE WHEN MAX(RECORDUPDATEDON)= 0 THEN 'NOT UPDATED' ELSE 'UPDATED' END FROM ScripmasterNCDEX WITH(NOLOCK) WHERE(Convert(varchar, dbo.ntod(RECORDUPDATEDON), 112) >= Convert(varchar, getdate(), 112)) GROUP BY  Exch,Exchtype "
                Case "TN"
                    stradoView = "SELECT CASE WHEN MAX(RECORDUPDATEDON)= 0 THEN 'NOT UPDATED' ELSE 'UPDATED' END FROM Scripmaster WITH(NOLOCK) WHERE(Convert(varchar, dbo.ntod(RECORDUPDATEDON), 112) >= Convert(varchar, getdate(), 112))and Exch='N' AND ExchType='C' GROUP BY  Exch,Exchtype"
                Case "TD"
                    stradoView = "SELECT CASE WHEN MAX(RECORDUPDATEDON)= 0 THEN 'NOT UPDATED' ELSE 'UPDATED' END FROM Scripmaster WITH(NOLOCK) WHERE(Convert(varchar, dbo.ntod(RECORDUPDATEDON), 112) >= Convert(varchar, getdate(), 112))and Exch='N' AND ExchType='D' GROUP BY  Exch,Exchtype"
                Case "TU"
                    stradoView = "SELECT CASE WHEN MAX(RECORDUPDATEDON)= 0 THEN 'NOT UPDATED' ELSE 'UPDATED' END FROM Scripmaster WITH(NOLOCK) WHERE(Convert(varchar, dbo.ntod(RECORDUPDATEDON), 112) >= Convert(varchar, getdate(), 112))and Exch='N' AND ExchType='U' GROUP BY  Exch,Exchtype"
                Case "TM"
                    stradoView = "SELECT CASE WHEN MAX(RECORDUPDATEDON)= 0 THEN 'NOT UPDATED' ELSE 'UPDATED' END FROM ScripmasterMcx WITH(NOLOCK) WHERE(Convert(varchar, dbo.ntod(RECORDUPDATEDON), 112) >= Convert(varchar, getdate(), 112))AND Exch='M' and Exchtype='M' GROUP BY  Exch,Exchtype "
                Case "TE"
                    stradoView = "SELECT CASE WHEN MAX(RECORDUPDATEDON)= 0 THEN 'NOT UPDATED' ELSE 'UPDATED' END FROM ScripmasterNCDEX WITH(NOLOCK) WHERE(Convert(varchar, dbo.ntod(RECORDUPDATEDON), 112) >= Convert(varchar, getdate(), 112)) GROUP BY  Exch,Exchtype "
                Case "TB"
                    stradoView = "SELECT CASE WHEN MAX(RECORDUPDATEDON)= 0 THEN 'NOT UPDATED' ELSE 'UPDATED' END FROM Scripmaster WITH(NOLOCK) WHERE(Convert(varchar, dbo.ntod(RECORDUPDATEDON), 112) >= Convert(varchar, getdate(), 112))and Exch='B' AND ExchType='C' GROUP BY  Exch,Exchtype"
                Case "BD"
                    stradoView = "SELECT CASE WHEN MAX(RECORDUPDATEDON)= 0 THEN 'NOT UPDATED' ELSE 'UPDATED' END FROM Scripmaster WITH(NOLOCK) WHERE(Convert(varchar, dbo.ntod(RECORDUPDATEDON), 112) >= Convert(varchar, getdate(), 112))and Exch='B' AND ExchType='D' GROUP BY  Exch,Exchtype"
                Case "BU"
                    stradoView = "SELECT CASE WHEN MAX(RECORDUPDATEDON)= 0 THEN 'NOT UPDATED' ELSE 'UPDATED' END FROM Scripmaster WITH(NOLOCK) WHERE(Convert(varchar, dbo.ntod(RECORDUPDATEDON), 112) >= Convert(varchar, getdate(), 112))and Exch='B' AND ExchType='U' GROUP BY  Exch,Exchtype"
                Case "MU"
                    stradoView = "SELECT CASE WHEN MAX(RECORDUPDATEDON)= 0 THEN 'NOT UPDATED' ELSE 'UPDATED' END FROM ScripmasterMCX WITH(NOLOCK) WHERE(Convert(varchar, dbo.ntod(RECORDUPDATEDON), 112) >= Convert(varchar, getdate(), 112))and Exch='M' AND ExchType='U' GROUP BY  Exch,Exchtype"
                Case "MN"
                    stradoView = "SELECT CASE WHEN MAX(RECORDUPDATEDON)=0 THEN 'NOT UPDATED' ELSE 'UPDATED' END FROM ScripMasterMCX WITH(NOLOCK) WHERE(Convert(varchar, dbo.ntod(RECORDUPDATEDON),112) >= Convert(varchar, getdate(), 112))and Exch='M' AND ExchType='N' GROUP BY Exch,ExchType"

            End Select
            ' The HOLDING and ISIN checks run after the Select, so they replace any query it
            ' picked. The ToUpper makes the check case-insensitive.
            If sPS03Name.ToUpper.Contains("HOLDING") = True Then
                stradoView = "SELECT CASE WHEN MAX(RECORDUPDATEDON)= 0 THEN 'NOT UPDATED' ELSE 'UPDATED' END FROM Scripmaster WITH(NOLOCK) WHERE(Convert(varchar, dbo.ntod(RECORDUPDATEDON), 112) >= Convert(varchar, getdate(), 112))and ExchType='C'"
            ElseIf sPS03Name.ToUpper.Contains("ISIN") = True Then
                stradoView = "SELECT CASE WHEN MAX(RECORDUPDATEDON)= 0 THEN 'NOT UPDATED' ELSE 'UPDATED' END FROM Scripmaster WITH(NOLOCK) WHERE(Convert(varchar, dbo.ntod(RECORDUPDATEDON), 112) >= Convert(varchar, getdate(), 112))and ExchType='C'"
            End If
            Dim objADO As New ClassLibrary.clsADO
            Dim strvaltoCheck As String = objADO.ExecuteScalarQuery(stradoView, g_sConnStr)
            ' Any value other than "UPDATED", including no row at all, gives False.
            If strvaltoCheck = "UPDATED" Then Return (True) Else Return (False)
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Function
    ''' <summary>
    ''' Routes by segment. NCDEXMCXCOMM goes to UpdatePS04SPANExpMCX, and NSEF_GOLD and
    ''' BSECommodities go to SPANNEW.UpdatePS04SPANExp, each returning that function's result. Any
    ''' other segment falls through to compute segment "M" into SPANExposureMgnNEW.
    ''' </summary>
    Public Function UpdatePS04SPANExpNEW(ByVal Seg As xHawkEyeStructures.Custom.ExchSegment) As Boolean
        Try
            If Seg = xHawkEyeStructures.Custom.ExchSegment.NCDEXMCXCOMM Then
                Return UpdatePS04SPANExpMCX()
            ElseIf Seg = xHawkEyeStructures.Custom.ExchSegment.NSEF_GOLD OrElse Seg = xHawkEyeStructures.Custom.ExchSegment.BSECommodities Then
                Return SPANNEW.UpdatePS04SPANExp(Seg)
            End If
            ' As elsewhere, nothing is calculated unless g_htRiskArrays already holds data, and
            ' the result is then False.
            If g_htRiskArrays.Count > 0 Then
                Dim objADO As New ClassLibrary.clsADO
                Dim segm As String = "M"
                Call CalcSpanExp(segm, True)
                Dim sUpd As String = "UPDATE SPANExposureMgnNEW SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn"
                objADO.ExecuteNonQuery(sUpd, g_sConnStr)
                objADO = Nothing
                ' For clearing members, it computes "MTM" and then zeroes NULL Init columns in
                ' SPANExposureMgnTM, in the same order as the MCX and NCDEX variants.
                If gblVar.isClearingMem Then
                    Call CalcSpanExp("MTM", True, True)
                    sUpd = "UPDATE SPANExposureMgnTM SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    objADO = New ClassLibrary.clsADO
                    objADO.ExecuteNonQuery(sUpd, g_sConnStr)
                    sUpd = "UPDATE SPANExposureMgnTM SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    objADO.ExecuteNonQuery(sUpd, g_sConnStr)
                    sUpd = "Update SPANExposureMgnTM SET InitSPANMgn= CASE WHEN InitSPANMgn  IS NULL THEN 0 ELSE InitSPANMgn END , InitExpMgn= CASE WHEN InitExpMgn IS NULL THEN 0 ELSE InitExpMgn END, InitTendMgn= CASE WHEN InitTendMgn IS NULL THEN 0 ELSE InitTendMgn END , InitAddMgn= CASE WHEN InitAddMgn IS NULL THEN 0 ELSE InitAddMgn END , InitSpecialMgn= CASE WHEN InitSpecialMgn IS NULL THEN 0 ELSE InitSpecialMgn END"
                    objADO.ExecuteNonQuery(sUpd, g_sConnStr)
                End If
                Return True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function


End Module
