' Imports a SPAN risk-parameter file for one exchange segment. The whole file is read into a
' string, its XML-like blocks are cut out with regular expressions, and the results go into the
' shared RMS.mdlFNORMS tables (risk arrays, strike lists, contract details) and into database
' tables. ReadSpanFileNEWCOMMON validates and unpacks the file. ReadSpanFileNEW then runs a fixed
' sequence: futures, options, ccDef spreads, phyPf prices, a flush of buffered rows into the temp
' tables, a swap into SPAN_RiskArray and SPAN_Spread, margin recalculation and client
' notification. Every helper reads the module-level m_Seg and buffers, so m_Seg must be set first.
' The private maps are never cleared here, so values from one upload stay visible to the next.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports C1.C1Zip

Module SPANNEW
    ''' <summary>
    ''' Holiday expiry map, keyed by the old expiry string with the replacement string as its value;
    ''' it is filled by ReadExpiryHoliday and read by GetProperExpiry. Until ReadExpiryHoliday runs
    ''' it is empty and expiries pass through unchanged.
    ''' </summary>
    Dim m_Expiries As New SortedList
    ''' <summary>
    ''' Spread value per underlying name (name plus "_" plus segment), written by ReadSpreadInfo and
    ''' read back by getDeltaValue.
    ''' </summary>
    Dim m_htSpread As New Hashtable
    ''' <summary>
    ''' ContractInfo per scrip code (UInteger key). It is filled from the file's contract master or
    ''' from ScripMaster, and each parser updates it in place; it is never cleared, so LTPs and
    ''' multipliers persist across uploads.
    ''' </summary>
    Dim m_htContractInfo As New Hashtable
    ''' <summary>
    ''' Underlying name to an ArrayList of distinct scrip codes, in first-seen order; getTokens
    ''' turns one entry into an array so ReadSpreadInfo can update every contract of an underlying.
    ''' </summary>
    Dim m_htUnderlyingInfo As New Hashtable
    Dim m_htSpreadInfo As New Hashtable
    ''' <summary>
    ''' Set per upload from TableExists("SPAN_RiskArray"); when False, the parsers skip
    ''' UpdateDtRiskArray and the final flush, so only the in-memory tables are built.
    ''' </summary>
    Dim g_SPANSpreadExist As Boolean
    ''' <summary>
    ''' Buffers of rows waiting to be bulk-copied into SPAN_RiskArrayTemp and SPAN_SpreadTemp; their
    ''' columns come from the real tables via an empty SELECT at the start of each upload.
    ''' </summary>
    Private m_dtRiskArray As DataTable
    Private m_dtSpreads As DataTable
    ''' <summary>
    ''' Segment of the upload in progress; helpers append it to keys and write it into every
    ''' buffered row, so it must be assigned before any parsing starts.
    ''' </summary>
    Dim m_Seg As xHawkEyeStructures.Custom.ExchSegment
    ''' <summary>
    ''' A Structure, so reading one from a Hashtable gives a copy; every change must be stored back
    ''' with Item(key) = value, or it is lost.
    ''' </summary>
    Private Structure ContractInfo
        Dim Name As String
        Dim Expiry As String
        Dim IMMult As Double
        Dim dblLTP As Double
        Dim dblNum As Double
        Dim dblDeNum As Double
    End Structure
    ''' <summary>
    ''' Entry point: records the upload, rejects a file whose name fails ValidateFilename for sType,
    ''' unpacks a zip or gz, then runs the full import; any exception is only logged.
    ''' </summary>
    Public Sub ReadSpanFileNEWCOMMON(ByVal sFileName As String, ByVal Seg As xHawkEyeStructures.Custom.ExchSegment, ByVal sPreSP As String, ByVal sType As String, ByVal frmScripMast As frmScripMastImport)
        Try

            Dim objUploadData As New clsUploadData
            objUploadData.Update(sFileName)

            If mdlCommon.ValidateFilename(objUploadData.FileName, sType, "") = False Then Exit Sub

            ' The returned name may differ from the input: for a zip it is the last extracted
            ' entry, and that path is the one parsed and later sent to clients.
            sFileName = UncompressFileifRequired(sFileName)

            ReadSpanFileNEW(sFileName, Seg, sPreSP, sType, frmScripMast, objUploadData)

        Catch ex As Exception

            ClassLibrary.ErrorLog(ex)

        End Try

    End Sub


    ''' <summary>
    ''' Runs the whole import for one segment in a fixed order, since later steps read what earlier
    ''' ones stored. Futures first fill contract details and expiries; options add strikes and risk
    ''' arrays; ccDef spreads and phyPf prices update contract details; then the buffers are
    ''' flushed, the database is swapped, margins are recalculated and clients are notified. A
    ''' missing file only shows a message box; any other failure is logged and stops the remaining
    ''' steps.
    ''' </summary>
    Public Sub ReadSpanFileNEW(ByVal sFileName As String, ByVal Seg As xHawkEyeStructures.Custom.ExchSegment, ByVal sPreSP As String, ByVal stype As String, ByVal frmScripMast As frmScripMastImport, ByVal objUploadData As clsUploadData)

        Dim sText As String
        Try

            Dim sST As Date = Now

            If System.IO.File.Exists(sFileName) Then

                ' FileShare.ReadWrite lets the read succeed while another process still holds the
                ' file open for writing.
                Dim fsData As New System.IO.FileStream(sFileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                Dim srData As New System.IO.StreamReader(fsData)

                sText = srData.ReadToEnd()

                srData.Close()
                fsData.Close()

                Dim oADO As New ClassLibrary.clsADO
                m_Seg = Seg


                ' Optional preparation procedure named by the caller; it receives the segment as
                ' @Seg and runs before anything is read or cleared.
                If sPreSP <> "" Then
                    oADO.BuildNewSQLCommand(sPreSP)
                    oADO.AddParameterToSQLCommand(SqlDbType.Int, "@Seg", Seg, ParameterDirection.Input)
                    oADO.ExecuteStoredProcedure(g_sConnStr, Nothing)
                End If

                ' This check gates all database buffering below: the temp tables are emptied and
                ' the row buffers are loaded only when SPAN_RiskArray exists.
                g_SPANSpreadExist = oADO.TableExists("SPAN_RiskArray", g_sConnStr)

                If g_SPANSpreadExist = True Then
                    oADO.ExecuteNonQuery("TRUNCATE TABLE SPAN_RiskArrayTemp", g_sConnStr)
                    oADO.ExecuteNonQuery("TRUNCATE TABLE SPAN_SpreadTemp", g_sConnStr)
                    ' WHERE 1=0 returns no rows but gives the column layout, so the buffers start
                    ' empty with the target tables' columns (a1, a2 and so on).
                    Dim SPANSQL As String = "SELECT * FROM SPAN_RiskArray WHERE 1=0"
                    m_dtRiskArray = oADO.GetDataTable(SPANSQL, g_sConnStr)
                    SPANSQL = "SELECT * FROM SPAN_Spread WHERE 1=0"
                    m_dtSpreads = oADO.GetDataTable(SPANSQL, g_sConnStr)
                End If

                If Not IsNothing(frmScripMast) Then frmScripMast.UpdateStatus("Reading Futures...")

                '**************Calling of function to read the futures****************************

                Dim dt As DataTable
                ' Only NCOMM has two layouts. A file containing <BMS> goes through the
                ' contract-master futures parser. Any other NCOMM file is treated as spread-only:
                ' ReadSpreadInfo handles it and the method returns at once, skipping the options,
                ' the database swap, margin recalculation and notifications.
                If True AndAlso Seg = xHawkEyeStructures.Custom.ExchSegment.NCOMM Then
                    If sText.Contains("<BMS>") = True Then
                        dt = ReadFuturesInfoNew(sText)

                    Else
                        ReadSpreadInfo(sText)
                        Exit Sub

                    End If

                Else
                    ' All other segments use the futPf/fut layout; the returned table holds one
                    ' row per distinct portfolio and expiry.
                    dt = ReadFuturesInfo(sText)

                End If

                ' Writes SPAN/SPANNEW and runs the ScripMaster procedure only when dt has rows, so
                ' a file without futures leaves those tables untouched.
                UpdateSPAN2DB(dt, sFileName, Seg, stype)
                '****************Read the Options into the hash table*************************
                If Not IsNothing(frmScripMast) Then frmScripMast.UpdateStatus("Reading Options...")
                ReadOptionsInfo(sText, frmScripMast)
                ' Besides the default oopPf blocks, commodity segments also read oofPf and BSE
                ' segments read ooePf; the same helpers fill the same shared tables for each kind.
                If m_Seg = xHawkEyeStructures.Custom.ExchSegment.MCXComm OrElse m_Seg = xHawkEyeStructures.Custom.ExchSegment.NCOMM OrElse m_Seg = xHawkEyeStructures.Custom.ExchSegment.NSECOMM Then
                    ReadOptionsInfo(sText, frmScripMast, "oofPf")
                ElseIf m_Seg = xHawkEyeStructures.Custom.ExchSegment.BSEFNO OrElse m_Seg = xHawkEyeStructures.Custom.ExchSegment.BSECURR OrElse m_Seg = xHawkEyeStructures.Custom.ExchSegment.BSECOMM Then
                    ReadOptionsInfo(sText, frmScripMast, "ooePf")
                End If
                '*******************************END**************************************

                ReadCCDefInfo(sText, Seg)
                ReadPhyPfInfo(sText)

                ' This final flush pushes rows added since the last 500-row flush. It must come
                ' before the delete/insert below, which replaces this segment's rows in the main
                ' tables with the whole temp contents; the temp tables were truncated at the
                ' start, so they hold only this upload.
                If g_SPANSpreadExist Then

                    UpdateSPANData()
                End If

                'Save the SPAN data into the database
                oADO.ExecuteNonQuery("DELETE FROM SPAN_RiskArray WHERE segment=" & Seg, g_sConnStr)
                oADO.ExecuteNonQuery("DELETE FROM SPAN_Spread WHERE segment=" & Seg, g_sConnStr)
                oADO.ExecuteNonQuery("INSERT INTO SPAN_RiskArray SELECT * FROM SPAN_RiskArrayTemp", g_sConnStr)
                oADO.ExecuteNonQuery("INSERT INTO SPAN_Spread SELECT * FROM SPAN_SpreadTemp", g_sConnStr)

                ' Strike lists are sorted on a separate thread that is started but not waited for,
                ' so the margin calculation below can begin before sorting ends.
                Dim t As New Threading.Thread(AddressOf SortData)
                t.Start()

                If Not IsNothing(frmScripMast) Then frmScripMast.UpdateStatus("Calculating SPAN Exposure Margin...")
                ' Recalculates margins for the whole segment from the freshly loaded tables; the
                ' two updates after it turn NULL initial margins into 0.
                RMS.mdlSPANNEW.CalcSpanExp(m_Seg, True, False, "", 0, RMS.mdlSPANNEW.eProdType.Self, "")

                sText = "UPDATE spanexposuremgnNEW SET initspanmgn=0 WHERE initspanmgn IS NULL"
                oADO.ExecuteNonQuery(sText, g_sConnStr)

                sText = "UPDATE spanexposuremgnNEW SET initexpmgn=0 WHERE initexpmgn IS NULL"
                oADO.ExecuteNonQuery(sText, g_sConnStr)

                ' Server-side follow-up after the upload, run only after the margin table has been
                ' cleaned.
                oADO.BuildNewSQLCommand("PROC_PostSPANUpload")
                oADO.ExecuteStoredProcedure(g_sConnStr, Nothing)

                oADO = Nothing
                Dim sSpanSpd As TimeSpan = Now.Subtract(sST)

                If Not IsNothing(frmScripMast) Then frmScripMast.UpdateStatus("SPAN File Uploaded Successfully")
                '' Send msg to client that client has to refresh their PF PL
                If Not g_ofrmServerStatus Is Nothing Then
                    ' Status updates and client messages go out only after the database and
                    ' margins are current, so clients that refresh see the new values.
                    g_ofrmServerStatus.SRVStatus = frmServerStatus.UpdateSRVStatus.Span
                    g_ofrmServerStatus.ServerStatusUpdate()
                End If

                '' send msg to xHawk client that SPAN file is uploaded on server.
                xHawkEyeServer.mdlReq_xHawkEye.updateSpanDetails(New xHawkEyeStructures.mdlStructures.stUploadFileDetails() With {.FileName = objUploadData.FileName, .Expiry = ClassLibrary.SecondsFrom1980(Now), .Segment = stype, .SendComplete = 0}, stype)

                xHawkEyeServer.mdlReq_xHawkEye.SendSpanStatus(0, xHawkEyeStructures.mdlStructures.MessageCodes.Span, stype)

                'Send SPAN file path to subscribed clients
                SPAN.SendSpanDetails2Users(stype, sFileName)

                ' Flags the matching auto-process object by segment: FNO sets the NSEFNO one, FNSe
                ' the NSECURR one, NCOMM the NCDEX one, and the others by their own names; objects
                ' that do not exist are skipped.
                If Not IsNothing(g_oClsAutoProcessNSEFNO) AndAlso m_Seg = xHawkEyeStructures.Custom.ExchSegment.FNO Then
                    g_oClsAutoProcessNSEFNO.isSpanUploadDn = True
                End If
                If Not IsNothing(g_oClsAutoProcessNSECURR) AndAlso m_Seg = xHawkEyeStructures.Custom.ExchSegment.FNSe Then
                    g_oClsAutoProcessNSECURR.isSpanUploadDn = True
                End If
                If Not IsNothing(g_oClsAutoProcessMCXComm) AndAlso m_Seg = xHawkEyeStructures.Custom.ExchSegment.MCXComm Then
                    g_oClsAutoProcessMCXComm.isSpanUploadDn = True
                End If
                If Not IsNothing(g_oClsAutoProcessMCXCURR) AndAlso m_Seg = xHawkEyeStructures.Custom.ExchSegment.MCXCURR Then
                    g_oClsAutoProcessMCXCURR.isSpanUploadDn = True
                End If
                If Not IsNothing(g_oClsAutoProcessNCDEX) AndAlso m_Seg = xHawkEyeStructures.Custom.ExchSegment.NCOMM Then
                    g_oClsAutoProcessNCDEX.isSpanUploadDn = True
                End If
                If Not IsNothing(g_oClsAutoProcessNSECOMM) AndAlso m_Seg = xHawkEyeStructures.Custom.ExchSegment.NSECOMM Then
                    g_oClsAutoProcessNSECOMM.isSpanUploadDn = True
                End If
                If Not IsNothing(g_oClsAutoProcessBSECOMM) AndAlso m_Seg = xHawkEyeStructures.Custom.ExchSegment.BSECOMM Then
                    g_oClsAutoProcessBSECOMM.isSpanUploadDn = True
                End If
                If Not IsNothing(g_oClsAutoProcessBSECURR) AndAlso m_Seg = xHawkEyeStructures.Custom.ExchSegment.BSECURR Then
                    g_oClsAutoProcessBSECURR.isSpanUploadDn = True
                End If

            Else
                MsgBox("File Does not exists:" & sFileName)
            End If
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Replaces this segment's rows in both SPAN and SPANNEW with the same futures table, then runs
    ''' the ScripMaster procedure. Nothing happens when dt is Nothing or empty, so older rows stay
    ''' in place. m_Seg is used for the deletes and seg for the procedure; they match because
    ''' ReadSpanFileNEW sets m_Seg from Seg first.
    ''' </summary>
    Private Sub UpdateSPAN2DB(ByVal dt As DataTable, ByVal sFileName As String, ByVal seg As xHawkEyeStructures.Custom.ExchSegment, ByVal sType As String)
        Try

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim ocla As New ClassLibrary.clsADO

                ocla.ExecuteNonQuery("delete from SPAN where seg = " & m_Seg, g_sConnStr)
                ' The same DataTable is bulk-copied twice, once into each table, so both tables
                ' must accept its columns (ScripName, LotSize, ClosePrice, SPANMgnPerLot,
                ' ExpMgnPerLot, seg, Expirydt).
                ocla.BulkCopy(dt, "SPAN", g_sConnStr, 300, 500)

                ocla = New ClassLibrary.clsADO

                ocla.ExecuteNonQuery("delete from SPANNEW where seg = " & m_Seg, g_sConnStr)
                ocla.BulkCopy(dt, "SPANNEW", g_sConnStr, 300, 500)

                UpdateScripMaster(sFileName, seg, sType)

            End If

        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub
    Public Sub UpdateScripMaster(ByVal sFileName As String, ByVal Seg As xHawkEyeStructures.Custom.ExchSegment, ByVal sType As String)
        Try
            Dim ocla As New ClassLibrary.clsADO
            ocla.BuildNewSQLCommand("Proc_SPANImportNew")

            ' Keeps the text after the last backslash, for example "D:\in\file.spn" gives
            ' "file.spn". With no backslash, LastIndexOf returns -1 and the whole name is kept.
            Dim sUpdFn As String = sFileName.Substring(sFileName.LastIndexOf("\") + 1)
            ocla.AddParameterToSQLCommand(SqlDbType.VarChar, "@FName", sUpdFn, ParameterDirection.Input)
            If xHawkEyeDataLayer.isParameterExists("Proc_SPANImportNew", "@seg", g_sConnStr) Then ocla.AddParameterToSQLCommand(SqlDbType.Int, "@Seg", Seg, ParameterDirection.Input)
            If xHawkEyeDataLayer.isParameterExists("Proc_SPANImportNew", "@type", g_sConnStr) Then ocla.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", sType, ParameterDirection.Input)
            ocla.ExecuteStoredProcedure(g_sConnStr, Nothing)
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)

        End Try

    End Sub
    ''' <summary>
    ''' Sorts each strike-price list in RMS.mdlFNORMS.htStrikePrices ascending. UpdateStrikePrices
    ''' appends strikes in file order, so the lists are unordered until this runs. The state
    ''' argument is not used.
    ''' </summary>
    Private Sub SortData(ByVal state As Object)
        Try
            Dim objStrikePrices As New xSPAN.mdlCommon.StrikePrices
            Dim LSPs() As Single
            Dim Keys As Collections.ICollection = RMS.mdlFNORMS.htStrikePrices.Keys
            ' The keys are copied to an array first because assigning Item while enumerating the
            ' Hashtable's Keys collection would end the enumeration with an exception.
            Dim sKeys(Keys.Count - 1) As String
            Keys.CopyTo(sKeys, 0)
            For i As Integer = 0 To sKeys.Length - 1
                objStrikePrices = RMS.mdlFNORMS.htStrikePrices.Item(sKeys(i))
                LSPs = objStrikePrices.StrikePrice
                Array.Sort(LSPs)
                objStrikePrices.StrikePrice = LSPs
                RMS.mdlFNORMS.htStrikePrices.Item(sKeys(i)) = objStrikePrices
            Next
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the futPf/fut layout. For each fut it takes the expiry, the first &lt;d&gt; as delta,
    ''' the first &lt;p&gt; as settlement price and every &lt;a&gt; as the risk array. It stores
    ''' them under portfolio &amp; expiry &amp; "F0" and adds one futures row to the returned table.
    ''' A value that does not convert to Single stops the whole loop; the rows collected so far are
    ''' still returned.
    ''' </summary>
    Private Function ReadFuturesInfo(ByVal sText As String) As DataTable
        Dim dt As New DataTable

        Try
            Dim colFutPf As MatchCollection
            Dim futPf As Match
            colFutPf = GetMatchColl(sText, "futPf")

            For Each futPf In colFutPf
                Dim colFut As MatchCollection = GetMatchColl(futPf.Value, "fut")
                Dim colPFCode As MatchCollection = GetMatchColl(futPf.Value, "pfCode")
                ' colPFCode(0) assumes each futPf has a pfCode; "&amp;" is decoded so keys hold a
                ' plain ampersand.
                Dim sPFCode As String = colPFCode(0).Value.Replace("<pfCode>", "").Replace("</pfCode>", "")
                sPFCode = sPFCode.Replace("&amp;", "&")
                ' Futures keys always carry the segment suffix, for example pfCode "ABC" becomes
                ' "ABC_" followed by the segment value, so equal codes from different segments
                ' stay apart.
                sPFCode = sPFCode & "_" & m_Seg

                Dim fut As Match
                For Each fut In colFut
                    Dim sContract As String = String.Empty
                    Dim strsettle As String = "setlDate"

                    If m_Seg = xHawkEyeStructures.Custom.ExchSegment.NCOMM Then
                        strsettle = "setlDate"
                    End If
                    ' FNO and MCXComm files carry the futures expiry in <pe>; other segments use
                    ' <setlDate>.
                    If m_Seg = xHawkEyeStructures.Custom.ExchSegment.FNO OrElse m_Seg = xHawkEyeStructures.Custom.ExchSegment.MCXComm Then
                        strsettle = "pe"   ' dont remove this code
                    End If


                    Dim ColExpDt As MatchCollection = GetMatchColl(fut.Value, strsettle)

                    sContract = ColExpDt(0).Value.Replace("<" & strsettle & ">", "").Replace("</" & strsettle & ">", "")

                    ' A holiday-moved expiry is swapped for its new date before it becomes part of
                    ' any key, so futures and options of the same contract share one expiry
                    ' string.
                    sContract = GetProperExpiry(sContract)   'to maintain the unique address for Contract

                    UpdateExpiry(sPFCode, sContract)

                    Dim colD As MatchCollection = GetMatchColl(fut.Value, "d")
                    Dim sngDelta As Single = colD(0).Value.Replace("<d>", "").Replace("</d>", "")

                    ' An exact <p> pattern is used here because GetExpr("p") would also open on
                    ' tags such as <pfCode>, whose name merely starts with p.
                    Dim col_p As MatchCollection = Regex.Matches(fut.Value, "<p>(.*?)</p>", RegexOptions.IgnoreCase Or RegexOptions.Multiline Or RegexOptions.Singleline)


                    Dim sngSetlPr As Single = col_p(0).Value.Replace("<p>", "").Replace("</p>", "")

                    Dim ColRA As MatchCollection = GetMatchColl(fut.Value, "a")
                    Dim sngA(ColRA.Count - 1) As Single
                    For i As Integer = 0 To ColRA.Count - 1
                        sngA(i) = ColRA(i).Value.Replace("<a>", "").Replace("</a>", "")
                    Next

                    ' Risk-array key example: portfolio "ABC_3" and expiry "20110421" give
                    ' "ABC_320110421F0". Option keys below add the option type and strike instead
                    ' of "F0".
                    UpdateRiskArrays(sPFCode & sContract & "F0", sngA, 0, sngDelta, sngSetlPr)
                    UpdateDt(dt, sPFCode, sngSetlPr, sngA, sContract)

                    ' Futures rows go into the spread-table buffer with CPType "F", strike 0 and
                    ' an ANOV value of 0.
                    If g_SPANSpreadExist Then UpdateDtRiskArray(sPFCode, sContract, "F", 0, sngA, 0, sngDelta, sngSetlPr)
                Next

            Next
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)

        End Try
        Return dt
    End Function
    ''' <summary>
    ''' Builds a map from scrip code to a Single array, one element per RSK_ARY block, in the order
    ''' the blocks appear. For example, three blocks for token 101 with SCN_VAL 5, -2 and 7 give {5,
    ''' -2, 7}. A token name is resolved first through xSPAN.g_htNMTokens and then as a plain
    ''' number; blocks that resolve to 0 are skipped.
    ''' </summary>
    Private Function getAllRiskArray(ByVal sText As String) As Hashtable
        Dim colRskArr As MatchCollection
        Dim rskArr As Match
        Dim htTokenVal As New Hashtable
        Try
            ''RSK_ARY
            colRskArr = GetMatchColl(sText, "RSK_ARY")

            For Each rskArr In colRskArr

                Dim colcntrSymbol As MatchCollection
                colcntrSymbol = GetMatchColl(rskArr.Value, "TOKN_NM")

                Dim ScripCode As UInteger = 0
                Dim sdata As String = colcntrSymbol(0).Value.Replace("<TOKN_NM>", "").Replace("</TOKN_NM>", "")
                If xSPAN.g_htNMTokens.Contains(sdata) Then ScripCode = ClassLibrary.Conv2UInt(xSPAN.g_htNMTokens(sdata))

                Dim sTokens() As String
                ReDim sTokens(xSPAN.g_htNMTokens.Count - 1)
                xSPAN.g_htNMTokens.Keys.CopyTo(sTokens, 0)

                ' Fallback when the name is not in the token map: the name itself is read as a
                ' number, so "34214" gives 34214 and non-numeric text gives 0.
                If ScripCode = 0 Then ScripCode = ClassLibrary.Conv2UInt(ClassLibrary.Conv2Int(sdata))

                If ScripCode = 0 Then
                    Continue For
                End If

                If htTokenVal.Contains(ScripCode) Then
                    Dim TokensVal() As Single = htTokenVal(ScripCode)
                    Dim colTokenVal As MatchCollection
                    colTokenVal = GetMatchColl(rskArr.Value, "SCN_VAL")

                    Dim sTokenVal As Single = colTokenVal(0).Value.Replace("<SCN_VAL>", "").Replace("</SCN_VAL>", "")
                    ' Grows the array by one and writes the new value into the last slot, keeping
                    ' file order.
                    ReDim Preserve TokensVal(TokensVal.Length)
                    TokensVal(TokensVal.Length - 1) = sTokenVal
                    htTokenVal(ScripCode) = TokensVal

                Else
                    Dim colTokenVal As MatchCollection
                    colTokenVal = GetMatchColl(rskArr.Value, "SCN_VAL")

                    Dim sTokenVal As Single = colTokenVal(0).Value.Replace("<SCN_VAL>", "").Replace("</SCN_VAL>", "")

                    ' TokensVal(0) declares a one-element array, the first scenario value for this
                    ' token.
                    Dim TokensVal(0) As Single

                    TokensVal(TokensVal.Length - 1) = sTokenVal
                    htTokenVal.Add(ScripCode, TokensVal)

                End If


            Next
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
        Return htTokenVal
    End Function

#Region "  FUTURES  "
    ''' <summary>
    ''' Reads the contract-master layout (CNTR_LTP blocks) used by NCOMM files containing
    ''' &lt;BMS&gt;. It depends on m_htContractInfo already holding each scrip code's name and
    ''' expiry; contracts missing from it are skipped. Risk arrays come from getAllRiskArray rather
    ''' than from the CNTR_LTP block itself.
    ''' </summary>
    Private Function ReadFuturesInfoNew(ByVal sText As String) As DataTable
        Dim htNumDeNum As New Hashtable
        Dim Oinstru As ContractInfo

        Dim dt As New DataTable

        Try
            Dim htTokenVal As Hashtable
            htTokenVal = getAllRiskArray(sText)

            Dim colcntr_LTP As MatchCollection
            colcntr_LTP = GetMatchColl(sText, "CNTR_LTP")

            Dim cntr_LTP As Match
            For Each cntr_LTP In colcntr_LTP

                Dim colcntrSymbol As MatchCollection
                colcntrSymbol = GetMatchColl(cntr_LTP.Value, "OCM_SMBL")

                Dim TokenNm As MatchCollection
                TokenNm = GetMatchColl(cntr_LTP.Value, "TOKN_NM")

                Dim ScripCode As UInteger = 0
                Dim sdata As String = TokenNm(0).Value.Replace("<TOKN_NM>", "").Replace("</TOKN_NM>", "")
                ' The token name resolves to a scrip code the same way as in getAllRiskArray, so
                ' both maps use the same keys.
                If xSPAN.g_htNMTokens.Contains(sdata) Then ScripCode = ClassLibrary.Conv2UInt(xSPAN.g_htNMTokens(sdata))

                If ScripCode = 0 Then ScripCode = ClassLibrary.Conv2UInt(ClassLibrary.Conv2Int(sdata))

                If ScripCode = 0 Then
                    Continue For
                End If

                Dim lPE As String = ""
                Dim sName As String = String.Empty

                ' Only contracts known from the contract master or ScripMaster are processed;
                ' others produce no row and no risk array.
                If m_htContractInfo.Contains(ScripCode) Then

                    Oinstru = New ContractInfo
                    Oinstru = m_htContractInfo.Item(ScripCode)
                    sName = Oinstru.Name
                    lPE = Oinstru.Expiry
                    sName = sName.Replace("&amp;", "&")

                    ' The expiry was stored as yyyyMMdd by the contract loaders; it is passed
                    ' through the holiday map like expiries read from the file.
                    lPE = GetProperExpiry(lPE)

                    UpdateExpiry(sName, lPE)


                    Dim cntrLTP As MatchCollection
                    cntrLTP = GetMatchColl(cntr_LTP.Value, "LTP")

                    Dim sngSetlPr As Single = cntrLTP(0).Value.Replace("<LTP>", "").Replace("</LTP>", "")


                    Dim colCntrDel As MatchCollection
                    colCntrDel = GetMatchColl(cntr_LTP.Value, "DLT")

                    Dim sngDelta As Single = colCntrDel(0).Value.Replace("<DLT>", "").Replace("</DLT>", "")

                    ' Starts as an empty array, so a contract without RSK_ARY blocks is still
                    ' stored, with a zero-length risk array.
                    Dim tokenVal(-1) As Single
                    If htTokenVal.Contains(ScripCode) Then
                        tokenVal = htTokenVal.Item(ScripCode)
                    End If

                    Dim currIMMultiplier As MatchCollection
                    currIMMultiplier = GetMatchColl(cntr_LTP.Value, "OCM_IM_MULT")
                    Dim sIMMultiplier As Double = CSng(currIMMultiplier(0).Value.Replace("<OCM_IM_MULT>", "").Replace("</OCM_IM_MULT>", ""))
                    Dim sneyNum As Double = sngSetlPr
                    Dim dblneyDeNum As Double = Oinstru.dblDeNum
                    Dim dbldneyNum As Double = Oinstru.dblNum

                    ' htNumDeNum keeps the first LTP seen for each underlying name in this call,
                    ' so every later contract of that name uses the first contract's LTP for its
                    ' spread value.
                    If htNumDeNum.Contains(sName) Then
                        sneyNum = htNumDeNum.Item(sName)

                    Else
                        htNumDeNum.Add(sName, sneyNum)
                    End If


                    UpdateRiskArrays(sName & lPE & "F0", tokenVal, 0, sngDelta, sngSetlPr)

                    UpdateDt(dt, sName, sngSetlPr, tokenVal, lPE)  'sngSetlPr - same time used for MCX futures price.
                    If m_Seg = xHawkEyeStructures.Custom.ExchSegment.FNO Then UpdateDtFNO(dt, sName, sngSetlPr, tokenVal, lPE)  'sngSetlPr - same time used for MCX futures price.
                    If g_SPANSpreadExist Then UpdateDtRiskArray(sName, lPE, "F", 0, tokenVal, 0, sngDelta, sngSetlPr)

                    ' The spread value is the IM multiplier times the first LTP, divided by 100
                    ' and rounded to 2 places; for example 5 and 2000 give 100. sngDelta is reused
                    ' for this after the risk rows have been written.
                    sngDelta = CSng(Math.Round(sIMMultiplier * sneyNum / 100, 2))
                    UpdateDtSpreads(sName, sngDelta, 0, sneyNum, sIMMultiplier)

                    UpdateContDet(sName, sngDelta, 0, sIMMultiplier)

                    ' The contract's LTP is stored back into the map; ReadSpreadInfo later uses it
                    ' as the price for spread values.
                    Oinstru.dblLTP = sngSetlPr
                    m_htContractInfo.Item(ScripCode) = Oinstru

                End If
            Next
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try

        Return dt
    End Function

#End Region
    ''' <summary>
    ''' Handles the NCOMM spread-only file. It first loads the contract master from the file into
    ''' m_htContractInfo and m_htUnderlyingInfo. Then, for each OPM_CNTR_MSTR, it sets the IM
    ''' multiplier on every contract of that symbol and stores a spread value built from a kept LTP.
    ''' Because the LTPs come from the persistent map, they are the ones left by an earlier BMS
    ''' upload or 0.
    ''' </summary>
    Private Sub ReadSpreadInfo(ByVal sText As String)
        Try
            ' Must run first: the lookups below need the symbol-to-token lists and contract
            ' entries it builds.
            getAllContractInfo(sText)

            Dim colcntr_Mstr As MatchCollection
            colcntr_Mstr = GetMatchColl(sText, "OPM_CNTR_MSTR")
            Dim FinSngDelta As Single = 0
            Dim sngDelta As Single = 0

            For Each cntr_Mstr As Match In colcntr_Mstr
                Dim colcntrSymbol As MatchCollection
                colcntrSymbol = GetMatchColl(cntr_Mstr.Value, "OCM_SMBL")
                Dim sscriptCode As String
                sscriptCode = colcntrSymbol(0).Value.Replace("<OCM_SMBL>", "").Replace("</OCM_SMBL>", "")

                Dim ImMult As Double = 0
                Dim dblLTP As Double = 0
                Dim dblNeyNum As Double = 0
                Dim dblDeNum As Double = 0

                ' Adds the same "_segment" suffix that getAllContractInfo uses for NCOMM, so
                ' getTokens finds the symbol's token list.
                sscriptCode = sscriptCode & "_" & m_Seg

                Dim colIMMultiplier As MatchCollection
                colIMMultiplier = GetMatchColl(cntr_Mstr.Value, "OCM_IM_MULT")

                ImMult = ClassLibrary.Conv2Dbl(colIMMultiplier(0).Value.Replace("<OCM_IM_MULT>", "").Replace("</OCM_IM_MULT>", ""))
                dblLTP = 1

                Dim tokenVal() As UInteger = getTokens(sscriptCode)
                Dim Oinstru As New ContractInfo
                Dim bPriceFound As Boolean = False

                ' getTokens returns a zero-length array for an unknown symbol, so such a symbol
                ' changes nothing and stores no spread.
                If Not IsNothing(tokenVal) AndAlso tokenVal.Length > 0 Then
                    For i As Integer = 0 To tokenVal.Length - 1
                        If m_htContractInfo.Contains(tokenVal(i)) Then
                            Oinstru = m_htContractInfo.Item(tokenVal(i))

                            ' Only the first known contract supplies the LTP and
                            ' numerator/denominator; the multiplier is still written to every
                            ' contract of the symbol.
                            If bPriceFound = False Then
                                dblLTP = Oinstru.dblLTP
                                dblDeNum = Oinstru.dblDeNum
                                dblNeyNum = Oinstru.dblNum
                            End If
                            Oinstru.IMMult = ImMult

                            m_htContractInfo.Item(tokenVal(i)) = Oinstru
                            bPriceFound = True
                        Else
                            ' A token missing from the map is added with whatever Oinstru holds at
                            ' that point (a fresh entry, or the previous token's data) plus this
                            ' multiplier.
                            Oinstru.IMMult = ImMult
                            m_htContractInfo.Add(tokenVal(i), Oinstru)
                        End If
                    Next
                End If
                If bPriceFound Then
                    FinSngDelta = 0
                    ' The spread value is the IM multiplier times the LTP, divided by 100 and
                    ' rounded to 2 places; for example 4.5 and 1200 give 54. With an LTP of 0 the
                    ' value is 0.
                    sngDelta = CSng(Math.Round(ImMult * dblLTP / 100, 2))
                    If m_htSpread.Contains(sscriptCode) Then
                        m_htSpread.Item(sscriptCode) = sngDelta
                    Else
                        m_htSpread.Add(sscriptCode, sngDelta)
                    End If


                    UpdateContDet(sscriptCode, sngDelta, FinSngDelta, ImMult)

                    'updates the datattable with the hashtable data
                    UpdateDtSpreads(sscriptCode, sngDelta, FinSngDelta, dblLTP, ImMult)

                End If
            Next
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Variant of ReadSpreadInfo that reads OPM_LEG_PRIO blocks instead. It uses only rows whose
    ''' OLP_LEG1 is 1 and adds the segment suffix only for MCXComm and NCOMM; the rest of the logic
    ''' is the same.
    ''' </summary>
    Private Sub ReadSpreadInfo_old(ByVal sText As String)
        Try
            getAllContractInfo(sText)

            Dim colcntr_Mstr As MatchCollection
            colcntr_Mstr = GetMatchColl(sText, "OPM_LEG_PRIO")
            Dim FinSngDelta As Single = 0
            Dim sngDelta As Single = 0

            For Each cntr_Mstr As Match In colcntr_Mstr
                Dim colcntrSymbol As MatchCollection
                colcntrSymbol = GetMatchColl(cntr_Mstr.Value, "OLP_SMBL")
                Dim sscriptCode As String
                sscriptCode = colcntrSymbol(0).Value.Replace("<OLP_SMBL>", "").Replace("</OLP_SMBL>", "")
                Dim sLeg1 As MatchCollection
                sLeg1 = GetMatchColl(cntr_Mstr.Value, "OLP_LEG1")
                Dim dblleg As Double
                dblleg = ClassLibrary.Conv2Int(sLeg1(0).Value.Replace("<OLP_LEG1>", "").Replace("</OLP_LEG1>", ""))

                Dim ImMult As Double = 0
                Dim dblLTP As Double = 0
                Dim dblNeyNum As Double = 0
                Dim dblDeNum As Double = 0

                ' OLP_LEG1 is read as an integer, so only rows whose leg value converts to 1 are
                ' processed.
                If dblleg = 1 Then

                    If m_Seg = xHawkEyeStructures.Custom.ExchSegment.MCXComm OrElse m_Seg = xHawkEyeStructures.Custom.ExchSegment.NCOMM Then

                        sscriptCode = sscriptCode & "_" & m_Seg


                    End If

                    Dim colIMMultiplier As MatchCollection
                    colIMMultiplier = GetMatchColl(cntr_Mstr.Value, "OLP_IM_MULT")


                    ImMult = ClassLibrary.Conv2Dbl(colIMMultiplier(0).Value.Replace("<OLP_IM_MULT>", "").Replace("</OLP_IM_MULT>", ""))
                    dblLTP = 1

                    Dim tokenVal() As UInteger = getTokens(sscriptCode)
                    Dim Oinstru As New ContractInfo
                    Dim bPriceFound As Boolean = False

                    If Not IsNothing(tokenVal) AndAlso tokenVal.Length > 0 Then
                        For i As Integer = 0 To tokenVal.Length - 1
                            If m_htContractInfo.Contains(tokenVal(i)) Then
                                Oinstru = m_htContractInfo.Item(tokenVal(i))

                                If bPriceFound = False Then
                                    dblLTP = Oinstru.dblLTP
                                    dblDeNum = Oinstru.dblDeNum
                                    dblNeyNum = Oinstru.dblNum
                                End If
                                Oinstru.IMMult = ImMult

                                m_htContractInfo.Item(tokenVal(i)) = Oinstru
                                bPriceFound = True
                            Else
                                Oinstru.IMMult = ImMult
                                m_htContractInfo.Add(tokenVal(i), Oinstru)
                            End If
                        Next
                    End If
                    If bPriceFound Then
                        FinSngDelta = 0
                        sngDelta = CSng(Math.Round(ImMult * dblLTP / 100, 2))
                        If m_htSpread.Contains(sscriptCode) Then
                            m_htSpread.Item(sscriptCode) = sngDelta
                        Else
                            m_htSpread.Add(sscriptCode, sngDelta)
                        End If


                        UpdateContDet(sscriptCode, sngDelta, FinSngDelta, ImMult)

                        'updates the datattable with the hashtable data
                        UpdateDtSpreads(sscriptCode, sngDelta, FinSngDelta, dblLTP, ImMult)

                    End If

                End If
            Next
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills m_htContractInfo and m_htUnderlyingInfo from the file's OPM_CNTR_MSTR blocks, using
    ''' the sample block shown below. Each block's scrip code gets its symbol, its expiry as
    ''' yyyyMMdd, and its numerator and denominator; an LTP already in the map is kept.
    ''' </summary>
    Private Sub getAllContractInfo(ByVal sText As String)
        Dim colcntr_Mstr As MatchCollection
        Dim cntr_Mstr As Match
        Try
            colcntr_Mstr = GetMatchColl(sText, "OPM_CNTR_MSTR")
            For Each cntr_Mstr In colcntr_Mstr
                '-----------------------------------------
                '<OCM_SMBL>FNC APR WK5 2510 PE </OCM_SMBL>
                '<OCM_TOKN_NM>34214              </OCM_TOKN_NM>
                '<OCM_MF_NMR>          15</OCM_MF_NMR>
                '<OCM_MF_DMR>          20</OCM_MF_DMR>
                '<OCM_IM_MULT>0.044489</OCM_IM_MULT>
                '<OCM_EXP_DT>21 APR 2011</OCM_EXP_DT>
                '-----------------------------------------

                Dim colcntrSymbol As MatchCollection
                colcntrSymbol = GetMatchColl(cntr_Mstr.Value, "OCM_TOKN_NM")

                Dim ScripCode As UInteger = 0
                ' Need to get ScripCode from TokenName
                Dim sdata As String = colcntrSymbol(0).Value.Replace("<OCM_TOKN_NM>", "").Replace("</OCM_TOKN_NM>", "")   ''TokenName
                If xSPAN.g_htNMTokens.ContainsKey(sdata) Then ScripCode = ClassLibrary.Conv2UInt(xSPAN.g_htNMTokens(sdata))

                ' Same token resolution as the other contract readers: first the name map, then
                ' the name as a number; 0 means the block is skipped.
                If ScripCode = 0 Then ScripCode = ClassLibrary.Conv2UInt(ClassLibrary.Conv2Int(sdata))

                If ScripCode = 0 Then
                    Continue For
                End If

                Dim sContract As String

                colcntrSymbol = GetMatchColl(cntr_Mstr.Value, "OCM_SMBL")
                sContract = colcntrSymbol(0).Value.Replace("<OCM_SMBL>", "").Replace("</OCM_SMBL>", "")

                Dim expiry As String
                expiry = String.Empty

                Dim colExpiryDate As MatchCollection
                colExpiryDate = GetMatchColl(cntr_Mstr.Value, "OCM_EXP_DT")
                ' The date text, for example "21 APR 2011", is converted and reformatted to
                ' "20110421", the yyyyMMdd form used in all keys.
                Dim dtExpDt As Date = ClassLibrary.Conv2Date(colExpiryDate(0).Value.Replace("<OCM_EXP_DT>", "").Replace("</OCM_EXP_DT>", ""))  '' "10 aug 2011"
                expiry = dtExpDt.ToString("yyyyMMdd")

                colExpiryDate = GetMatchColl(cntr_Mstr.Value, "OCM_MF_NMR")
                Dim dblConNey As Double = ClassLibrary.Conv2Dbl(colExpiryDate(0).Value.Replace("<OCM_MF_NMR>", "").Replace("</OCM_MF_NMR>", ""))

                colExpiryDate = GetMatchColl(cntr_Mstr.Value, "OCM_MF_DMR")
                Dim dblConDeNey As Double = ClassLibrary.Conv2Dbl(colExpiryDate(0).Value.Replace("<OCM_MF_DMR>", "").Replace("</OCM_MF_DMR>", ""))

                ' Only MCXComm and NCOMM symbols get the "_segment" suffix here, which must match
                ' the suffix added by ReadSpreadInfo.
                If m_Seg = xHawkEyeStructures.Custom.ExchSegment.MCXComm OrElse m_Seg = xHawkEyeStructures.Custom.ExchSegment.NCOMM Then

                    sContract = sContract & "_" & m_Seg

                End If

                ' -1 as the LTP tells UpdateContInfoHT to keep any stored LTP, so a reload of the
                ' master does not wipe prices.
                UpdateContInfoHT(ScripCode, sContract, expiry, dblConNey, -1, dblConDeNey)

                UpdateUnderlyingHT(sContract, ScripCode)
            Next

        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Adds a scrip code to the list for a contract name, skipping duplicates; the ArrayList is
    ''' created on first use.
    ''' </summary>
    Private Sub UpdateUnderlyingHT(ByVal sCont As String, ByVal TokenNM As UInteger)
        Try
            If m_htUnderlyingInfo.Contains(sCont) Then
                Dim tmpUndrlyng As New ArrayList
                tmpUndrlyng = m_htUnderlyingInfo.Item(sCont)
                If tmpUndrlyng.Contains(TokenNM) = False Then tmpUndrlyng.Add(TokenNM)
                m_htUnderlyingInfo.Item(sCont) = tmpUndrlyng

            Else
                Dim tmpUndrlyng As New ArrayList
                tmpUndrlyng.Add(TokenNM)
                m_htUnderlyingInfo.Add(sCont, tmpUndrlyng)
            End If

        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts or updates a contract entry. The name, expiry, numerator and denominator are always
    ''' overwritten; the LTP is written only when it is not -1. A new entry keeps IMMult at 0 until
    ''' a spread reader sets it.
    ''' </summary>
    Private Sub UpdateContInfoHT(ByVal TokenNM As UInteger, ByVal sCont As String, ByVal sExpiry As String, ByVal dblNum As Double, ByVal dblLTP As Double, ByVal dblDeNum As Double)
        Dim sInstrInfo As ContractInfo
        Try
            If m_htContractInfo.Contains(TokenNM) Then
                sInstrInfo = m_htContractInfo.Item(TokenNM)
                sInstrInfo.Name = sCont
                sInstrInfo.Expiry = sExpiry
                sInstrInfo.dblNum = dblNum
                If dblLTP <> -1 Then sInstrInfo.dblLTP = dblLTP
                sInstrInfo.dblDeNum = dblDeNum
                m_htContractInfo.Item(TokenNM) = sInstrInfo
            Else
                Dim sinstrInfo1 As New ContractInfo
                sinstrInfo1.Name = sCont
                sinstrInfo1.Expiry = sExpiry
                If dblLTP <> -1 Then sinstrInfo1.dblLTP = dblLTP
                sinstrInfo1.dblNum = dblNum
                sinstrInfo1.dblDeNum = dblDeNum
                m_htContractInfo.Add(TokenNM, sinstrInfo1)
            End If
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Looks up the spread value stored for a name; an unknown name returns 0.
    ''' </summary>
    Private Function getDeltaValue(ByVal sContract As String) As Single
        Dim Val As Single
        Try
            If m_htSpread.Contains(sContract) Then
                Val = m_htSpread.Item(sContract)
            End If
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
        Return Val
    End Function
    ''' <summary>
    ''' Returns the scrip codes listed for a contract name, or a zero-length array (Tok(-1)) when
    ''' the name is unknown, so callers can test Length instead of Nothing.
    ''' </summary>
    Private Function getTokens(ByVal sCont As String) As UInteger()
        Dim Tok(-1) As UInteger
        Try
            If m_htUnderlyingInfo.Contains(sCont) Then
                Dim tmpUndrlyng As New ArrayList
                tmpUndrlyng = m_htUnderlyingInfo.Item(sCont)
                ReDim Tok(tmpUndrlyng.Count - 1)
                tmpUndrlyng.CopyTo(Tok)
            End If
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
        Return Tok
    End Function

    ''' <summary>
    ''' Loads every ScripMaster contract into the same two maps used by the file readers. The key is
    ''' the trimmed name plus "_" plus the segment from GetSegment(Exch, ExchType), and the Expiry
    ''' value is converted from seconds-from-1980 into yyyyMMdd. Stored LTPs are kept.
    ''' </summary>
    Public Sub getAllContractInfo(ByVal State As Object)
        Try

            ' NULL numerators and denominators come back as 0 through isnull, so the Double
            ' assignments below do not fail on DBNull.
            Dim sSql As String = "SELECT SM.ScripCode, Name, Exch, ExchType, Expiry, isnull(Price_Numerator,0) Price_Numerator, isnull(Price_Denominator,0) Price_Denominator  FROM ScripMaster SM WITH (NOLOCK) INNER JOIN ScripmasterDetails SD WITH (NOLOCK) ON SM.Scripcode=SD.ScripCode"
            Dim ocla As New ClassLibrary.clsADO
            Dim dt As DataTable = ocla.GetDataTable(sSql, g_sConnStr)

            If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                Dim dblNum, dblDeNum As Double
                For i As Integer = 0 To dt.Rows.Count - 1

                    Dim ScripCode As UInteger = dt.Rows(i).Item("Scripcode")
                    Dim sCont As String = dt.Rows(i).Item("Name").ToString.Trim & "_" & xHawkEyeStructures.Custom.GetSegment(dt.Rows(i).Item("Exch").ToString, dt.Rows(i).Item("ExchType").ToString)
                    Dim sExpiry As String = SecondsFrom1980ToDt(Conv2Int(dt.Rows(i).Item("Expiry"))).ToString("yyyyMMdd")

                    dblNum = dt.Rows(i).Item("Price_Numerator")
                    dblDeNum = dt.Rows(i).Item("Price_Denominator")
                    UpdateContInfoHT(ScripCode, sCont, sExpiry, dblNum, -1, dblDeNum)
                    UpdateUnderlyingHT(sCont, ScripCode)
                Next
            End If

            ocla = Nothing
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one futures row per name and expiry. The columns are created on first use, when the
    ''' table has none. SPANMgnPerLot is the largest risk-array value; LotSize and ExpMgnPerLot
    ''' start at 0.
    ''' </summary>
    Private Sub UpdateDt(ByRef retDt As DataTable, ByVal sContract As String, ByVal sngPrice As Single, ByVal a() As Single, ByVal sExpiry As String)
        Try
            If retDt Is Nothing OrElse retDt.Columns.Count = 0 Then
                retDt.Columns.Add("ScripName", GetType(String))
                retDt.Columns.Add("LotSize", GetType(Integer))
                retDt.Columns.Add("ClosePrice", GetType(Single))
                retDt.Columns.Add("SPANMgnPerLot", GetType(Double))
                retDt.Columns.Add("ExpMgnPerLot", GetType(Double))
                retDt.Columns.Add("seg", GetType(Int16))
                retDt.Columns.Add("Expirydt", GetType(String))
            End If

            ' The Select filter stops a second row for the same name and expiry; repeated fut
            ' blocks keep the first price and risk array.
            If retDt.Select("ScripName='" & sContract & "' and ExpiryDt='" & sExpiry & "'").Length = 0 Then
                Dim dr As DataRow
                dr = retDt.Rows.Add()
                dr("ScripName") = sContract
                dr("LotSize") = 0
                dr("ClosePrice") = sngPrice
                ' GetMax over the risk array; for example {-120, 340, 95} stores 340.
                dr("SPANMgnPerLot") = RMS.mdlFNORMS.GetMax(a)
                dr("ExpMgnPerLot") = 0
                dr("Expirydt") = sExpiry
                dr("Seg") = m_Seg
                dr.AcceptChanges()
            End If
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' FNO version of UpdateDt, with an extra AddExpMgnPerLot column set to 0 and xSPAN.GetMax for
    ''' the margin. It is called only when m_Seg is FNO.
    ''' </summary>
    Private Sub UpdateDtFNO(ByRef retDt As DataTable, ByVal sContract As String, ByVal sngPrice As Single, ByVal a() As Single, ByVal sExpiry As String)
        Try
            If retDt Is Nothing OrElse retDt.Columns.Count = 0 Then
                retDt.Columns.Add("ScripName", GetType(String))
                retDt.Columns.Add("LotSize", GetType(Integer))
                retDt.Columns.Add("ClosePrice", GetType(Single))
                retDt.Columns.Add("SPANMgnPerLot", GetType(Double))
                retDt.Columns.Add("ExpMgnPerLot", GetType(Double))
                retDt.Columns.Add("AddExpMgnPerLot", GetType(Double))

                retDt.Columns.Add("seg", GetType(Int16))
                retDt.Columns.Add("Expirydt", GetType(String))
            End If

            If retDt.Select("ScripName='" & sContract & "' and ExpiryDt='" & sExpiry & "'").Length = 0 Then
                Dim dr As DataRow
                dr = retDt.Rows.Add()
                dr("ScripName") = sContract
                dr("LotSize") = 0
                dr("ClosePrice") = sngPrice
                dr("SPANMgnPerLot") = xSPAN.GetMax(a)
                dr("ExpMgnPerLot") = 0
                dr("AddExpMgnPerLot") = 0
                dr("Expirydt") = sExpiry
                dr("Seg") = m_Seg
                dr.AcceptChanges()
            End If
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Reads option portfolios of the given tag (default oopPf). For each series and option it
    ''' records the expiry, the strike list and the risk array, and buffers a risk row. Keys are
    ''' built as portfolio &amp; expiry &amp; option type, plus the strike for risk arrays. A value
    ''' that fails to convert stops all remaining portfolios.
    ''' </summary>
    Private Sub ReadOptionsInfo(ByVal sText As String, ByVal frmScripMst As frmScripMastImport, Optional ByVal stype As String = "oopPf")
        Try
            ' An empty tag means the default oopPf.
            stype = IIf(stype = "", "oopPf", stype).ToString
            Dim colOddPf As MatchCollection
            Dim iTotPfCount As Integer
            colOddPf = GetMatchColl(sText, stype)
            iTotPfCount = 0
            If Not IsNothing(frmScripMst) Then iTotPfCount = frmScripMst.InitPgb(colOddPf.Count)

            Dim colpfCode As MatchCollection
            ' When a file has no blocks of the requested tag, oofPf blocks are read instead and
            ' the progress bar is reset to their count.
            If colOddPf.Count = 0 Then
                colOddPf = GetMatchColl(sText, "oofPf")
                If Not IsNothing(frmScripMst) Then iTotPfCount = frmScripMst.InitPgb(colOddPf.Count)
            End If

            Dim oddPf As Match
            Dim colSeries As MatchCollection
            Dim series As Match
            Dim iPfCount As Integer = 0
            For Each oddPf In colOddPf
                colpfCode = GetMatchColl(oddPf.Value, "pfCode")
                Dim sPFCode As String = colpfCode(0).Value.Replace("<pfCode>", "").Replace("</pfCode>", "")
                sPFCode = sPFCode.Replace("&amp;", "&")

                ' Unlike futures, option keys carry the "_segment" suffix only for MCXComm and
                ' NCOMM; for other segments the bare pfCode is used.
                If m_Seg = xHawkEyeStructures.Custom.ExchSegment.MCXComm OrElse m_Seg = xHawkEyeStructures.Custom.ExchSegment.NCOMM Then

                    sPFCode = sPFCode & "_" & m_Seg

                End If

                colSeries = GetMatchColl(oddPf.Value, "series")
                For Each series In colSeries
                    '-----------------------------------------------------
                    Dim ColExpDt As MatchCollection = GetMatchColl(series.Value, "pe")
                    Dim sExpiry As String = ColExpDt(0).Value.Replace("<pe>", "").Replace("</pe>", "")
                    sExpiry = GetProperExpiry(sExpiry)   'to maintain the unique address for Contract
                    UpdateExpiry(sPFCode, sExpiry)

                    Dim ColCvf As MatchCollection = GetMatchColl(series.Value, "cvf")
                    Dim sngCvf As Single = ColCvf(0).Value.Replace("<cvf>", "").Replace("</cvf>", "")
                    ' A cvf of 0 is treated as 1, so the settlement price below is never forced to
                    ' 0 by a missing factor.
                    If sngCvf = 0 Then sngCvf = 1


                    Dim colOptions As MatchCollection = GetMatchColl(series.Value, "opt")
                    '-----------------------------
                    Dim option1 As Match
                    Dim ColStr, colk, colfrmaRate As MatchCollection
                    For Each option1 In colOptions
                        Dim sngp As Single
                        Dim stOptSettlePr As Single

                        Dim sngDelta As Single
                        ' "<opt>" is removed first because the "o" pattern would otherwise open on
                        ' the <opt> tag itself, since GetExpr accepts extra characters after the
                        ' name.
                        ColStr = GetMatchColl(option1.Value.Replace("<opt>", ""), "o")
                        Dim stOpt As String
                        stOpt = ColStr(0).Value.Replace("<o>", "").Replace("</o>", "")
                        colk = GetMatchColl(option1.Value, "k")
                        Dim sngStrikePrice As Single = colk(0).Value.Replace("<k>", "").Replace("</k>", "")
                        ' The strike list key has no strike, for example "ABC_320110421" plus the
                        ' option type, so one list collects every strike of that series and type.
                        UpdateStrikePrices(sPFCode & sExpiry & stOpt, sngStrikePrice)
                        'read risk array
                        Dim ColRA As MatchCollection
                        colfrmaRate = GetMatchColl(option1.Value, "p")
                        sngp = colfrmaRate(0).Value.Replace("<p>", "").Replace("</p>", "")

                        ' The price is scaled by cvf for the stored value; the raw price is kept
                        ' separately as the Price argument below.
                        stOptSettlePr = sngp * sngCvf

                        Dim ColStr2, ColSetlPr As MatchCollection

                        ' Risk values and the delta come from the first ra block only.
                        ColStr2 = GetMatchColl(option1.Value, "ra")
                        ColRA = GetMatchColl(ColStr2(0).Value, "a")
                        Dim sngA(ColRA.Count - 1) As Single
                        For i As Integer = 0 To ColRA.Count - 1
                            sngA(i) = ColRA(i).Value.Replace("<a>", "").Replace("</a>", "")
                        Next

                        ColSetlPr = GetMatchColl(ColStr2(0).Value, "d")
                        sngDelta = ColSetlPr(0).Value.Replace("<d>", "").Replace("</d>", "")

                        ' The strike is formatted with "#.00": 2500 gives "2500.00" and 0.5 gives
                        ' ".50", with no leading zero, so lookups must format the strike the same
                        ' way.
                        UpdateRiskArrays(sPFCode & sExpiry & stOpt & sngStrikePrice.ToString("#.00"), sngA, stOptSettlePr, sngDelta, sngp)

                        If g_SPANSpreadExist Then UpdateDtRiskArray(sPFCode, sExpiry, stOpt, sngStrikePrice, sngA, stOptSettlePr, sngDelta, sngp)
                    Next
                    ' Accepting changes after each series marks the buffered rows unchanged; they
                    ' stay in the buffer until a flush copies them.
                    If g_SPANSpreadExist Then m_dtRiskArray.AcceptChanges()
                    '------------------------------------------------
                Next
                ' Progress is reported once per portfolio, after all its series.
                If Not IsNothing(frmScripMst) Then frmScripMst.IncrementPgb(iTotPfCount, iPfCount)
            Next
            If Not IsNothing(frmScripMst) Then frmScripMst.pgb.Visible = False
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' DOM-based version of ReadOptionsInfo for the spanFile/pointInTime/clearingOrg/exchange
    ''' layout. It reads the expiry from setlDate and skips options without an ra node. frmScripMst
    ''' is used without a null check, so a form must be passed.
    ''' </summary>
    Private Sub ReadOptionsInfoNew(ByVal sFileName As String, ByVal frmScripMst As frmScripMastImport)
        Try

            Dim XMLDoc As New Xml.XmlDocument
            ' With no resolver, external resources referenced by the document are not fetched
            ' while loading.
            XMLDoc.XmlResolver = Nothing
            XMLDoc.Load(sFileName)

            Dim colOddPf As Xml.XmlNodeList
            Dim iTotPfCount As Integer
            colOddPf = XMLDoc.SelectNodes("/spanFile/pointInTime/clearingOrg/exchange/oopPf")
            iTotPfCount = frmScripMst.InitPgb(colOddPf.Count)

            Dim colpfCode As Xml.XmlNodeList
            If colOddPf.Count = 0 Then
                colOddPf = XMLDoc.SelectNodes("/spanFile/pointInTime/clearingOrg/exchange/oofPf")
                iTotPfCount = frmScripMst.InitPgb(colOddPf.Count)
            End If

            Dim oddPf As Xml.XmlNode
            Dim colSeries As Xml.XmlNodeList
            Dim series As Xml.XmlNode
            Dim iPfCount As Integer = 0


            For Each oddPf In colOddPf
                Dim sPFCode As String = oddPf("pfCode").InnerText
                If m_Seg = xHawkEyeStructures.Custom.ExchSegment.MCXComm OrElse m_Seg = xHawkEyeStructures.Custom.ExchSegment.NCOMM Then

                    sPFCode = sPFCode & "_" & m_Seg

                End If

                colSeries = oddPf.SelectNodes("series")
                For Each series In colSeries
                    Dim sExpiry As String = series("setlDate").InnerText
                    sExpiry = GetProperExpiry(sExpiry)   'to maintain the unique address for Contract
                    UpdateExpiry(sPFCode, sExpiry)

                    Dim sngCvf As Single = series("cvf").InnerText
                    If sngCvf = 0 Then sngCvf = 1


                    Dim colOptions As Xml.XmlNodeList = series.SelectNodes("opt")
                    For Each option1 As Xml.XmlNode In colOptions
                        Dim stOpt As String = option1("o").InnerText
                        Dim sngStrikePrice As Single = Conv2Sng(option1("k").InnerText)
                        UpdateStrikePrices(sPFCode & sExpiry & stOpt, sngStrikePrice)

                        Dim sngp As Single = Conv2Sng(option1("p").InnerText)
                        Dim stOptSettlePr As Single = sngp * sngCvf

                        Dim colRA As Xml.XmlNodeList = option1.SelectNodes("ra")
                        ' Options without a risk block are skipped after their strike has been
                        ' recorded; they get no risk array.
                        If colRA.Count = 0 Then Continue For

                        Dim colRANode As Xml.XmlNodeList = colRA(0).SelectNodes("a")
                        Dim sngA(colRANode.Count - 1) As Single
                        For i As Integer = 0 To colRANode.Count - 1
                            sngA(i) = Conv2Sng(colRANode(i).InnerText)
                        Next

                        Dim sngDelta As Single = Conv2Sng(colRA(0)("d").InnerText)

                        UpdateRiskArrays(sPFCode & sExpiry & stOpt & sngStrikePrice.ToString("#.00"), sngA, stOptSettlePr, sngDelta, sngp)

                        If g_SPANSpreadExist Then UpdateDtRiskArray(sPFCode, sExpiry, stOpt, sngStrikePrice, sngA, stOptSettlePr, sngDelta, sngp)
                    Next

                    If g_SPANSpreadExist Then m_dtRiskArray.AcceptChanges()
                Next

                frmScripMst.IncrementPgb(iTotPfCount, iPfCount)
            Next
            frmScripMst.pgb.Visible = False
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads each ccDef (combined commodity). It takes its value from the first somTiers val and
    ''' its spreads from dSpread blocks, and stores them in contract details and spread rows under
    ''' the commodity name with the segment suffix. Each dSpread is also stored under keys that
    ''' include both leg expiries.
    ''' </summary>
    Private Sub ReadCCDefInfo(ByVal sText As String, ByVal Seg As xHawkEyeStructures.Custom.ExchSegment)
        Try
            ' Start reading the Central Counter Definitaion
            Dim colCCDef As MatchCollection
            Dim CCDef As Match
            Dim KeyColl() As String

            colCCDef = GetMatchColl(sText, "ccDef")
            For Each CCDef In colCCDef
                Dim colCC As MatchCollection
                ' "<ccDef" is removed first so the "cc" pattern does not open on the ccDef tag,
                ' whose name starts with cc.
                colCC = GetMatchColl(CCDef.Value.Replace("<ccDef", ""), "cc")

                Dim cc As String
                cc = colCC(0).Value.Replace("<cc>", "").Replace("</cc>", "")

                cc = cc.Replace("&amp;", "&")
                cc = cc & "_" & m_Seg

                Dim colsomTiers, colsomTiersVal As MatchCollection
                colsomTiers = GetMatchColl(CCDef.Value, "somTiers")

                colsomTiersVal = Nothing
                If colsomTiers.Count > 0 Then
                    colsomTiersVal = GetMatchColl(colsomTiers(0).Value, "val")
                End If

                ' Declared inside the loop without an initializer, so in VB it keeps the previous
                ' ccDef's value when this block has no somTiers val; only the first ccDef starts
                ' at 0.
                Dim sngSOM As Single
                If IsNothing(colsomTiersVal) = False AndAlso colsomTiersVal.Count > 0 Then
                    sngSOM = colsomTiersVal(0).Value.Replace("<val>", "").Replace("</val>", "")
                End If

                'Read the Inter and Intra Month spreads
                Dim colDspread As MatchCollection
                colDspread = GetMatchColl(CCDef.Value, "dSpread")
                Dim sngInterMonSpread As Single = 0
                Dim colval As MatchCollection

                Dim strLeg1Date(1) As String
                Dim htExpiryDates As New Dictionary(Of Integer, String())
                ' For MCXComm, leg expiries come from the IntraTiers section, keyed by tier
                ' number; other segments read them from each dSpread's pLeg blocks below.
                If Seg = xHawkEyeStructures.Custom.ExchSegment.MCXComm Then
                    htExpiryDates = GetLegExp(CCDef.Value)
                End If


                ' Spreads are stored only when there is more than one dSpread; a ccDef with
                ' exactly one dSpread stores nothing here.
                If colDspread.Count > 1 Then
                    colval = GetMatchColl(colDspread(0).Value, "val")
                    sngInterMonSpread = colval(0).Value.Replace("<val>", "").Replace("</val>", "")
                    ' The first dSpread's val becomes the base spread under the plain commodity
                    ' name. The 0 passed for the multiplier overwrites any IMSpread already stored
                    ' for that name.
                    UpdateContDet(cc, sngInterMonSpread, sngSOM, 0)
                    ' to get rid of double tier from display
                    UpdateDtSpreads(cc, sngInterMonSpread, sngSOM)
                    If cc.ToUpper = "NIFTY" Then
                        UpdateDtSpreads("MINIFTY", sngInterMonSpread, sngSOM)
                    End If

                    For Each dSpr As Match In colDspread
                        Dim colpLeg As MatchCollection
                        ' For MCXComm the dSpread's <spread> value is a tier number looked up in
                        ' GetLegExp's map; an unknown tier leaves both leg dates empty.
                        If Seg = xHawkEyeStructures.Custom.ExchSegment.MCXComm Then

                            Dim intTierNo As Integer
                            colpLeg = GetMatchColl(dSpr.Value, "spread")

                            strLeg1Date = New String() {"", ""}
                            If colpLeg.Count > 0 Then
                                intTierNo = Conv2Int(colpLeg(0).Value.Replace("<spread>", "").Replace("</spread>", ""))
                                If htExpiryDates.ContainsKey(intTierNo) Then
                                    strLeg1Date = htExpiryDates.Item(intTierNo)
                                End If
                            End If
                        Else
                            colpLeg = GetMatchColl(dSpr.Value, "pLeg")

                            strLeg1Date = New String() {"", ""}
                            Try
                                ' At most the first two pLeg blocks are read; a missing leg or pe
                                ' leaves that date as "". An error here shows a message box and
                                ' the spread is still stored.
                                For si As Integer = 0 To Math.Min(1, colpLeg.Count - 1)
                                    Dim coltierPE As MatchCollection = GetMatchColl(colpLeg(si).Value, "pe")
                                    If coltierPE.Count > 0 Then strLeg1Date(si) = coltierPE(0).Value.Replace("<pe>", "").Replace("</pe>", "")
                                Next
                            Catch ex As Exception
                                MsgBox(ex.ToString)
                            End Try
                        End If

                        colval = GetMatchColl(dSpr.Value, "val")
                        sngInterMonSpread = colval(0).Value.Replace("<val>", "").Replace("</val>", "")
                        ' The spread is stored under both leg orders, for example "ABC_3" with
                        ' legs "201104" and "201105" gives "ABC_3201104201105" and
                        ' "ABC_3201105201104", so a lookup with the legs either way round finds
                        ' it.
                        UpdateContDet(cc & strLeg1Date(0) & strLeg1Date(1), sngInterMonSpread, sngSOM, 0)
                        UpdateContDet(cc & strLeg1Date(1) & strLeg1Date(0), sngInterMonSpread, sngSOM, 0)
                        ' Spread rows are keyed by name plus both leg expiries, so each dSpread
                        ' gets its own row alongside the base row, which has empty legs.
                        UpdateDtSpreads(cc, sngInterMonSpread, sngSOM, , , strLeg1Date(0), strLeg1Date(1))
                        If cc.ToUpper = "NIFTY" Then UpdateDtSpreads("MINIFTY", sngInterMonSpread, sngSOM, , , strLeg1Date(0), strLeg1Date(1))
                    Next
                End If
                ReDim KeyColl(RMS.mdlFNORMS.htContractDetails.Count - 1)
                RMS.mdlFNORMS.htContractDetails.Keys.CopyTo(KeyColl, 0)
            Next

        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)

        End Try
    End Sub
    ''' <summary>
    ''' Variant of ReadCCDefInfo without the segment suffix or leg handling: only the first dSpread
    ''' val and the first somTiers val are stored. A ccDef without somTiers raises an error that
    ''' ends the whole loop.
    ''' </summary>
    Private Sub ReadCCDefInfoold(ByVal sText As String)
        Try
            Dim colCCDef As MatchCollection
            Dim CCDef As Match
            colCCDef = GetMatchColl(sText, "ccDef")
            For Each CCDef In colCCDef
                Dim colCC As MatchCollection
                colCC = GetMatchColl(CCDef.Value.Replace("<ccDef", ""), "cc")
                Dim cc As String
                cc = colCC(0).Value.Replace("<cc>", "").Replace("</cc>", "")
                cc = cc.Replace("&amp;", "&")

                Dim colsomTiers, colsomTiersVal As MatchCollection
                colsomTiers = GetMatchColl(CCDef.Value, "somTiers")
                colsomTiersVal = GetMatchColl(colsomTiers(0).Value, "val")
                Dim sngSOM As Single = colsomTiersVal(0).Value.Replace("<val>", "").Replace("</val>", "")

                'Read the Inter and Intra Month spreads
                Dim colDspread As MatchCollection
                colDspread = GetMatchColl(CCDef.Value, "dSpread")
                Dim sngInterMonSpread As Single = 0
                If colDspread.Count > 0 Then
                    Dim colval As MatchCollection
                    colval = GetMatchColl(colDspread(0).Value, "val")
                    sngInterMonSpread = colval(0).Value.Replace("<val>", "").Replace("</val>", "")
                End If

                UpdateContDet(cc, sngInterMonSpread, sngSOM, 0)
                UpdateDtSpreads(cc, sngInterMonSpread, sngSOM)
                If cc.ToUpper = "NIFTY" Then
                    UpdateDtSpreads("MINIFTY", sngInterMonSpread, sngSOM)
                End If
            Next

        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)

        End Try
    End Sub
    ''' <summary>
    ''' Reads each phyPf and stores its first &lt;p&gt; price as the contract price under pfCode
    ''' plus the "_segment" suffix. With the spread tables present, the price is also written to
    ''' that name's spread row.
    ''' </summary>
    Private Sub ReadPhyPfInfo(ByVal sText As String)
        Try
            Dim colphyPf As MatchCollection = GetMatchColl(sText, "phyPf")
            For Each phyPf As Match In colphyPf
                Dim colpfCode As MatchCollection = GetMatchColl(phyPf.Value, "pfCode")
                Dim sPFCode As String = colpfCode(0).Value.Replace("<pfCode>", "").Replace("</pfCode>", "")
                sPFCode = sPFCode.Replace("&amp;", "&")

                sPFCode = sPFCode & "_" & m_Seg

                ' An exact <p> pattern is needed here as well, because GetExpr("p") would also
                ' open on <pfCode>.
                Dim ColUnderPrice As MatchCollection = Regex.Matches(phyPf.Value, "<p>(.*?)</p>", RegexOptions.IgnoreCase Or RegexOptions.Multiline Or RegexOptions.Singleline)
                Dim sngp As Single = ColUnderPrice(0).Value.Replace("<p>", "").Replace("</p>", "")

                UpdateContDet(sPFCode, sngp)

                ' This two-argument form matches any row with this name, whatever its legs, and
                ' updates only its price and segment.
                If g_SPANSpreadExist Then UpdateDtSpreads(sPFCode, sngp)
            Next
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns every block for a tag across line breaks, ignoring case. An invalid pattern logs the
    ''' error and returns Nothing, which callers do not check.
    ''' </summary>
    Private Function GetMatchColl(ByVal sText As String, ByVal sMatch As String) As MatchCollection
        Try
            Return Regex.Matches(sText, GetExpr(sMatch), RegexOptions.IgnoreCase Or RegexOptions.Multiline Or RegexOptions.Singleline)
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
            Return Nothing
        End Try
    End Function
    Private Function GetExpr(ByVal sStr As String) As String
        Try
            ' For "fut" this builds <fut[^>]*>(.*?)</fut>. [^>]* allows attributes but also any
            ' longer tag name, such as <futPf>. The lazy (.*?) stops at the first closing tag, so
            ' a tag nested inside one of the same name ends early.
            Return "<" & sStr & "[^>]*>(.*?)</" & sStr & ">"
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Maps each tier number in the first IntraTiers block to its {sPe, ePe} pair. Tiers without
    ''' sPe are skipped, and a repeated tier number keeps the last pair.
    ''' </summary>
    Private Function GetLegExp(ByVal sText As String) As Dictionary(Of Integer, String())
        Dim htTierPE As New Dictionary(Of Integer, String())
        Try
            Dim colintraTiers, colTiers, colTierNo, collPE, colEPE As MatchCollection
            Dim tierInfo As Match
            Dim strTierDt() As String

            Dim intTierNo As Integer

            colintraTiers = GetMatchColl(sText, "IntraTiers")
            If colintraTiers.Count > 0 Then
                colTiers = GetMatchColl(colintraTiers(0).Value, "Tier")
                For Each tierInfo In colTiers
                    collPE = GetMatchColl(tierInfo.Value, "sPe")
                    If collPE.Count > 0 Then

                        colTierNo = GetMatchColl(tierInfo.Value, "tn")
                        colEPE = GetMatchColl(tierInfo.Value, "ePe")
                        intTierNo = Conv2Int(colTierNo(0).Value.Replace("<tn>", "").Replace("</tn>", ""))
                        ' Assumes a tier with sPe also has tn and ePe; a missing one raises an
                        ' error, which ends the scan with the tiers read so far.
                        strTierDt = New String() {collPE(0).Value.Replace("<sPe>", "").Replace("</sPe>", ""), colEPE(0).Value.Replace("<ePe>", "").Replace("</ePe>", "")}

                        If htTierPE.ContainsKey(intTierNo) Then
                            htTierPE.Item(intTierNo) = strTierDt
                        Else
                            htTierPE.Add(intTierNo, strTierDt)
                        End If

                    End If
                Next
            End If

        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
        Return htTierPE
    End Function
    ''' <summary>
    ''' Adds an expiry to the contract's expiry list unless it is already there, creating the
    ''' contract entry with Contract set on first use; the list keeps file order.
    ''' </summary>
    Private Sub UpdateExpiry(ByVal sKey As String, ByVal sExpiry As String)
        Try
            Dim cd As New xSPAN.mdlCommon.ContractDetails
            If RMS.mdlFNORMS.htContractDetails.ContainsKey(sKey) Then
                cd = RMS.mdlFNORMS.htContractDetails.Item(sKey)
                Dim ExpDt() As String
                ExpDt = cd.Expiries
                If ExpDt IsNot Nothing Then
                    If Array.IndexOf(ExpDt, sExpiry) = -1 Then
                        ReDim Preserve ExpDt(ExpDt.Length)
                        ExpDt(ExpDt.Length - 1) = sExpiry
                        cd.Expiries = ExpDt
                        RMS.mdlFNORMS.htContractDetails.Item(sKey) = cd
                    End If
                Else
                    ' A contract that exists but has no expiry list gets a one-element array.
                    ReDim Preserve ExpDt(0)
                    ExpDt(0) = sExpiry
                    cd.Expiries = ExpDt
                    RMS.mdlFNORMS.htContractDetails.Item(sKey) = cd
                End If
            Else
                Dim ExpDt(0) As String
                ExpDt(0) = sExpiry
                cd.Expiries = ExpDt
                cd.Contract = sKey
                RMS.mdlFNORMS.htContractDetails.Add(sKey, cd)
            End If
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Inserts or replaces the risk data for a key: the risk array, ANOV value, delta and price are
    ''' overwritten, so the last block read for a key wins. ContDesc is set only when the entry is
    ''' created.
    ''' </summary>
    Private Sub UpdateRiskArrays(ByVal sKey As String, ByVal a() As Single, ByVal sngANOV As Single, ByVal sngDelta As Single, ByVal sngPrice As Single)
        Try
            Dim rad As New xSPAN.mdlCommon.RAD
            If RMS.mdlFNORMS.htRiskArrays.ContainsKey(sKey) Then
                rad = RMS.mdlFNORMS.htRiskArrays.Item(sKey)
                rad.RA = a
                rad.ANOV = sngANOV
                rad.Delta = sngDelta
                rad.Price = sngPrice
                RMS.mdlFNORMS.htRiskArrays.Item(sKey) = rad
            Else
                rad.ContDesc = sKey
                rad.RA = a
                rad.ANOV = sngANOV
                rad.Delta = sngDelta
                rad.Price = sngPrice
                RMS.mdlFNORMS.htRiskArrays.Add(rad.ContDesc, rad)
            End If
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds a strike to the list for a key only when that exact Single value is not already
    ''' present; SortData orders the lists later.
    ''' </summary>
    Private Sub UpdateStrikePrices(ByVal sKey As String, ByVal sngStrikePrice As Single)
        Try
            Dim LSP As New xSPAN.mdlCommon.StrikePrices
            If RMS.mdlFNORMS.htStrikePrices.ContainsKey(sKey) Then
                LSP = RMS.mdlFNORMS.htStrikePrices.Item(sKey)
                Dim LSPs() As Single
                LSPs = LSP.StrikePrice
                If Array.IndexOf(LSPs, CSng(sngStrikePrice)) = -1 Then
                    ReDim Preserve LSPs(LSPs.Length)
                    LSPs(LSPs.Length - 1) = sngStrikePrice
                    LSP.StrikePrice = LSPs
                    RMS.mdlFNORMS.htStrikePrices.Item(sKey) = LSP
                End If
            Else
                Dim LSPs(0) As Single
                LSPs(0) = sngStrikePrice
                LSP.StrikePrice = LSPs
                LSP.ContDesc = sKey
                RMS.mdlFNORMS.htStrikePrices.Add(sKey, LSP)
            End If
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Overwrites IntraSpreads, SOM and IMSpread for a key, creating the entry when it is new; the
    ''' other fields of an existing entry are kept.
    ''' </summary>
    Private Sub UpdateContDet(ByVal sKey As String, ByVal sngInterMonSpread As Single, ByVal sngSOM As Single, ByVal dblIMMult As Double)
        Try
            Dim cd As New xSPAN.mdlCommon.ContractDetails
            If RMS.mdlFNORMS.htContractDetails.ContainsKey(sKey) Then
                cd = RMS.mdlFNORMS.htContractDetails.Item(sKey)
                cd.IntraSpreads = sngInterMonSpread
                cd.SOM = sngSOM
                cd.IMSpread = dblIMMult
                RMS.mdlFNORMS.htContractDetails.Item(sKey) = cd
            Else
                cd.Contract = sKey
                cd.IntraSpreads = sngInterMonSpread
                cd.SOM = sngSOM
                cd.IMSpread = dblIMMult
                RMS.mdlFNORMS.htContractDetails.Add(sKey, cd)
            End If
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Price-only overload: sets the price and leaves spreads and expiries as they are.
    ''' </summary>
    Private Sub UpdateContDet(ByVal sKey As String, ByVal sngPrice As Single)
        Try
            Dim cd As New xSPAN.mdlCommon.ContractDetails
            If RMS.mdlFNORMS.htContractDetails.ContainsKey(sKey) Then
                cd = RMS.mdlFNORMS.htContractDetails.Item(sKey)
                cd.Price = sngPrice
                RMS.mdlFNORMS.htContractDetails.Item(sKey) = cd
            Else
                cd.Contract = sKey
                cd.Price = sngPrice
                RMS.mdlFNORMS.htContractDetails.Add(sKey, cd)
            End If
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Buffers one risk row. A yyyyMMdd expiry becomes seconds-from-1980 plus 52200. The risk
    ''' values go into columns a1, a2 and so on, and the buffer is flushed to the temp table once it
    ''' reaches 500 rows. An empty expiry adds no row, but the size check still runs.
    ''' </summary>
    Private Sub UpdateDtRiskArray(ByVal sUnderLying As String, ByVal sExpiry As String, ByVal sCPType As String, ByVal sngStPr As Single, ByVal a() As Single, ByVal sngANOV As Single, ByVal sngDelta As Single, ByVal sngPrice As Single)
        Try
            If sExpiry <> "" Then
                Dim dtEx As Date
                ' A 7-character expiry has a one-digit day: "2011045" gives 5 April 2011, and
                ' "20110421" gives 21 April 2011. Anything shorter than 8 that is not 7 long makes
                ' Substring fail, and no row is added.
                If sExpiry.Length = 7 Then
                    dtEx = DateSerial(sExpiry.Substring(0, 4), sExpiry.Substring(4, 2), sExpiry.Substring(6, 1))
                Else
                    dtEx = DateSerial(sExpiry.Substring(0, 4), sExpiry.Substring(4, 2), sExpiry.Substring(6, 2))

                End If


                Dim intExpiry As Integer = SecondsFrom1980(dtEx) + 52200
                Dim dr As DataRow
                dr = m_dtRiskArray.Rows.Add()
                dr("UnderLying") = sUnderLying
                dr("Contract") = sUnderLying
                dr("Expiry") = intExpiry
                dr("CPType") = sCPType
                dr("StrikePrice") = sngStPr
                ' A risk array with more values than the table has aN columns fails at the first
                ' missing column; the row stays in the buffer with the values written so far.
                For i As Integer = 0 To a.Length - 1
                    dr("a" & i + 1) = a(i)
                Next
                dr("ANOV") = sngANOV
                dr("delta") = sngDelta
                dr("price") = sngPrice
                dr("Segment") = m_Seg
            End If

            ' Flushing only the risk buffer (iTbl 1) keeps memory bounded on large files; the
            ' remaining rows are pushed by the final UpdateSPANData in ReadSpanFileNEW.
            If m_dtRiskArray.Rows.Count >= 500 Then
                UpdateSPANData(1)
            End If
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Finds or adds the spread row for a name and leg pair, then sets IntraSpreads, SOM and
    ''' segment. -1 for the price or IM value means leave the column as it is. Optional columns are
    ''' written only when the table has them, so tables without those columns still work.
    ''' </summary>
    Private Sub UpdateDtSpreads(ByVal sUnderLying As String, ByVal sngInterMonSpread As Single, ByVal sngSOM As Single, Optional ByVal dblPrice As Double = -1, Optional ByVal dblIMVal As Double = -1, Optional ByVal Leg1Exp As String = "", Optional ByVal Leg2Exp As String = "")
        Try
            Dim dr() As DataRow = m_dtSpreads.Select("UnderLying='" & sUnderLying & "' and Leg1Exp='" & Leg1Exp & "' and Leg2Exp='" & Leg2Exp & "'")
            Dim r As DataRow = Nothing
            If dr.Length = 0 Then
                r = m_dtSpreads.Rows.Add()
                r("UnderLying") = sUnderLying
                r("Leg1Exp") = Leg1Exp
                r("Leg2Exp") = Leg2Exp
                ' New rows get 0 in the optional columns so they are not left NULL when no value
                ' is passed.
                If r.Table.Columns.IndexOf("IMSpreadVl") <> -1 Then r("IMSpreadVl") = 0
                If r.Table.Columns.IndexOf("IMSpreads") <> -1 Then r("IMSpreads") = 0
                If r.Table.Columns.IndexOf("Price") <> -1 Then r("Price") = 0

            Else
                r = dr(0)

            End If

            r("IntraSpreads") = sngInterMonSpread

            r("SOM") = sngSOM
            r("Segment") = m_Seg
            If dblIMVal <> -1 AndAlso r.Table.Columns.IndexOf("IMSpreadVl") <> -1 Then r("IMSpreadVl") = dblIMVal
            If dblIMVal <> -1 AndAlso r.Table.Columns.IndexOf("IMSpreads") <> -1 Then r("IMSpreads") = dblIMVal
            If dblPrice <> -1 AndAlso r.Table.Columns.IndexOf("Price") <> -1 Then r("Price") = dblPrice

            m_dtSpreads.AcceptChanges()
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Price overload: finds the first row with this name, whatever its legs, or adds one with
    ''' empty legs and zero spreads. It then sets the price unless it is -1.
    ''' </summary>
    Private Sub UpdateDtSpreads(ByVal sUnderLying As String, Optional ByVal dblPrice As Double = -1)
        Dim r As DataRow
        Try
            Dim dr() As DataRow = m_dtSpreads.Select("UnderLying='" & sUnderLying & "'")
            r = Nothing
            If dr.Length = 0 Then
                r = m_dtSpreads.Rows.Add()
                r("UnderLying") = sUnderLying
                r("Leg1Exp") = ""
                r("Leg2Exp") = ""
                r("IntraSpreads") = 0
                r("SOM") = 0
                If r.Table.Columns.IndexOf("IMSpreadVl") <> -1 Then r("IMSpreadVl") = 0
                If r.Table.Columns.IndexOf("IMSpreads") <> -1 Then r("IMSpreads") = 0
            Else
                r = dr(0)
            End If

            If dblPrice <> -1 Then
                r("Price") = dblPrice
            End If
            r("Segment") = m_Seg
            m_dtSpreads.AcceptChanges()
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Bulk-copies buffered rows into the temp tables and clears what was copied, so no row is sent
    ''' twice. iTbl 0 does both buffers, 1 only risk rows, 2 only spread rows; any other value does
    ''' nothing.
    ''' </summary>
    Private Sub UpdateSPANData(Optional ByVal iTbl As Integer = 0)
        Try
            Dim ocla As New ClassLibrary.clsADO
            If iTbl = 0 Then
                ocla.BulkCopy(m_dtRiskArray, "SPAN_RiskArrayTemp", g_sConnStr, 300, 500)
                ocla.BulkCopy(m_dtSpreads, "SPAN_SpreadTemp", g_sConnStr, 300, 500)

                m_dtRiskArray.Clear()
                m_dtSpreads.Clear()
            ElseIf iTbl = 1 Then
                ocla.BulkCopy(m_dtRiskArray, "SPAN_RiskArrayTemp", g_sConnStr, 300, 500)
                m_dtRiskArray.Clear()
            ElseIf iTbl = 2 Then
                ocla.BulkCopy(m_dtSpreads, "SPAN_SpreadTemp", g_sConnStr, 300, 500)
                m_dtSpreads.Clear()
            End If
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reloads the holiday expiry map from SpanHolidayDate. If the query returns Nothing, the
    ''' previous map is kept. A duplicate OldExpDate makes Add fail, which ends loading with the
    ''' rows read so far.
    ''' </summary>
    Public Sub ReadExpiryHoliday()
        Try
            Dim ocla As New ClassLibrary.clsADO
            Dim sSql As String
            sSql = "SELECT OldExpDate,NewExpDate FROM SpanHolidayDate WITH(NOLOCK)"
            Dim dt As DataTable = ocla.GetDataTable(sSql, g_sConnStr)
            If IsNothing(dt) Then Exit Sub

            m_Expiries.Clear()
            For i As Integer = 0 To dt.Rows.Count - 1
                m_Expiries.Add(dt.Rows(i).Item("OldExpDate").ToString, dt.Rows(i).Item("NewExpDate").ToString)
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Function GetProperExpiry(ByVal sExpiry As String) As String
        Dim sNewExpiry As String = sExpiry
        Try
            ' The lookup is an exact string match, so the stored OldExpDate text must have the
            ' same format as the file's expiry, for example "20110421".
            If m_Expiries.IndexOfKey(sExpiry) <> -1 Then
                sNewExpiry = m_Expiries(sExpiry).ToString
            End If

        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
        Return sNewExpiry
    End Function

    ''' <summary>
    ''' Returns the file to parse. A zip is extracted next to itself and the last extracted entry is
    ''' returned; a .gz is passed to SPAN.Decompressfile and its original name is returned; any
    ''' other file is returned unchanged. Errors are logged and the input name is returned.
    ''' </summary>
    Private Function UncompressFileifRequired(ByVal sFileName As String) As String
        Dim sNewFile As String = sFileName
        Try
            Dim fl As New System.IO.FileInfo(sFileName)
            If C1.C1Zip.C1ZipFile.IsZipFile(sFileName) Then
                Dim _file As New C1.C1Zip.C1ZipFile
                _file.Open(sFileName)
                _file.Password = ""
                ' path keeps the trailing backslash, or is "" when the name has none; sBaseDir is
                ' its full form ending in a separator, for the containment check below.
                Dim path As String = sFileName.Substring(0, sFileName.LastIndexOf("\") + 1)
                Dim sBaseDir As String = System.IO.Path.GetFullPath(If(path = "", ".", path))
                If Not sBaseDir.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then sBaseDir &= System.IO.Path.DirectorySeparatorChar.ToString()
                For Each zfile As C1ZipEntry In _file.Entries
                    Dim UnZipFileName As String = path & zfile.FileName
                    ' Entries whose full output path falls outside the zip's folder, for example
                    ' "..\x.spn", are not extracted.
                    If Not System.IO.Path.GetFullPath(UnZipFileName).StartsWith(sBaseDir, StringComparison.OrdinalIgnoreCase) Then Continue For
                    _file.Entries.Extract(zfile.FileName, UnZipFileName)
                    sNewFile = UnZipFileName
                Next
            ElseIf fl.Extension = ".gz" Then

                SPAN.Decompressfile(sFileName)
                sNewFile = sFileName

            End If

        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)

        End Try
        Return sNewFile
    End Function

    ''' <summary>
    ''' Recalculates margins with mode "M" and copies the current SpanMgn and ExposureMgn into the
    ''' initial columns of every row. For clearing members on MCXComm it also runs the "MTM"
    ''' calculation and turns NULL initial values in SPANExposureMgnMCXTM into 0. It returns True
    ''' only when risk arrays are loaded and no error occurs; otherwise the function ends without
    ''' Return and yields False.
    ''' </summary>
    Public Function UpdatePS04SPANExp(ByVal seg As xHawkEyeStructures.Custom.ExchSegment) As Boolean
        Try
            If RMS.mdlFNORMS.htRiskArrays.Count > 0 Then
                Dim ocla As New ClassLibrary.clsADO
                RMS.mdlSPANNEW.CalcSpanExp(seg, True, False, "", 0, RMS.mdlSPANNEW.eProdType.Self, "M")
                ' No WHERE clause: every row of spanexposuremgnnew gets its initial margins reset
                ' to the current values, whatever its segment.
                Dim strSQL As String = "UPDATE spanexposuremgnnew SET InitSPANMgn=SpanMgn,InitExpMgn=ExposureMgn"
                ocla.ExecuteNonQuery(strSQL, g_sConnStr)

                ocla = Nothing
                ' The MCX TM table is handled only when both conditions hold; NULL initial values
                ' are turned into 0 so later sums are not NULL.
                If gblVar.isClearingMem AndAlso seg = xHawkEyeStructures.Custom.ExchSegment.MCXComm Then

                    RMS.mdlSPANNEW.CalcSpanExp(seg, True, False, "", 0, RMS.mdlSPANNEW.eProdType.Self, "MTM")

                    strSQL = "UPDATE SPANExposureMgnMCXTM SET initspanmgn=0 WHERE initspanmgn IS NULL"

                    ocla = New ClassLibrary.clsADO
                    ocla.ExecuteNonQuery(strSQL, g_sConnStr)

                    strSQL = "UPDATE SPANExposureMgnMCXTM SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    ocla.ExecuteNonQuery(strSQL, g_sConnStr)


                    '' To keep the EOD and Intrday Scenarios same
                    strSQL = "Update SPANExposureMgnMCXTM SET InitSPANMgn= CASE WHEN InitSPANMgn  IS NULL THEN 0 ELSE InitSPANMgn END , " &
                            "InitExpMgn= CASE WHEN InitExpMgn IS NULL THEN 0 ELSE InitExpMgn END, " &
                            "InitTendMgn= CASE WHEN InitTendMgn IS NULL THEN 0 ELSE InitTendMgn END , " &
                            "InitAddMgn= CASE WHEN InitAddMgn IS NULL THEN 0 ELSE InitAddMgn END , " &
                            "InitSpecialMgn= CASE WHEN InitSpecialMgn IS NULL THEN 0 ELSE InitSpecialMgn END"
                    ocla.ExecuteNonQuery(strSQL, g_sConnStr)

                End If

                Return True
            End If
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try

    End Function

End Module
