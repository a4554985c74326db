' Imports a margin risk-parameter file into in-memory lookup tables and the database, then runs
' the margin calculation for the file's segment. ReadSpanFile drives the whole path. It unpacks
' the file and reads it as text. It pulls the futures, options, spread and price sections out with
' regular expressions and feeds them to helpers. Those helpers fill the shared hashtables in
' xSPAN.mdlCommon and, when spread storage is on, the buffers m_dtRiskArray and m_dtSpreads. The
' buffers are bulk-copied and imported by stored procedures before CalcSpanExp runs for each type
' code. The token-based variant of the file uses m_htContractInfo, m_htUnderlyingInfo and
' m_htSpread, which keep their contents between calls.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.IO.Compression
Imports xHawkEyeStructures
Imports ClassLibrary
Imports UTIL
Imports xHawkEyeDataLayer
Imports xSPAN
Module SPAN
    ''' <summary>
    ''' Empty-schema copy of SPAN_RiskArray, loaded by ReadSpanFile only when spread storage is on.
    ''' UpdateDtRiskArray appends one row per contract, and UpdateSPANData bulk-copies the rows and
    ''' clears the table. It must therefore be loaded before any row is added.
    ''' </summary>
    Private m_dtRiskArray As DataTable
    ''' <summary>
    ''' Empty-schema copy of SPAN_Spread that buffers one row per underlying and leg pair. The
    ''' UpdateDtSpreads overloads write to it, and UpdateSPANData with iTbl 0 or 2 sends it to the
    ''' database and clears it.
    ''' </summary>
    Private m_dtSpreads As DataTable
    Private m_dtClearingMem As DataTable
    Private m_Seg As Custom.ExchSegment
    ''' <summary>
    ''' Maps an expiry string as it appears in a file to the expiry to use instead.
    ''' ReadExpiryHoliday fills it and GetProperExpiry reads it. A SortedList takes each key once,
    ''' so a duplicate old expiry makes the load stop at that row.
    ''' </summary>
    Public g_SPANExpiry As New SortedList
    Private sProperExpiry As String
    ''' <summary>
    ''' Maps a contract symbol to the inter-month spread computed by ReadSpreadInfo: multiplier
    ''' times LTP over 100, rounded to two places. getDeltaValue reads it back. A later file
    ''' overwrites a symbol's value.
    ''' </summary>
    Private m_htSpread As New Hashtable
    ''' <summary>
    ''' Maps a token to its ContractInfo. It is filled from the scrip master table or from the
    ''' file's contract master records. ReadFuturesInfoNew then adds the LTP and ReadSpreadInfo the
    ''' IM multiplier. Nothing in this module clears it, so values from one upload are still there
    ''' during later ones.
    ''' </summary>
    Private m_htContractInfo As New Hashtable
    ''' <summary>
    ''' Maps a contract symbol to an ArrayList of the distinct tokens that share it, in first-seen
    ''' order. getTokens turns the list into an array for the spread calculation.
    ''' </summary>
    Private m_htUnderlyingInfo As New Hashtable
    Private m_htSpreadInfo As New Hashtable
    ''' <summary>
    ''' Entry point for one uploaded file. sType selects the parsing rules, key formats, staging
    ''' table and margin tables, and seg tags the rows written to the database. frmScripMast may be
    ''' Nothing, in which case no status or progress is shown. Any exception in the body is caught
    ''' once at the end, logged, shown and recorded as a failed upload, and none of the later steps
    ''' run.
    ''' </summary>
    Public Sub ReadSpanFile(ByVal sFileName As String, ByVal frmScripMast As frmScripMastImport, ByVal sType As String, ByVal seg As Custom.ExchSegment)
        Try
            Dim dBeginTime As Date = Now
            Dim clsUpdate As New clsUploadData
            clsUpdate.Update(sFileName)
            ' A file name the validator rejects for this type ends the call quietly, with no
            ' status message and no upload-log entry.
            If mdlCommon.ValidateFilename(clsUpdate.FileName, sType, "") = False Then
                Exit Sub
            End If
            ' A zip or .gz file is replaced by the path of the extracted file, and any other file
            ' keeps its path, so the existence check below applies to the extracted file.
            sFileName = UncompressFileifRequired(sFileName)
            If IO.File.Exists(sFileName) = True Then
                ' FileShare.ReadWrite lets the file be read while another process still has it
                ' open for writing. The whole file is read into one string because every parser
                ' below runs regular expressions over the full text.
                Dim fsTest As New FileStream(sFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Dim sr As New StreamReader(fsTest)
                Dim sText As String = sr.ReadToEnd()
                sr.Close()
                fsTest.Close()
                Dim sQry As String
                Dim clsADO As New ClassLibrary.clsADO
                ' With spread storage on, this segment's old risk-array and spread rows are
                ' deleted first, because the buffered rows are later appended with bulk copy
                ' rather than merged.
                If gblPref.SPANSpreadExist = True Then
                    clsADO.ExecuteNonQuery("DELETE FROM SPAN_RiskArray WHERE segment =" & seg, g_sConnStr)
                    clsADO.ExecuteNonQuery("DELETE FROM SPAN_Spread WHERE segment =" & seg, g_sConnStr)
                    ' WHERE 1=0 returns no rows but the full column set. The result is an empty
                    ' table with the right schema in which rows can be buffered.
                    sQry = "SELECT * FROM SPAN_RiskArray WITH(NOLOCK) WHERE 1=0"
                    m_dtRiskArray = clsADO.GetDataTable(sQry, g_sConnStr)

                    sQry = "SELECT * FROM SPAN_Spread WITH(NOLOCK) WHERE 1=0"
                    m_dtSpreads = clsADO.GetDataTable(sQry, g_sConnStr)
                End If
                If IsNothing(frmScripMast) = False Then frmScripMast.UpdateStatus("Reading Futures...")

                Dim dtFutures As DataTable
                ' For type NX the text decides the format. A file containing <BMS> carries
                ' token-based futures prices. Any other NX file is treated as the contract and
                ' spread master. That file only updates the in-memory spread data and returns
                ' before any database import or margin calculation.
                If sType = "NX" Then
                    If sText.Contains("<BMS>") = True Then
                        ' The scrip master is read from the database only while the token table is
                        ' empty. Because nothing here clears that table, the read happens at most
                        ' once per process unless other code empties it.
                        If IsNothing(m_htContractInfo) = False AndAlso m_htContractInfo.Count = 0 Then
                            getAllContractInfo()
                        End If
                        dtFutures = ReadFuturesInfoNew(sText, sType, seg, sFileName)
                    Else
                        ReadSpreadInfo(sText, sType, seg)
                        If IsNothing(frmScripMast) = False Then frmScripMast.UpdateStatus("SPAN File Uploaded Successfully")
                        Exit Sub
                    End If
                Else
                    dtFutures = ReadFuturesInfo(sText, sType, seg, sFileName)
                End If
                ' Futures rows go to the type's staging table and import procedure here, before
                ' options are parsed. Options only update in-memory tables and the spread buffers.
                UpdateSPAN2DB(dtFutures, sFileName, sType, seg)
                If IsNothing(frmScripMast) = False Then frmScripMast.UpdateStatus("Reading Options...")
                ' oopPf portfolios are read for every type. MC and NG also read oofPf, and BF and
                ' BU also read ooePf, all through the same option parser.
                ReadOptionsInfo(sText, frmScripMast, sType, "oopPf", seg, sFileName)
                If sType = "MC" OrElse sType = "NG" Then
                    ReadOptionsInfo(sText, frmScripMast, sType, "oofPf", seg, sFileName)
                ElseIf sType = "BF" OrElse sType = "BU" Then
                    ReadOptionsInfo(sText, frmScripMast, sType, "ooePf", seg, sFileName)
                End If
                ' Spread definitions and physical prices are read after futures and options. This
                ' lets ccDef and phyPf values update contract records that the earlier steps may
                ' already have created.
                ReadCCDefInfo(sText, sType, seg)
                ReadPhyPfInfo(sText, sType, seg)

                ' The final flush writes the risk-array rows left below the 5000-row batch size
                ' together with all buffered spreads. It then runs the import procedure with the
                ' spread flag.
                If gblPref.SPANSpreadExist = True Then
                    UpdateSPANData(0, sFileName, sType, seg)
                Else
                    If gblPref.SPANSpreadExist = True And sType = "DG" Then
                        UpdateSPANData(0, sFileName, sType, seg)
                    End If
                End If

                ' Strike lists are sorted on a separate thread that is started and not joined, so
                ' the sort runs alongside the margin calculation that follows.
                Dim tSort As New Threading.Thread(AddressOf SortData)
                tSort.Start()
                ' Only a type SN file whose name contains .s. counts as first. The third
                ' CalcSpanExp argument is blnFirst = False, which is True for every other file.
                Dim blnFirst As Boolean = isFirstSpan(sFileName, sType)
                If IsNothing(frmScripMast) = False Then frmScripMast.UpdateStatus("Calculating SPAN Exposure Margin...")
                ' Each type code calls CalcSpanExp with its own mode string, then sets NULL
                ' initial SPAN and exposure margins to 0 in that mode's table. The TM variants run
                ' only for a clearing member and the DW variants only when dealer-wise calculation
                ' is on.
                If sType = "SN" Then
                    CalcSpanExp("F", True, blnFirst = False)

                    sQry = "UPDATE SPANExposureMgn SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgn SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)
                    If gblVar.isClearingMem = True Then
                        CalcSpanExp("FTM", True, blnFirst = False)
                        sQry = "UPDATE SPANExposureMgnTM SET initspanmgn=0 WHERE initspanmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                        sQry = "UPDATE SPANExposureMgnTM SET initexpmgn=0 WHERE initexpmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    End If

                    If gblVar.CalcSpanDealerWise = True Then

                        CalcSpanExp("FDW", True, blnFirst = False)
                        sQry = "UPDATE SPANExposureMgnDW SET initspanmgn=0 WHERE initspanmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                        sQry = "UPDATE SPANExposureMgnDW SET initexpmgn=0 WHERE initexpmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    End If

                ElseIf sType = "SC" Then
                    CalcSpanExp("C", True, True)
                    sQry = "UPDATE SPANExposureMgnRest SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnRest SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    If gblVar.isClearingMem = True Then
                        CalcSpanExp("CTM", True, True)
                        sQry = "UPDATE SPANExposureMgnRestTM SET initspanmgn=0 WHERE initspanmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                        sQry = "UPDATE SPANExposureMgnRestTM SET initexpmgn=0 WHERE initexpmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    End If


                    If gblVar.CalcSpanDealerWise = True Then

                        CalcSpanExp("CDW", True, True)
                        sQry = "UPDATE SPANExposureMgnRestDW SET initspanmgn=0 WHERE initspanmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                        sQry = "UPDATE SPANExposureMgnRestDW SET initexpmgn=0 WHERE initexpmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    End If

                ElseIf sType = "MC" Then
                    CalcSpanExp("M", True, True)
                    sQry = "UPDATE SPANExposureMgnMCX SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnMCX SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    If gblVar.isClearingMem = True Then
                        CalcSpanExp("MTM", True, True)
                        sQry = "UPDATE SPANExposureMgnMCXTM SET initspanmgn=0 WHERE initspanmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                        sQry = "UPDATE SPANExposureMgnMCXTM SET initexpmgn=0 WHERE initexpmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                        ' This table also has tender, additional and special margin columns. The
                        ' CASE form turns NULL into 0 for all five columns in one statement, which
                        ' covers the two single-column updates above as well.
                        sQry = "Update SPANExposureMgnMCXTM " & _
                                   "SET InitSPANMgn= CASE WHEN InitSPANMgn  IS NULL THEN 0 ELSE InitSPANMgn END ," & _
                                   " InitExpMgn= CASE WHEN InitExpMgn IS NULL THEN 0 ELSE InitExpMgn END," & _
                                    " InitTendMgn= CASE WHEN InitTendMgn IS NULL THEN 0 ELSE InitTendMgn END ," & _
                                     " InitAddMgn= CASE WHEN InitAddMgn IS NULL THEN 0 ELSE InitAddMgn END ," & _
                                      " InitSpecialMgn= CASE WHEN InitSpecialMgn IS NULL THEN 0 ELSE InitSpecialMgn END"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)
                    End If

                    If gblVar.CalcSpanDealerWise = True Then
                        CalcSpanExp("MDW", True, True)
                        sQry = "UPDATE SPANExposureMgnMCXDW SET initspanmgn=0 WHERE initspanmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                        sQry = "UPDATE SPANExposureMgnMCXDW SET initexpmgn=0 WHERE initexpmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                        sQry = "Update SPANExposureMgnMCXDW " & _
                                   "SET InitSPANMgn= CASE WHEN InitSPANMgn  IS NULL THEN 0 ELSE InitSPANMgn END ," & _
                                   " InitExpMgn= CASE WHEN InitExpMgn IS NULL THEN 0 ELSE InitExpMgn END," & _
                                    " InitTendMgn= CASE WHEN InitTendMgn IS NULL THEN 0 ELSE InitTendMgn END ," & _
                                     " InitAddMgn= CASE WHEN InitAddMgn IS NULL THEN 0 ELSE InitAddMgn END ," & _
                                      " InitSpecialMgn= CASE WHEN InitSpecialMgn IS NULL THEN 0 ELSE InitSpecialMgn END"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    End If

                    ' The MGU calculation runs for every MC upload, with no setting to switch it
                    ' off. The ECO calculation below runs only when its setting is on.
                    CalcSpanExp("MGU", True, True)
                    sQry = "UPDATE SPANExposureMgnMCXGU SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnMCXGU SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "Update SPANExposureMgnMCXGU " & _
                               "SET InitSPANMgn= CASE WHEN InitSPANMgn  IS NULL THEN 0 ELSE InitSPANMgn END ," & _
                               " InitExpMgn= CASE WHEN InitExpMgn IS NULL THEN 0 ELSE InitExpMgn END," & _
                                " InitTendMgn= CASE WHEN InitTendMgn IS NULL THEN 0 ELSE InitTendMgn END ," & _
                                 " InitAddMgn= CASE WHEN InitAddMgn IS NULL THEN 0 ELSE InitAddMgn END ," & _
                                  " InitSpecialMgn= CASE WHEN InitSpecialMgn IS NULL THEN 0 ELSE InitSpecialMgn END"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    If gblVar.CalcSpanMCXECO = True Then
                        CalcSpanExp("MECO", True, True)
                        sQry = "UPDATE SPANExposureMgnMCXECO SET initspanmgn=0 WHERE initspanmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                        sQry = "UPDATE SPANExposureMgnMCXECO SET initexpmgn=0 WHERE initexpmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                        sQry = "Update SPANExposureMgnMCXECO " & _
                                   "SET InitSPANMgn= CASE WHEN InitSPANMgn  IS NULL THEN 0 ELSE InitSPANMgn END ," & _
                                   " InitExpMgn= CASE WHEN InitExpMgn IS NULL THEN 0 ELSE InitExpMgn END," & _
                                    " InitTendMgn= CASE WHEN InitTendMgn IS NULL THEN 0 ELSE InitTendMgn END ," & _
                                     " InitAddMgn= CASE WHEN InitAddMgn IS NULL THEN 0 ELSE InitAddMgn END ," & _
                                      " InitSpecialMgn= CASE WHEN InitSpecialMgn IS NULL THEN 0 ELSE InitSpecialMgn END"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)
                    End If

                ElseIf sType = "TX" Then
                    CalcSpanExp("X", True, True)
                    sQry = "UPDATE SPANExposureMgnMCXCurr SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnMCXCurr SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    If gblVar.isClearingMem = True Then
                        CalcSpanExp("XTM", True, True)
                        sQry = "UPDATE SPANExposureMgnMCXCurrTM SET initspanmgn=0 WHERE initspanmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                        sQry = "UPDATE SPANExposureMgnMCXCurrTM SET initexpmgn=0 WHERE initexpmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)
                    End If

                    If gblVar.CalcSpanDealerWise = True Then
                        CalcSpanExp("XDW", True, True)
                        sQry = "UPDATE SPANExposureMgnMCXCurrDW SET initspanmgn=0 WHERE initspanmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                        sQry = "UPDATE SPANExposureMgnMCXCurrDW SET initexpmgn=0 WHERE initexpmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)
                    End If

                ElseIf sType = "NX" Then
                    CalcSpanExp("E", True, True)
                    sQry = "UPDATE SPANExposureMgnNCDEX SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnNCDEX SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    If gblVar.isClearingMem = True Then
                        ' blnFirst can be True only for SN files, so for NX this argument is
                        ' always True, the same as the base E calculation receives.
                        CalcSpanExp("NTM", True, blnFirst = False)
                        sQry = "UPDATE SPANExposureMgnNCDEXTM SET initspanmgn=0 WHERE initspanmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                        sQry = "UPDATE SPANExposureMgnNCDEXTM SET initexpmgn=0 WHERE initexpmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)
                    End If

                    If gblVar.CalcSpanDealerWise = True Then
                        CalcSpanExp("NDW", True, blnFirst = False)
                        sQry = "UPDATE SPANExposureMgnNCDEXDW SET initspanmgn=0 WHERE initspanmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                        sQry = "UPDATE SPANExposureMgnNCDEXDW SET initexpmgn=0 WHERE initexpmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)
                    End If


                ElseIf sType = "BF" Then
                    CalcSpanExp("B", True, True)
                    sQry = "UPDATE SPANExposureMgnBSE SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnBSE SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)
                ElseIf sType = "BU" Then
                    CalcSpanExp("BU", True, True)
                    sQry = "UPDATE SPANExposureMgnBSECurr SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnBSECurr SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    If gblVar.isClearingMem = True Then
                        CalcSpanExp("TBU", True, True)
                        sQry = "UPDATE SPANExposureMgnBSECurrTM SET initspanmgn=0 WHERE initspanmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                        sQry = "UPDATE SPANExposureMgnBSECurrTM SET initexpmgn=0 WHERE initexpmgn IS NULL"
                        clsADO.ExecuteNonQuery(sQry, g_sConnStr)
                    End If
                ElseIf sType = "DG" Then
                    CalcSpanExp("DG", True, False)
                    sQry = "UPDATE SPANExposureMgnDGCX SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnDGCX SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                ElseIf sType = "NG" Then
                    CalcSpanExp("NG", True, blnFirst = False)
                    sQry = "UPDATE SPANExposureMgnNEW SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnNEW SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                ElseIf sType = "BM" Then
                    ' BM uses the same margin table as NG, so the null-to-zero updates of either
                    ' type touch the rows of both.
                    CalcSpanExp("BM", True, blnFirst = False)
                    sQry = "UPDATE SPANExposureMgnNEW SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnNEW SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)
                End If

                clsADO = Nothing

                If IsNothing(frmScripMast) = False Then frmScripMast.UpdateStatus("SPAN File Uploaded Successfully")

                If IsNothing(g_ofrmServerStatus) = False Then
                    g_ofrmServerStatus.SRVStatus = frmServerStatus.UpdateSRVStatus.Span
                    g_ofrmServerStatus.ServerStatusUpdate()
                End If

                ' The upload record stores the file name, the type code and SendComplete 0. Its
                ' Expiry field receives the current time passed through SecondsFrom1980.
                Dim sFileDetails As New mdlStructures.stUploadFileDetails
                sFileDetails.FileName = clsUpdate.FileName
                sFileDetails.Expiry = SecondsFrom1980(Now)
                sFileDetails.Segment = sType
                sFileDetails.SendComplete = 0

                mdlReq_xHawkEye.updateSpanDetails(sFileDetails, sType)

                ' The status message goes out only after all margin updates above have run,
                ' followed by the per-user notice.
                mdlReq_xHawkEye.SendSpanStatus(0, MessageCodes.SPANStatus, sType)

                SendSpanDetails2Users(sType, sFileName)


                ' Each auto-process object that exists and matches the type is told that its
                ' upload is done. BF and DG have no object here, so nothing is flagged for them.
                If IsNothing(g_oClsAutoProcessNSEFNO) = False AndAlso sType = "SN" Then
                    g_oClsAutoProcessNSEFNO.isSpanUploadDn = True
                End If
                If IsNothing(g_oClsAutoProcessNSECURR) = False AndAlso sType = "SC" Then
                    g_oClsAutoProcessNSECURR.isSpanUploadDn = True
                End If
                If IsNothing(g_oClsAutoProcessMCXComm) = False AndAlso sType = "MC" Then
                    g_oClsAutoProcessMCXComm.isSpanUploadDn = True
                End If
                If IsNothing(g_oClsAutoProcessMCXCURR) = False AndAlso sType = "TX" Then
                    g_oClsAutoProcessMCXCURR.isSpanUploadDn = True
                End If
                If IsNothing(g_oClsAutoProcessNCDEX) = False AndAlso sType = "NX" Then
                    g_oClsAutoProcessNCDEX.isSpanUploadDn = True
                End If
                If IsNothing(g_oClsAutoProcessNSECOMM) = False AndAlso sType = "NG" Then
                    g_oClsAutoProcessNSECOMM.isSpanUploadDn = True
                End If
                If IsNothing(g_oClsAutoProcessBSECOMM) = False AndAlso sType = "BM" Then
                    g_oClsAutoProcessBSECOMM.isSpanUploadDn = True
                End If
                If IsNothing(g_oClsAutoProcessBSECURR) = False AndAlso sType = "BU" Then
                    g_oClsAutoProcessBSECURR.isSpanUploadDn = True
                End If


            Else
                If IsNothing(frmScripMast) = False Then frmScripMast.UpdateStatus("File Not Found")
            End If

        Catch ex As Exception
            ' On failure the error is logged and shown in a modal message box, then an upload-log
            ' entry marked Failed is written under a per-type code. BF has no branch and gets no
            ' entry. The status line reports failure last.
            ErrorLog(ex)
            MsgBox(ex.ToString)
            If sType = "SN" Then
                UTIL.mdlCommon.CreateUploadLog(sFileName, "SPANFO", g_sConnStr, "Failed")
            ElseIf sType = "SC" Then
                UTIL.mdlCommon.CreateUploadLog(sFileName, "SPANCU", g_sConnStr, "Failed")
            ElseIf sType = "MC" Then
                UTIL.mdlCommon.CreateUploadLog(sFileName, "MCXSPAN", g_sConnStr, "Failed")
            ElseIf sType = "TX" Then
                UTIL.mdlCommon.CreateUploadLog(sFileName, "MCXCurrencySPAN", g_sConnStr, "Failed")
            ElseIf sType = "NX" Then
                UTIL.mdlCommon.CreateUploadLog(sFileName, "NCDEXSPAN", g_sConnStr, "Failed")
            ElseIf sType = "BU" Then
                UTIL.mdlCommon.CreateUploadLog(sFileName, "BSECURRSPAN", g_sConnStr, "Failed")
            ElseIf sType = "DG" Then
                UTIL.mdlCommon.CreateUploadLog(sFileName, "DGCXSPAN", g_sConnStr, "Failed")
            ElseIf sType = "NG" Then
                UTIL.mdlCommon.CreateUploadLog(sFileName, "SPANNEW", g_sConnStr, "Failed")
            ElseIf sType = "BM" Then
                UTIL.mdlCommon.CreateUploadLog(sFileName, "SPANNEW", g_sConnStr, "Failed")
            End If
            If IsNothing(frmScripMast) = False Then frmScripMast.UpdateStatus("SPAN File Upload Failed.")
        End Try
    End Sub
    ''' <summary>
    ''' Reruns only the margin half of ReadSpanFile for a file whose data is already imported: no
    ''' parsing, no extraction, no database import. Margins are calculated for SN, SC, MC, TX, NX,
    ''' BF, BU and DG. An NG or BM type calculates nothing but still reports success. Unlike
    ''' ReadSpanFile, it does not update the server status or record upload details.
    ''' </summary>
    Public Sub CalculateSPANFileNew(ByVal sFileName As String, ByVal frmScripMast As frmScripMastImport, ByVal sType As String)
        Try
            Dim dBeginTime As Date = Now
            Dim clsUpdate As New clsUploadData

            Dim clsADO As New ClassLibrary.clsADO
            Dim sQry As String
            ' blnFirst still comes from the file name, so the path passed must be the one the .s.
            ' rule in isFirstSpan expects.
            Dim blnFirst As Boolean = isFirstSpan(sFileName, sType)
            If IsNothing(frmScripMast) = False Then frmScripMast.UpdateStatus("Calculating SPAN Exposure Margin...")
            If sType = "SN" Then
                CalcSpanExp("F", True, blnFirst = False)

                sQry = "UPDATE SPANExposureMgn SET initspanmgn=0 WHERE initspanmgn IS NULL"
                clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                sQry = "UPDATE SPANExposureMgn SET initexpmgn=0 WHERE initexpmgn IS NULL"
                clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                If gblVar.isClearingMem = True Then
                    CalcSpanExp("FTM", True, blnFirst = False)
                    sQry = "UPDATE SPANExposureMgnTM SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnTM SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                End If
                If gblVar.CalcSpanDealerWise = True Then

                    CalcSpanExp("FDW", True, blnFirst = False)
                    sQry = "UPDATE SPANExposureMgnDW SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnDW SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                End If


            ElseIf sType = "SC" Then
                CalcSpanExp("C", True, True)
                sQry = "UPDATE SPANExposureMgnRest SET initspanmgn=0 WHERE initspanmgn IS NULL"
                clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                sQry = "UPDATE SPANExposureMgnRest SET initexpmgn=0 WHERE initexpmgn IS NULL"
                clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                If gblVar.isClearingMem = True Then
                    CalcSpanExp("CTM", True, True)
                    sQry = "UPDATE SPANExposureMgnRestTM SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnRestTM SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                End If
                If gblVar.CalcSpanDealerWise = True Then

                    CalcSpanExp("CDW", True, True)
                    sQry = "UPDATE SPANExposureMgnRestDW SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnRestDW SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                End If

            ElseIf sType = "MC" Then
                CalcSpanExp("M", True, True)
                sQry = "UPDATE SPANExposureMgnMCX SET initspanmgn=0 WHERE initspanmgn IS NULL"
                clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                sQry = "UPDATE SPANExposureMgnMCX SET initexpmgn=0 WHERE initexpmgn IS NULL"
                clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                If gblVar.isClearingMem = True Then
                    CalcSpanExp("MTM", True, True)
                    sQry = "UPDATE SPANExposureMgnMCXTM SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnMCXTM SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "Update SPANExposureMgnMCXTM " & _
                               "SET InitSPANMgn= CASE WHEN InitSPANMgn  IS NULL THEN 0 ELSE InitSPANMgn END ," & _
                               " InitExpMgn= CASE WHEN InitExpMgn IS NULL THEN 0 ELSE InitExpMgn END," & _
                                " InitTendMgn= CASE WHEN InitTendMgn IS NULL THEN 0 ELSE InitTendMgn END ," & _
                                 " InitAddMgn= CASE WHEN InitAddMgn IS NULL THEN 0 ELSE InitAddMgn END ," & _
                                  " InitSpecialMgn= CASE WHEN InitSpecialMgn IS NULL THEN 0 ELSE InitSpecialMgn END"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)
                End If

                If gblVar.CalcSpanDealerWise = True Then
                    CalcSpanExp("MDW", True, True)
                    sQry = "UPDATE SPANExposureMgnMCXDW SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnMCXDW SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "Update SPANExposureMgnMCXDW " & _
                               "SET InitSPANMgn= CASE WHEN InitSPANMgn  IS NULL THEN 0 ELSE InitSPANMgn END ," & _
                               " InitExpMgn= CASE WHEN InitExpMgn IS NULL THEN 0 ELSE InitExpMgn END," & _
                                " InitTendMgn= CASE WHEN InitTendMgn IS NULL THEN 0 ELSE InitTendMgn END ," & _
                                 " InitAddMgn= CASE WHEN InitAddMgn IS NULL THEN 0 ELSE InitAddMgn END ," & _
                                  " InitSpecialMgn= CASE WHEN InitSpecialMgn IS NULL THEN 0 ELSE InitSpecialMgn END"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                End If

                CalcSpanExp("MGU", True, True)
                sQry = "UPDATE SPANExposureMgnMCXGU SET initspanmgn=0 WHERE initspanmgn IS NULL"
                clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                sQry = "UPDATE SPANExposureMgnMCXGU SET initexpmgn=0 WHERE initexpmgn IS NULL"
                clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                sQry = "Update SPANExposureMgnMCXGU " & _
                           "SET InitSPANMgn= CASE WHEN InitSPANMgn  IS NULL THEN 0 ELSE InitSPANMgn END ," & _
                           " InitExpMgn= CASE WHEN InitExpMgn IS NULL THEN 0 ELSE InitExpMgn END," & _
                            " InitTendMgn= CASE WHEN InitTendMgn IS NULL THEN 0 ELSE InitTendMgn END ," & _
                             " InitAddMgn= CASE WHEN InitAddMgn IS NULL THEN 0 ELSE InitAddMgn END ," & _
                              " InitSpecialMgn= CASE WHEN InitSpecialMgn IS NULL THEN 0 ELSE InitSpecialMgn END"
                clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                If gblVar.CalcSpanMCXECO = True Then
                    CalcSpanExp("MECO", True, True)
                    sQry = "UPDATE SPANExposureMgnMCXECO SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnMCXECO SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "Update SPANExposureMgnMCXECO " & _
                               "SET InitSPANMgn= CASE WHEN InitSPANMgn  IS NULL THEN 0 ELSE InitSPANMgn END ," & _
                               " InitExpMgn= CASE WHEN InitExpMgn IS NULL THEN 0 ELSE InitExpMgn END," & _
                                " InitTendMgn= CASE WHEN InitTendMgn IS NULL THEN 0 ELSE InitTendMgn END ," & _
                                 " InitAddMgn= CASE WHEN InitAddMgn IS NULL THEN 0 ELSE InitAddMgn END ," & _
                                  " InitSpecialMgn= CASE WHEN InitSpecialMgn IS NULL THEN 0 ELSE InitSpecialMgn END"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)
                End If

            ElseIf sType = "TX" Then
                CalcSpanExp("X", True, True)
                sQry = "UPDATE SPANExposureMgnMCXCurr SET initspanmgn=0 WHERE initspanmgn IS NULL"
                clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                sQry = "UPDATE SPANExposureMgnMCXCurr SET initexpmgn=0 WHERE initexpmgn IS NULL"
                clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                If gblVar.isClearingMem = True Then
                    CalcSpanExp("XTM", True, True)
                    sQry = "UPDATE SPANExposureMgnMCXCurrTM SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnMCXCurrTM SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)
                End If
                If gblVar.CalcSpanDealerWise = True Then
                    CalcSpanExp("XDW", True, True)
                    sQry = "UPDATE SPANExposureMgnMCXCurrDW SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnMCXCurrDW SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)
                End If


            ElseIf sType = "NX" Then
                CalcSpanExp("E", True, True)
                sQry = "UPDATE SPANExposureMgnNCDEX SET initspanmgn=0 WHERE initspanmgn IS NULL"
                clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                sQry = "UPDATE SPANExposureMgnNCDEX SET initexpmgn=0 WHERE initexpmgn IS NULL"
                clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                If gblVar.isClearingMem = True Then
                    CalcSpanExp("NTM", True, blnFirst = False)
                    sQry = "UPDATE SPANExposureMgnNCDEXTM SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnNCDEXTM SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)
                End If

                If gblVar.CalcSpanDealerWise = True Then
                    CalcSpanExp("NDW", True, blnFirst = False)
                    sQry = "UPDATE SPANExposureMgnNCDEXDW SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnNCDEXDW SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)
                End If

            ElseIf sType = "BF" Then
                CalcSpanExp("B", True, True)
                sQry = "UPDATE SPANExposureMgnBSE SET initspanmgn=0 WHERE initspanmgn IS NULL"
                clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                sQry = "UPDATE SPANExposureMgnBSE SET initexpmgn=0 WHERE initexpmgn IS NULL"
                clsADO.ExecuteNonQuery(sQry, g_sConnStr)

            ElseIf sType = "BU" Then
                CalcSpanExp("BU", True, True)
                sQry = "UPDATE SPANExposureMgnBSECurr SET initspanmgn=0 WHERE initspanmgn IS NULL"
                clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                sQry = "UPDATE SPANExposureMgnBSECurr SET initexpmgn=0 WHERE initexpmgn IS NULL"
                clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                If gblVar.isClearingMem = True Then
                    CalcSpanExp("TBU", True, True)
                    sQry = "UPDATE SPANExposureMgnBSECurrTM SET initspanmgn=0 WHERE initspanmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                    sQry = "UPDATE SPANExposureMgnBSECurrTM SET initexpmgn=0 WHERE initexpmgn IS NULL"
                    clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                End If
            ElseIf sType = "DG" Then
                CalcSpanExp("DG", True, False)
                sQry = "UPDATE SPANExposureMgnDGCX SET initspanmgn=0 WHERE initspanmgn IS NULL"
                clsADO.ExecuteNonQuery(sQry, g_sConnStr)

                sQry = "UPDATE SPANExposureMgnDGCX SET initexpmgn=0 WHERE initexpmgn IS NULL"
                clsADO.ExecuteNonQuery(sQry, g_sConnStr)
            End If

            ' From here on the sequence matches the end of ReadSpanFile: status, per-user notice,
            ' then the auto-process flags.
            clsADO = Nothing

            If IsNothing(frmScripMast) = False Then frmScripMast.UpdateStatus("SPAN File Uploaded Successfully")

            mdlReq_xHawkEye.SendSpanStatus(0, MessageCodes.SPANStatus, sType)
            SendSpanDetails2Users(sType, sFileName)
            If IsNothing(g_oClsAutoProcessNSEFNO) = False AndAlso sType = "SN" Then
                g_oClsAutoProcessNSEFNO.isSpanUploadDn = True
            End If
            If IsNothing(g_oClsAutoProcessNSECURR) = False AndAlso sType = "SC" Then
                g_oClsAutoProcessNSECURR.isSpanUploadDn = True
            End If
            If IsNothing(g_oClsAutoProcessMCXComm) = False AndAlso sType = "MC" Then
                g_oClsAutoProcessMCXComm.isSpanUploadDn = True
            End If
            If IsNothing(g_oClsAutoProcessMCXCURR) = False AndAlso sType = "TX" Then
                g_oClsAutoProcessMCXCURR.isSpanUploadDn = True
            End If
            If IsNothing(g_oClsAutoProcessNCDEX) = False AndAlso sType = "NX" Then
                g_oClsAutoProcessNCDEX.isSpanUploadDn = True
            End If
            If IsNothing(g_oClsAutoProcessNSECOMM) = False AndAlso sType = "NG" Then
                g_oClsAutoProcessNSECOMM.isSpanUploadDn = True
            End If
            If IsNothing(g_oClsAutoProcessBSECOMM) = False AndAlso sType = "BM" Then
                g_oClsAutoProcessBSECOMM.isSpanUploadDn = True
            End If
            If IsNothing(g_oClsAutoProcessBSECURR) = False AndAlso sType = "BU" Then
                g_oClsAutoProcessBSECURR.isSpanUploadDn = True
            End If

        Catch ex As Exception
            ErrorLog(ex)
            MsgBox(ex.ToString)
            If sType = "SN" Then
                UTIL.mdlCommon.CreateUploadLog(sFileName, "SPANFO", g_sConnStr, "Failed")
            ElseIf sType = "SC" Then
                UTIL.mdlCommon.CreateUploadLog(sFileName, "SPANCU", g_sConnStr, "Failed")
            ElseIf sType = "MC" Then
                UTIL.mdlCommon.CreateUploadLog(sFileName, "MCXSPAN", g_sConnStr, "Failed")
            ElseIf sType = "TX" Then
                UTIL.mdlCommon.CreateUploadLog(sFileName, "MCXCurrencySPAN", g_sConnStr, "Failed")
            ElseIf sType = "NX" Then
                UTIL.mdlCommon.CreateUploadLog(sFileName, "NCDEXSPAN", g_sConnStr, "Failed")
            ElseIf sType = "BU" Then
                UTIL.mdlCommon.CreateUploadLog(sFileName, "BSECURRSPAN", g_sConnStr, "Failed")
            ElseIf sType = "DG" Then
                UTIL.mdlCommon.CreateUploadLog(sFileName, "DGCXSPAN", g_sConnStr, "Failed")
            ElseIf sType = "NG" Then
                ' In this path NG and BM failures are logged as "SPANNEW".
                UTIL.mdlCommon.CreateUploadLog(sFileName, "SPANNEW", g_sConnStr, "Failed")
            ElseIf sType = "BM" Then
                UTIL.mdlCommon.CreateUploadLog(sFileName, "SPANNEW", g_sConnStr, "Failed")
            End If
            If IsNothing(frmScripMast) = False Then frmScripMast.UpdateStatus("SPAN File Upload Failed.")
        End Try
    End Sub
    ''' <summary>
    ''' Builds a one-line notice from a segment label, the file name and the current time, but only
    ''' when g_bSendSpanDetails is on. Types other than SN, SC, MC, TX and NX get an empty label.
    ''' </summary>
    Public Sub SendSpanDetails2Users(ByVal sType As String, ByVal sFilePath As String)
        Try
            Dim strText As String = String.Empty
            If sType = "SN" Then
                strText = "NSE FO "
            ElseIf sType = "SC" Then
                strText = "NSE Currency "
            ElseIf sType = "MC" Then
                strText = "MCX Comm"
            ElseIf sType = "TX" Then
                strText = "MCX Currency"
            ElseIf sType = "NX" Then
                strText = "NCDEX"
            End If
            Dim nPos As Integer = sFilePath.LastIndexOf("\")
            Dim sFileName As String = sFilePath.Substring(nPos)
            Dim sTr As String = String.Empty
            If g_bSendSpanDetails Then
                sTr = " Span Uploaded for Seg:" & strText & "(" & sFileName & ") at" & Now.ToString("dd-MMM-yyyy hh:mm:ss")
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the futures rows of one file into the staging table for its type and runs that type's
    ''' import procedure with the bare file name. Nothing happens for a missing or empty table, or
    ''' for a type without a branch such as BM. Errors are logged and not rethrown, so ReadSpanFile
    ''' carries on to options and margins.
    ''' </summary>
    Private Sub UpdateSPAN2DB(ByVal dt As DataTable, ByVal sFileName As String, ByVal sType As String, ByVal Seg As Custom.ExchSegment)
        Try
            If sType = "SN" Then
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim clsADO As New ClassLibrary.clsADO
                    ' The staging table is emptied first so the procedure sees only this file's
                    ' rows.
                    clsADO.ExecuteScalarQuery("Truncate Table SPAN", g_sConnStr)
                    clsADO.BulkCopy(dt, "SPAN", g_sConnStr, 300, 500)
                    clsADO.BuildNewSQLCommand("Proc_SPANImportNew")
                    ' Only the part after the last backslash is passed as @FName. For a name with
                    ' no backslash, LastIndexOf gives -1 and the whole string is kept.
                    Dim sName As String = sFileName.Substring(sFileName.LastIndexOf("\") + 1)
                    clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FName", sName, ParameterDirection.Input)
                    clsADO.ExecuteStoredProcedure(g_sConnStr)
                End If


            ElseIf sType = "SC" Then
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim clsADO As New ClassLibrary.clsADO
                    clsADO.ExecuteScalarQuery("Truncate Table SPANNSECurr", g_sConnStr)
                    clsADO.BulkCopy(dt, "SPANNSECurr", g_sConnStr, 300, 500)
                    clsADO.BuildNewSQLCommand("Proc_SPANNSECurrImportNew")
                    Dim sName As String = sFileName.Substring(sFileName.LastIndexOf("\") + 1)
                    clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FName", sName, ParameterDirection.Input)
                    clsADO.ExecuteStoredProcedure(g_sConnStr)
                End If


            ElseIf sType = "MC" Then
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim clsADO As New ClassLibrary.clsADO
                    clsADO.ExecuteScalarQuery("Truncate Table SPANMCX", g_sConnStr)
                    clsADO.BulkCopy(dt, "SPANMCX", g_sConnStr, 300, 500)
                    clsADO.BuildNewSQLCommand("Proc_SPANMCXImportNew")
                    ' @Seg and @Type are added only when the installed procedure declares them, so
                    ' the call matches whichever parameter list the database has.
                    If isParameterExists("Proc_SPANMCXImportNew", "@seg", g_sConnStr) = True Then
                        clsADO.AddParameterToSQLCommand(SqlDbType.Int, "@Seg", Seg, ParameterDirection.Input)
                    End If
                    If isParameterExists("Proc_SPANMCXImportNew", "@type", g_sConnStr) = True Then
                        clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", sType, ParameterDirection.Input)
                    End If
                    Dim sName As String = sFileName.Substring(sFileName.LastIndexOf("\") + 1)
                    clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FName", sName, ParameterDirection.Input)
                    clsADO.ExecuteStoredProcedure(g_sConnStr)
                End If


            ElseIf sType = "TX" Then
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim clsADO As New ClassLibrary.clsADO
                    clsADO.ExecuteScalarQuery("Truncate Table SPANMCXCurr", g_sConnStr)
                    clsADO.BulkCopy(dt, "SPANMCXCurr", g_sConnStr, 300, 500)
                    clsADO.BuildNewSQLCommand("Proc_SPANMCXCurrImportNew")
                    Dim sName As String = sFileName.Substring(sFileName.LastIndexOf("\") + 1)
                    clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FName", sName, ParameterDirection.Input)
                    clsADO.ExecuteStoredProcedure(g_sConnStr)
                End If


            ElseIf sType = "NX" Then
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim clsADO As New ClassLibrary.clsADO
                    clsADO.ExecuteScalarQuery("Truncate Table SPANNCDEX", g_sConnStr)
                    clsADO.BulkCopy(dt, "SPANNCDEX", g_sConnStr, 300, 500)
                    clsADO.BuildNewSQLCommand("Proc_SPANNCDEXImportNew")
                    Dim sName As String = sFileName.Substring(sFileName.LastIndexOf("\") + 1)
                    clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FName", sName, ParameterDirection.Input)
                    clsADO.ExecuteStoredProcedure(g_sConnStr)
                End If

            ElseIf sType = "DG" Then
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim clsADO As New ClassLibrary.clsADO
                    clsADO.ExecuteScalarQuery("Truncate Table SPANDGCX", g_sConnStr)
                    clsADO.BulkCopy(dt, "SPANDGCX", g_sConnStr, 300, 500)
                    clsADO.BuildNewSQLCommand("Proc_SPANDGCXImportNew")
                    Dim sName As String = sFileName.Substring(sFileName.LastIndexOf("\") + 1)
                    clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FName", sName, ParameterDirection.Input)
                    clsADO.ExecuteStoredProcedure(g_sConnStr)
                End If

            ElseIf sType = "BF" Then
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim clsADO As New ClassLibrary.clsADO
                    clsADO.ExecuteScalarQuery("Truncate Table SPANBSE", g_sConnStr)
                    clsADO.BulkCopy(dt, "SPANBSE", g_sConnStr, 300, 500)
                    clsADO.BuildNewSQLCommand("Proc_SPANBSEImportNew")
                    Dim sName As String = sFileName.Substring(sFileName.LastIndexOf("\") + 1)
                    clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FName", sName, ParameterDirection.Input)
                    clsADO.ExecuteStoredProcedure(g_sConnStr)
                End If

            ElseIf sType = "BU" Then
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim clsADO As New ClassLibrary.clsADO
                    clsADO.ExecuteScalarQuery("Truncate Table SPANBSECURR", g_sConnStr)
                    clsADO.BulkCopy(dt, "SPANBSECurr", g_sConnStr, 300, 500)
                    clsADO.BuildNewSQLCommand("Proc_SPANBSECurrImportNew")
                    Dim sName As String = sFileName.Substring(sFileName.LastIndexOf("\") + 1)
                    clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FName", sName, ParameterDirection.Input)
                    clsADO.ExecuteStoredProcedure(g_sConnStr)
                End If
            ElseIf sType = "NG" Then
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim clsADO As New ClassLibrary.clsADO
                    ' NG deletes only its own segment's rows instead of truncating, so rows that
                    ' other segments left in SPANNEW stay in place.
                    clsADO.ExecuteNonQuery("DELETE FROM SPANNEW WHERE seg=" & Seg, g_sConnStr)

                    clsADO.BulkCopy(dt, "SPANNEW", g_sConnStr, 300, 500)
                    clsADO.BuildNewSQLCommand("Proc_SPANImportNew")
                    If isParameterExists("Proc_SPANImportNew", "@seg", g_sConnStr) = True Then
                        clsADO.AddParameterToSQLCommand(SqlDbType.Int, "@Seg", Seg, ParameterDirection.Input)
                    End If
                    If isParameterExists("Proc_SPANImportNew", "@type", g_sConnStr) = True Then
                        clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", sType, ParameterDirection.Input)
                    End If
                    Dim sName As String = sFileName.Substring(sFileName.LastIndexOf("\") + 1)
                    clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FName", sName, ParameterDirection.Input)
                    clsADO.ExecuteStoredProcedure(g_sConnStr)
                End If
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sorts each strike array in g_htStrikePrices in ascending order. The keys are copied to an
    ''' array first because the loop assigns back into the hashtable, and a Hashtable enumerator
    ''' fails once an entry is set during enumeration. state receives Nothing from the parameterless
    ''' Thread.Start call.
    ''' </summary>
    Private Sub SortData(ByVal state As Object)
        Try
            Dim stkSort As New xSPAN.mdlCommon.StrikePrices
            Dim arrStk As Single()
            Dim arrKeys As ICollection = xSPAN.mdlCommon.g_htStrikePrices.Keys
            Dim arr(arrKeys.Count - 1) As String
            Dim x As Integer
            arrKeys.CopyTo(arr, 0)
            For x = 0 To arr.Length - 1
                stkSort = CType(xSPAN.mdlCommon.g_htStrikePrices(arr(x)), xSPAN.mdlCommon.StrikePrices)
                arrStk = stkSort.StrikePrice
                Array.Sort(arrStk)
                stkSort.StrikePrice = arrStk
                xSPAN.mdlCommon.g_htStrikePrices(arr(x)) = stkSort
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Parses every futPf portfolio. pfCode gives the underlying, and each fut element gives one
    ''' expiry's risk array, d value and price. Each expiry updates the expiry list, the in-memory
    ''' risk array and one row of the returned table. When spread storage is on it also adds a
    ''' buffered SPAN_RiskArray row. An error stops parsing, and the rows read so far are returned.
    ''' </summary>
    Private Function ReadFuturesInfo(ByVal sText As String, ByVal sType As String, ByVal seg As Custom.ExchSegment, ByVal sFileName As String) As DataTable
        Dim dtRes As New DataTable
        Try
            Dim matches As MatchCollection = GetMatchColl(sText, "futPf")
            For Each pfMatch As Match In matches
                Dim futMch As MatchCollection = GetMatchColl(pfMatch.Value, "fut")
                Dim pfCodeMch As MatchCollection = GetMatchColl(pfMatch.Value, "pfCode")
                ' "&amp;" is the only entity decoded, since the file is parsed as text, not as
                ' XML.
                Dim sUnderlying As String = pfCodeMch(0).Value.Replace("<pfCode>", "").Replace("</pfCode>", "")
                sUnderlying = sUnderlying.Replace("&amp;", "&")
                ' For BF the last three characters of pfCode are dropped, so ABCXYZ becomes ABC,
                ' and all BF keys and rows use the shortened name.
                If sType = "BF" Then
                    sUnderlying = Mid(sUnderlying, 1, Len(sUnderlying) - 3)
                End If
                Dim sTag As String
                Dim sSTag As String
                ' pe is the expiry tag, and only the first pe inside each fut is used.
                sTag = "pe"
                sSTag = "<" & sTag & ">"
                Dim sETag As String = "</" & sTag & ">"
                For Each pe As Match In futMch
                    Dim mCollpe As MatchCollection = GetMatchColl(pe.Value, sTag)
                    Dim sExpiry As String = mCollpe(0).Value.Replace(sSTag, "").Replace(sETag, "")
                    Dim sExp As String = sExpiry
                    Dim sCont As String = sUnderlying.Trim
                    ' For MC the expiry list is kept under underlying_expiry, for example ABC_E.
                    ' Every other type keeps one list per bare underlying.
                    If sType = "MC" Then
                        sCont &= "_" & sExpiry
                    End If
                    UpdateExpiry(sCont, sExpiry)
                    Dim mCollcvf As MatchCollection = GetMatchColl(pe.Value, "d")
                    Dim sngANOV As Single = mCollcvf(0).Value.Replace("<d>", "").Replace("</d>", "")
                    ' An exact <p> pattern is used here rather than GetMatchColl. GetExpr's [^>]*
                    ' would let the earlier <pe> tag open the match, and the result would start
                    ' with the expiry instead of the price.
                    Dim sp As MatchCollection = System.Text.RegularExpressions.Regex.Matches(pe.Value, "<p>(.*?)</p>", RegexOptions.IgnoreCase + RegexOptions.Multiline + RegexOptions.Singleline)
                    Dim sngPrice As Single = sp(0).Value.Replace("<p>", "").Replace("</p>", "")
                    ' Every <a> value is kept in file order, so element i of the array is scenario
                    ' i of the risk array.
                    Dim mctopts As MatchCollection = GetMatchColl(pe.Value, "a")
                    Dim a(mctopts.Count - 1) As Single
                    For i As Integer = 0 To mctopts.Count - 1
                        Dim sValue As String = mctopts(i).Value
                        a(i) = sValue.Replace("<a>", "").Replace("</a>", "")
                    Next
                    ' Key formats, using underlying ABC and expiry E. MC, NX, NG and DG give ABCE
                    ' plus the type plus 0, for example ABCEMC0. BF gives ABCEB0. BU uses only the
                    ' first 8 expiry characters before BUF0. TX and SC add the type and F0, for
                    ' example ABCESCF0. Any other type gives ABCEF0. Readers of g_htRiskArrays
                    ' must build the same strings. The futures price goes in the Price slot, d in
                    ' Delta and 0 in ANOV.
                    If sType = "MC" OrElse sType = "NX" OrElse sType = "NG" Then
                        UpdateRiskArrays(sUnderlying & sExpiry & sType & "0", a, 0, sngANOV, sngPrice)
                    ElseIf sType = "BF" Then
                        UpdateRiskArrays(sUnderlying & sExpiry & "B" & "0", a, 0, sngANOV, sngPrice)
                    ElseIf sType = "BU" Then
                        UpdateRiskArrays(sUnderlying & Left(sExpiry, 8) & sType & "F0", a, 0, sngANOV, sngPrice)
                    ElseIf sType = "TX" OrElse sType = "SC" Then
                        UpdateRiskArrays(sUnderlying & sExpiry & sType & "F0", a, 0, sngANOV, sngPrice)
                    ElseIf sType = "DG" Then
                        UpdateRiskArrays(sUnderlying & sExpiry & sType & "0", a, 0, sngANOV, sngPrice)
                    Else
                        UpdateRiskArrays(sUnderlying & sExpiry & "F0", a, 0, sngANOV, sngPrice)
                    End If

                    ' SN rows need the extra AddExpMgnPerLot column, so they use UpdateDtFNO;
                    ' every other type uses UpdateDt.
                    If sType = "SN" Then
                        UpdateDtFNO(dtRes, sUnderlying, sngPrice, a, sExpiry)
                    Else
                        UpdateDt(dtRes, sUnderlying, sngPrice, a, sExpiry, seg)
                    End If
                    If gblPref.SPANSpreadExist = True Then
                        UpdateDtRiskArray(sUnderlying, sExpiry, "F", 0, a, 0, sngANOV, sngPrice, sExp, seg, sFileName, sType)
                    End If
                Next
            Next

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return dtRes
    End Function
    ''' <summary>
    ''' Appends one row per ScripName and expiry to the futures table, building the schema on the
    ''' first call. SPANMgnPerLot is GetMax over the risk array, and LotSize and ExpMgnPerLot start
    ''' at 0. A second call for the same contract and expiry is ignored, so the first fut element
    ''' read for that pair wins.
    ''' </summary>
    Private Sub UpdateDt(ByRef retDt As DataTable, ByVal sContract As String, ByVal sngPrice As Single, ByVal a() As Single, ByVal sExpiry As String, ByVal Seg As Custom.ExchSegment)
        Try
            If retDt Is Nothing OrElse retDt.Columns.Count = 0 Then
                retDt.Columns.Add("ScripName", GetType(System.String))
                retDt.Columns.Add("LotSize", GetType(System.Int32))
                retDt.Columns.Add("ClosePrice", GetType(System.Single))
                retDt.Columns.Add("SPANMgnPerLot", GetType(System.Double))
                retDt.Columns.Add("ExpMgnPerLot", GetType(System.Double))
                retDt.Columns.Add("Expirydt", GetType(System.String))
                ' Only the two segments tested here get a Seg column. The row code below fills Seg
                ' only when that column exists.
                If Seg = Custom.ExchSegment.cSCOM OrElse Seg = Custom.ExchSegment.cSCURR Then retDt.Columns.Add("Seg", GetType(System.Int32))
            End If
            If retDt.Select("ScripName='" & sContract & "' and ExpiryDt='" & sExpiry & "'").Length = 0 Then
                Dim row As DataRow = retDt.Rows.Add()
                row("ScripName") = sContract
                row("LotSize") = 0
                row("ClosePrice") = sngPrice
                row("SPANMgnPerLot") = GetMax(a)
                row("ExpMgnPerLot") = 0
                row("Expirydt") = sExpiry
                If retDt.Columns.IndexOf("seg") <> -1 Then
                    row("Seg") = Seg
                End If
                row.AcceptChanges()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same as UpdateDt, for type SN. It has an extra AddExpMgnPerLot column set to 0 and no Seg
    ''' column.
    ''' </summary>
    Private Sub UpdateDtFNO(ByRef retDt As DataTable, ByVal sContract As String, ByVal sngPrice As Single, ByVal a() As Single, ByVal sExpiry As String)
        Try
            If retDt Is Nothing OrElse retDt.Columns.Count = 0 Then
                retDt.Columns.Add("ScripName", GetType(System.String))
                retDt.Columns.Add("LotSize", GetType(System.Int32))
                retDt.Columns.Add("ClosePrice", GetType(System.Single))
                retDt.Columns.Add("SPANMgnPerLot", GetType(System.Double))
                retDt.Columns.Add("ExpMgnPerLot", GetType(System.Double))
                retDt.Columns.Add("AddExpMgnPerLot", GetType(System.Double))
                retDt.Columns.Add("Expirydt", GetType(System.String))
            End If
            If retDt.Select("ScripName='" & sContract & "' and ExpiryDt='" & sExpiry & "'").Length = 0 Then
                Dim row As DataRow = retDt.Rows.Add()
                row("ScripName") = sContract
                row("LotSize") = 0
                row("ClosePrice") = sngPrice
                row("SPANMgnPerLot") = GetMax(a)
                row("ExpMgnPerLot") = 0
                row("AddExpMgnPerLot") = 0
                row("Expirydt") = sExpiry
                row.AcceptChanges()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Parses the option portfolios found under sTag. For each series it records the expiry and
    ''' takes cvf as a price multiplier. For each opt it adds the strike to the strike list, scales
    ''' the price and stores the risk array and d value. The progress bar is sized to the number of
    ''' portfolios and advanced once per portfolio.
    ''' </summary>
    Private Sub ReadOptionsInfo(ByVal sText As String, ByVal frmScripMast As frmScripMastImport, ByVal sType As String, Optional ByVal sTag As String = "oopPf", Optional ByVal seg As Custom.ExchSegment = Custom.ExchSegment.NSEFO, Optional ByVal sFileName As String = "")
        Try
            Dim matches As MatchCollection = GetMatchColl(sText, sTag)
            Dim intTotalMatches As Integer = 0
            If IsNothing(frmScripMast) = False Then intTotalMatches = frmScripMast.InitPgb(matches.Count)
            Dim i As Integer = 0
            For Each pfMatch As Match In matches
                Dim pfCodeMch As MatchCollection = GetMatchColl(pfMatch.Value, "pfCode")
                Dim sUnderlying As String = pfCodeMch(0).Value.Replace("<pfCode>", "").Replace("</pfCode>", "")
                sUnderlying = sUnderlying.Replace("&amp;", "&")
                If sType = "BF" Then
                    sUnderlying = Mid(sUnderlying, 1, Len(sUnderlying) - 3)
                End If
                Dim seriesMch As MatchCollection = GetMatchColl(pfMatch.Value, "series")
                For Each pe As Match In seriesMch

                    Dim mCollpe As MatchCollection = GetMatchColl(pe.Value, "pe")
                    Dim sExpiry As String = mCollpe(0).Value.Replace("<pe>", "").Replace("</pe>", "")
                    Dim sExp As String = sExpiry
                    ' Option expiries are kept under the bare underlying for every type, unlike MC
                    ' futures, which add the expiry to the key.
                    UpdateExpiry(sUnderlying, sExpiry)
                    Dim mCollcvf As MatchCollection = GetMatchColl(pe.Value, "cvf")
                    Dim sngMultiplier As Single = mCollcvf(0).Value.Replace("<cvf>", "").Replace("</cvf>", "")
                    Dim mctopts As MatchCollection = GetMatchColl(pe.Value, "opt")
                    For Each opt As Match In mctopts
                        ' <opt> is removed before searching for o. Otherwise GetExpr's pattern
                        ' <o[^>]*> would open on the <opt> tag itself.
                        Dim mcCOp As MatchCollection = GetMatchColl(opt.Value.Replace("<opt>", ""), "o")
                        Dim sCOP As String = mcCOp(0).Value.Replace("<o>", "").Replace("</o>", "")

                        Dim mcStk As MatchCollection = GetMatchColl(opt.Value, "k")
                        Dim sngStrikePrice As Single = mcStk(0).Value.Replace("<k>", "").Replace("</k>", "")

                        ' Strike lists are keyed by underlying, expiry and the o value: ABC, E and
                        ' C give ABCEC. SortData sorts them afterwards.
                        UpdateStrikePrices(sUnderlying & sExpiry & sCOP, sngStrikePrice)

                        Dim mcPrice As MatchCollection = GetMatchColl(opt.Value, "p")
                        ' The stored premium is p times cvf, so p 12.5 with cvf 2 gives 25.
                        Dim sngPrice As Single = CSng(mcPrice(0).Value.Replace("<p>", "").Replace("</p>", "")) * sngMultiplier

                        Dim mcRiskArray As MatchCollection = GetMatchColl(opt.Value, "ra")
                        ' Only the first ra block of an opt is read. Its a values become the risk
                        ' array in file order, and its d value is read from the same block.
                        Dim mcRiskArrayelements As MatchCollection = GetMatchColl(mcRiskArray(0).Value, "a")

                        Dim a(mcRiskArrayelements.Count - 1) As Single
                        For i1 As Integer = 0 To mcRiskArrayelements.Count - 1
                            Dim sMatchValue As String = mcRiskArrayelements(i1).Value
                            a(i1) = sMatchValue.Replace("<a>", "").Replace("</a>", "")
                        Next
                        Dim mcANOV As MatchCollection = GetMatchColl(mcRiskArray(0).Value, "d")
                        Dim sngANOV As Single = mcANOV(0).Value.Replace("<d>", "").Replace("</d>", "")
                        ' For SC, TX, SN and DG the type code is inserted and the strike is
                        ' formatted with two decimals, so ABC, E, C and strike 100 give
                        ' ABCESCC100.00. BU gives ABCEBUC100 and other types ABCEC100, using the
                        ' default Single format. The premium goes in the ANOV slot, d in Delta and
                        ' 0 in Price.
                        If sType <> "SC" AndAlso sType <> "TX" AndAlso sType <> "SN" AndAlso sType <> "DG" Then
                            If sType = "BU" Then
                                UpdateRiskArrays(sUnderlying & sExpiry & "BU" & sCOP & sngStrikePrice.ToString, a, sngPrice, sngANOV, 0)

                            Else
                                UpdateRiskArrays(sUnderlying & sExpiry & sCOP & sngStrikePrice.ToString, a, sngPrice, sngANOV, 0)
                            End If
                        Else
                            UpdateRiskArrays(sUnderlying & sExpiry & sType & sCOP & sngStrikePrice.ToString("#0.00"), a, sngPrice, sngANOV, 0)
                        End If

                        If gblPref.SPANSpreadExist = True Then
                            ' The buffered row uses the same slot order: the ANOV column holds the
                            ' premium, delta holds d and price is 0.
                            UpdateDtRiskArray(sUnderlying, sExpiry, sCOP, sngStrikePrice, a, sngPrice, sngANOV, 0, sExp, seg, sFileName, sType)
                        End If


                    Next
                Next
                If IsNothing(frmScripMast) = False Then frmScripMast.IncrementPgb(intTotalMatches, i)
            Next
            If IsNothing(frmScripMast) = False Then frmScripMast.pgb.Visible = False
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads ccDef spreads like ReadCCDefInfo, with these differences: leg expiries always come
    ''' from pLeg pe values, a single dSpread is also stored, and buffered spread rows are written
    ''' only when spread storage is on. With several dSpreads, each one goes under the bare
    ''' underlying and, when pLegs exist, under underlying+leg1+leg2.
    ''' </summary>
    Private Sub ReadCCDefInfoBEFOREMCXChanges(ByVal sText As String, ByVal sType As String, ByVal seg As Custom.ExchSegment)
        Try
            Dim matches As MatchCollection = GetMatchColl(sText, "ccDef")
            For Each pfMatch As Match In matches
                ' <ccDef is stripped before searching for cc, because <cc[^>]*> would otherwise
                ' open on the ccDef tag.
                Dim pfCodeMch As MatchCollection = GetMatchColl(pfMatch.Value.Replace("<ccDef", ""), "cc")
                Dim sUnderlying As String = pfCodeMch(0).Value.Replace("<cc>", "").Replace("</cc>", "")
                sUnderlying = sUnderlying.Replace("&amp;", "&")

                ' SOM is the first val inside somTiers. When there is none, it stays 0.
                Dim mColSOMTiers As MatchCollection = GetMatchColl(pfMatch.Value, "somTiers")
                Dim mColval As MatchCollection = Nothing
                Dim sngSOM As Single
                If mColSOMTiers.Count > 0 Then mColval = GetMatchColl(mColSOMTiers(0).Value, "val")
                If Not IsNothing(mColval) AndAlso mColval.Count > 0 Then
                    sngSOM = mColval(0).Value.Replace("<val>", "").Replace("</val>", "")
                End If

                Dim mctopts As MatchCollection = GetMatchColl(pfMatch.Value, "dSpread")
                Dim sngStrikePrice As Single = 0.0
                Dim WeekList() As String
                ReDim WeekList(1)

                If mctopts.Count > 1 Then
                    For Each Leg As Match In mctopts
                        Dim WeekMatches As MatchCollection = GetMatchColl(Leg.Value, "pLeg")
                        ReDim WeekList(1)
                        ' Only the first two pLeg elements are read; Math.Min keeps the index
                        ' inside WeekList. With no pLeg the loop does not run.
                        For i As Integer = 0 To Math.Min(1, WeekMatches.Count - 1)
                            Dim mcPe As MatchCollection = GetMatchColl(WeekMatches(i).Value, "pe")
                            If mcPe.Count > 0 Then
                                WeekList(i) = mcPe(0).Value.Replace("<pe>", "").Replace("</pe>", "")
                            End If
                        Next
                        Dim mCollVal2 As MatchCollection = GetMatchColl(Leg.Value, "val")
                        sngStrikePrice = mCollVal2(0).Value.Replace("<val>", "").Replace("</val>", "")

                        If WeekMatches.Count > 0 Then UpdateContDet(sUnderlying & WeekList(0) & WeekList(1), sngStrikePrice, sngSOM, 0)
                        UpdateContDet(sUnderlying, sngStrikePrice, sngSOM, 0)
                        If gblPref.SPANSpreadExist = True Then
                            UpdateDtSpreads(sUnderlying, sngStrikePrice, sngSOM, Seg:=seg, Leg1Exp:=WeekList(0), Leg2Exp:=WeekList(1))
                            If sUnderlying.ToUpper = "NIFTY" Then
                                UpdateDtSpreads("MINIFTY", sngStrikePrice, sngSOM, Seg:=seg, Leg1Exp:=WeekList(0), Leg2Exp:=WeekList(1))
                            End If
                        Else
                            If gblPref.SPANSpreadExist = True AndAlso sType = "DG" Then
                                UpdateDtSpreads(sUnderlying, sngStrikePrice, sngSOM, Seg:=seg, Leg1Exp:=WeekList(0), Leg2Exp:=WeekList(1))
                            End If
                        End If
                    Next
                Else
                    If mctopts.Count > 0 Then
                        Dim mcVals As MatchCollection = GetMatchColl(mctopts(0).Value, "val")
                        sngStrikePrice = mcVals(0).Value.Replace("<val>", "").Replace("</val>", "")
                        UpdateContDet(sUnderlying, sngStrikePrice, sngSOM, 0)
                        If gblPref.SPANSpreadExist = True Then
                            UpdateDtSpreads(sUnderlying, sngStrikePrice, sngSOM, Seg:=seg)
                            If sUnderlying.ToUpper = "NIFTY" Then
                                UpdateDtSpreads("MINIFTY", sngStrikePrice, sngSOM, Seg:=seg)
                            End If
                        Else
                            If gblPref.SPANSpreadExist = True AndAlso sType = "DG" Then
                                UpdateDtSpreads(sUnderlying, sngStrikePrice, sngSOM, Seg:=seg)
                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads each ccDef element: its cc name, SOM and dSpread inter-month spreads. The first
    ''' dSpread's val becomes the underlying-wide spread. Every dSpread is then stored per leg pair,
    ''' in g_htContractDetails under both leg orders and in the spread buffer. A ccDef with one or
    ''' no dSpread stores nothing.
    ''' </summary>
    Private Sub ReadCCDefInfo(ByVal sText As String, ByVal sType As String, ByVal seg As Custom.ExchSegment)
        Try
            Dim matches As MatchCollection = GetMatchColl(sText, "ccDef")

            For Each pfMatch As Match In matches
                ' <ccDef is stripped so that the cc pattern cannot open on the ccDef tag, whose
                ' name also starts with cc.
                Dim pfCodeMch As MatchCollection = GetMatchColl(pfMatch.Value.Replace("<ccDef", ""), "cc")
                Dim sUnderlying As String = pfCodeMch(0).Value.Replace("<cc>", "").Replace("</cc>", "")
                sUnderlying = sUnderlying.Replace("&amp;", "&")

                Dim mColSOMTiers As MatchCollection = GetMatchColl(pfMatch.Value, "somTiers")
                Dim mColval As MatchCollection = Nothing
                Dim sngSOM As Single
                If mColSOMTiers.Count > 0 Then mColval = GetMatchColl(mColSOMTiers(0).Value, "val")
                If Not IsNothing(mColval) AndAlso mColval.Count > 0 Then
                    sngSOM = mColval(0).Value.Replace("<val>", "").Replace("</val>", "")
                End If
                Dim mctopts As MatchCollection = GetMatchColl(pfMatch.Value, "dSpread")
                Dim sngStrikePrice As Single = 0.0
                Dim WeekList() As String
                ReDim WeekList(1)
                Dim tierMap As Dictionary(Of Integer, String()) = New Dictionary(Of Integer, String())()

                ' For MC and NG, leg expiries come from the IntraTiers map, keyed by tier number.
                ' Other types read them from pLeg elements inside each dSpread.
                If (sType = "MC" OrElse sType = "NG") Then
                    tierMap = GetLegExp(pfMatch.Value)
                End If


                If mctopts.Count > 1 Then
                    ' The first dSpread's val is stored against the bare underlying and as a
                    ' spread row with blank legs.
                    Dim mcVals As MatchCollection = GetMatchColl(mctopts(0).Value, "val")
                    sngStrikePrice = mcVals(0).Value.Replace("<val>", "").Replace("</val>", "")
                    UpdateContDet(sUnderlying, sngStrikePrice, sngSOM, 0)
                    UpdateDtSpreads(sUnderlying, sngStrikePrice, sngSOM, Seg:=seg)
                    ' The underlying named in this test also has its spread rows written under the
                    ' second name, so lookups under either name find the same values.
                    If sUnderlying.ToUpper = "NIFTY" Then
                        UpdateDtSpreads("MINIFTY", sngStrikePrice, sngSOM, Seg:=seg)
                    End If

                    For Each Leg As Match In mctopts
                        If (sType = "MC" OrElse sType = "NG") Then

                            Dim mctops = GetMatchColl(Leg.Value, "spread")
                            WeekList = New String() {"", ""}
                            If mctops.Count > 0 Then
                                ' The spread element holds a tier number. If the map has no such
                                ' tier, the legs stay blank.
                                Dim idxId = ClassLibrary.mdlCommon.Conv2Int(mctops(0).Value.Replace("<spread>", "").Replace("</spread>", ""))
                                If tierMap.ContainsKey(idxId) Then
                                    WeekList = tierMap.Item(idxId)
                                End If
                            End If

                        Else
                            Dim WeekMatches As MatchCollection = GetMatchColl(Leg.Value, "pLeg")
                            WeekList = New String() {"", ""}
                            ' A failure while reading legs is shown in a message box. Parsing then
                            ' continues with whatever leg expiries were read.
                            Try
                                For i As Integer = 0 To Math.Min(1, WeekMatches.Count - 1)
                                    Dim mcPe As MatchCollection = GetMatchColl(WeekMatches(i).Value, "pe")
                                    If mcPe.Count > 0 Then
                                        WeekList(i) = mcPe(0).Value.Replace("<pe>", "").Replace("</pe>", "")
                                    End If
                                Next
                            Catch ex As Exception
                                MsgBox(ex.ToString)
                            End Try

                        End If
                        Dim mCollVal2 As MatchCollection = GetMatchColl(Leg.Value, "val")
                        sngStrikePrice = mCollVal2(0).Value.Replace("<val>", "").Replace("</val>", "")


                        ' Both leg orders are stored. Legs E1 and E2 give keys ABCE1E2 and
                        ' ABCE2E1, so a lookup finds the spread whichever leg comes first.
                        UpdateContDet(sUnderlying & WeekList(0) & WeekList(1), sngStrikePrice, sngSOM, 0)
                        UpdateContDet(sUnderlying & WeekList(1) & WeekList(0), sngStrikePrice, sngSOM, 0)
                        ' This call needs m_dtSpreads, which ReadSpanFile loads only when spread
                        ' storage is on. Otherwise the call fails inside UpdateDtSpreads and is
                        ' only logged.
                        UpdateDtSpreads(sUnderlying, sngStrikePrice, sngSOM, Seg:=seg, Leg1Exp:=WeekList(0), Leg2Exp:=WeekList(1))
                        If sUnderlying.ToUpper = "NIFTY" Then
                            UpdateDtSpreads("MINIFTY", sngStrikePrice, sngSOM, Seg:=seg, Leg1Exp:=WeekList(0), Leg2Exp:=WeekList(1))
                        End If
                    Next

                End If

                Dim arrKeysCont(xSPAN.mdlCommon.g_htContractDetails.Count - 1) As String
                xSPAN.mdlCommon.g_htContractDetails.Keys.CopyTo(arrKeysCont, 0)
            Next

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the first exact &lt;p&gt; value of each phyPf portfolio as the underlying's price. It
    ''' stores the price in g_htContractDetails and, when spread storage is on, on the underlying's
    ''' spread row.
    ''' </summary>
    Private Sub ReadPhyPfInfo(ByVal sText As String, ByVal sType As String, ByVal Seg As Custom.ExchSegment)
        Try
            Dim matches As MatchCollection = GetMatchColl(sText, "phyPf")
            For Each pfMatch As Match In matches
                Dim pfCodeMch As MatchCollection = GetMatchColl(pfMatch.Value, "pfCode")
                Dim sUnderlying As String = pfCodeMch(0).Value.Replace("<pfCode>", "").Replace("</pfCode>", "")
                sUnderlying = sUnderlying.Replace("&amp;", "&")
                Dim mcPrice As MatchCollection = System.Text.RegularExpressions.Regex.Matches(pfMatch.Value, "<p>(.*?)</p>", RegexOptions.IgnoreCase + RegexOptions.Multiline + RegexOptions.Singleline)
                Dim sngPrice As Single = mcPrice(0).Value.Replace("<p>", "").Replace("</p>", "")
                UpdateContDet(sUnderlying, sngPrice)
                If gblPref.SPANSpreadExist = True Then
                    ' This overload matches by underlying only and updates the first row found for
                    ' it.
                    UpdateDtSpreads(sUnderlying, sngPrice, Seg)
                Else
                    If gblPref.SPANSpreadExist = True And sType = "DG" Then
                        UpdateDtSpreads(sUnderlying, sngPrice, Seg)
                    End If

                End If
            Next

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns every element named sMatch, ignoring case. Singleline lets the lazy body span lines.
    ''' Each match value includes the opening and closing tags, which callers strip with Replace. On
    ''' a regex error it returns Nothing; a caller that then reads Count or index 0 fails into its
    ''' own catch.
    ''' </summary>
    Private Function GetMatchColl(ByVal sText As String, ByVal sMatch As String) As MatchCollection
        Try
            Return System.Text.RegularExpressions.Regex.Matches(sText, GetExpr(sMatch), RegexOptions.IgnoreCase + RegexOptions.Multiline + RegexOptions.Singleline)
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function
    Private Function GetExpr(ByVal sStr As String) As String
        Try
            ' GetExpr("pe") gives <pe[^>]*>(.*?)</pe>. [^>]* accepts attributes but also longer
            ' tag names that start the same way, which is why some callers strip a longer tag
            ' first. The lazy body stops at the first closing tag of that name.
            Return "<" & sStr & "[^>]*>(.*?)</" & sStr & ">"
        Catch ex As Exception
            ErrorLog(ex)
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Adds sExpiry to the expiry list of the contract record under sKey, creating the record when
    ''' it is absent. Duplicates are skipped by exact string comparison. The record is written back
    ''' to the table after each change.
    ''' </summary>
    Private Sub UpdateExpiry(ByVal sKey As String, ByVal sExpiry As String)
        Dim TempExp() As String
        Try
            Dim TempRad As New xSPAN.mdlCommon.ContractDetails

            If xSPAN.mdlCommon.g_htContractDetails.ContainsKey(sKey) Then
                TempRad = CType(xSPAN.mdlCommon.g_htContractDetails(sKey), xSPAN.mdlCommon.ContractDetails)
                TempExp = TempRad.Expiries
                If Not TempExp Is Nothing Then
                    If Array.IndexOf(TempExp, sExpiry) = -1 Then
                        ' ReDim Preserve to Length grows the array by one. Two expiries become
                        ' three slots, and the new expiry goes in the last one.
                        ReDim Preserve TempExp(TempExp.Length)
                        TempExp(TempExp.Length - 1) = sExpiry
                        TempRad.Expiries = TempExp
                        xSPAN.mdlCommon.g_htContractDetails(sKey) = TempRad
                    End If
                Else
                    ' An existing record that has no list yet gets a one-element array.
                    ReDim Preserve TempExp(0)
                    TempExp(0) = sExpiry
                    TempRad.Expiries = TempExp
                    xSPAN.mdlCommon.g_htContractDetails(sKey) = TempRad
                End If

            Else
                Dim arrExpiry(0) As String
                arrExpiry(0) = sExpiry
                TempRad.Expiries = arrExpiry
                TempRad.Contract = sKey
                xSPAN.mdlCommon.g_htContractDetails.Add(sKey, TempRad)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Creates or updates the RAD under sKey. On an existing key only RA, ANOV, Delta and Price are
    ''' replaced, so fields set earlier, such as the delivery and unidirectional margins, are kept.
    ''' Callers pass values by position, and the slot names do not match for every caller. Futures
    ''' pass 0 as ANOV, d as Delta and the price as Price. Options pass the premium as ANOV, d as
    ''' Delta and 0 as Price.
    ''' </summary>
    Private Sub UpdateRiskArrays(ByVal sKey As String, ByVal a() As Single, ByVal sngANOV As Single, ByVal sngDelta As Single, ByVal sngPrice As Single)
        Try
            Dim TempRad As New xSPAN.mdlCommon.RAD
            If xSPAN.mdlCommon.g_htRiskArrays.ContainsKey(sKey) Then
                TempRad = CType(xSPAN.mdlCommon.g_htRiskArrays(sKey), xSPAN.mdlCommon.RAD)
                TempRad.RA = a
                TempRad.ANOV = sngANOV
                TempRad.Delta = sngDelta
                TempRad.Price = sngPrice
                xSPAN.mdlCommon.g_htRiskArrays(sKey) = TempRad
            Else
                TempRad.ContDesc = sKey
                TempRad.RA = a
                TempRad.ANOV = sngANOV
                TempRad.Delta = sngDelta
                TempRad.Price = sngPrice
                ' New records are keyed by ContDesc, which was just set to sKey.
                xSPAN.mdlCommon.g_htRiskArrays.Add(TempRad.ContDesc, TempRad)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps a distinct list of strikes per key in insertion order. Exact Single equality decides
    ''' what counts as a duplicate. Sorting is left to SortData.
    ''' </summary>
    Private Sub UpdateStrikePrices(ByVal sKey As String, ByVal sngStrikePrice As Single)
        Try
            Dim TempStk As New xSPAN.mdlCommon.StrikePrices
            Dim TempStkArr() As Single
            If xSPAN.mdlCommon.g_htStrikePrices.ContainsKey(sKey) Then
                TempStk = CType(xSPAN.mdlCommon.g_htStrikePrices(sKey), xSPAN.mdlCommon.StrikePrices)
                TempStkArr = TempStk.StrikePrice
                If Array.IndexOf(TempStkArr, sngStrikePrice) = -1 Then
                    ReDim Preserve TempStkArr(TempStkArr.Length)
                    TempStkArr(TempStkArr.Length - 1) = sngStrikePrice
                    TempStk.StrikePrice = TempStkArr
                    xSPAN.mdlCommon.g_htStrikePrices(sKey) = TempStk
                End If
            Else
                Dim arrNewStk(0) As Single
                arrNewStk(0) = sngStrikePrice
                TempStk.StrikePrice = arrNewStk
                TempStk.ContDesc = sKey
                xSPAN.mdlCommon.g_htStrikePrices.Add(sKey, TempStk)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the inter-month spread, SOM and IM value on the contract record under sKey, creating
    ''' the record when needed. All three are replaced even when 0 is passed, so a later call with 0
    ''' overwrites an earlier value.
    ''' </summary>
    Private Sub UpdateContDet(ByVal sKey As String, ByVal sngInterMonSpread As Single, ByVal sngSOM As Single, ByVal sngIMMult As Single)
        Try
            Dim TempCod As New xSPAN.mdlCommon.ContractDetails
            If xSPAN.mdlCommon.g_htContractDetails.ContainsKey(sKey) Then
                TempCod = CType(xSPAN.mdlCommon.g_htContractDetails(sKey), xSPAN.mdlCommon.ContractDetails)
                TempCod.IntraSpreads = sngInterMonSpread
                TempCod.SOM = sngSOM
                TempCod.IMSpread = sngIMMult
                xSPAN.mdlCommon.g_htContractDetails(sKey) = TempCod
            Else
                TempCod.Contract = sKey
                TempCod.IntraSpreads = sngInterMonSpread
                TempCod.SOM = sngSOM
                TempCod.IMSpread = sngIMMult
                xSPAN.mdlCommon.g_htContractDetails.Add(sKey, TempCod)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Price-only overload; the other fields of an existing record stay as they are.
    ''' </summary>
    Private Sub UpdateContDet(ByVal sKey As String, ByVal sngPrice As Single)
        Try
            Dim TempCod As New xSPAN.mdlCommon.ContractDetails
            If xSPAN.mdlCommon.g_htContractDetails.ContainsKey(sKey) Then
                TempCod = CType(xSPAN.mdlCommon.g_htContractDetails(sKey), xSPAN.mdlCommon.ContractDetails)
                TempCod.Price = sngPrice
                xSPAN.mdlCommon.g_htContractDetails(sKey) = TempCod
            Else
                TempCod.Contract = sKey
                TempCod.Price = sngPrice
                xSPAN.mdlCommon.g_htContractDetails.Add(sKey, TempCod)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Appends one buffered SPAN_RiskArray row. sPropExpiry must start with eight digits in
    ''' yyyyMMdd order. That date goes through SecondsFrom1980 and a fixed 52200 is added. Risk
    ''' values go into columns a1, a2 and so on, so the table must have at least as many a columns
    ''' as the array has values.
    ''' </summary>
    Private Sub UpdateDtRiskArray(ByVal sUnderLying As String, ByVal sExpiry As String, ByVal sCPType As String, ByVal sngStPr As Single, ByVal a() As Single, ByVal sngANOV As Single, ByVal sngDelta As Single, ByVal sngPrice As Single, ByVal sPropExpiry As String, ByVal seg As Custom.ExchSegment, ByVal sfilename As String, ByVal sType As String)
        Dim iStep As Integer = 0
        Try

            Dim dtExpiryDate As Date = DateSerial(CInt(sPropExpiry.Substring(0, 4)), CInt(sPropExpiry.Substring(4, 2)), CInt(sPropExpiry.Substring(6, 2)))
            Dim nExpirySecs As Integer = SecondsFrom1980(dtExpiryDate) + 52200
            iStep = 1
            ' The row is added before its fields are filled. An error at a later step therefore
            ' leaves that row in the buffer partly filled, and iStep in the log shows how far it
            ' got.
            Dim row As DataRow = m_dtRiskArray.Rows.Add()
            iStep = 2
            row("UnderLying") = sUnderLying
            row("Expiry") = nExpirySecs
            row("CPType") = sCPType
            row("StrikePrice") = sngStPr
            iStep = 3
            For iCnt As Integer = 0 To a.Length - 1
                row("a" & iCnt + 1) = a(iCnt)
            Next
            iStep = 4
            row("ANOV") = sngANOV
            row("delta") = sngDelta
            row("price") = sngPrice
            row("segment") = seg
            iStep = 5
            m_dtRiskArray.AcceptChanges()
            iStep = 6
            ' Rows are flushed in batches of exactly 5000. The buffer is bulk-copied and cleared
            ' without running the import procedure, which waits for the final iTbl 0 flush.
            If m_dtRiskArray.Rows.Count = 5000 Then UpdateSPANData(1, sfilename, sType, seg)
            iStep = 7
        Catch ex As Exception
            ErrorLog("Step:" & iStep & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Finds or creates the buffered spread row for an underlying and leg pair, then sets
    ''' IntraSpreads and SOM. A new row starts with 0 in each optional column the table has, and
    ''' Segment takes Seg. A value of -1 for dblPrice or dblIMVal leaves that column as it is.
    ''' IMSpreadVl and IMSpreads both receive dblIMVal.
    ''' </summary>
    Private Sub UpdateDtSpreads(ByVal sUnderLying As String, ByVal sngInterMonSpread As Single, ByVal sngSOM As Single, Optional ByVal dblPrice As Double = -1, Optional ByVal dblIMVal As Double = -1, Optional ByVal Leg1Exp As String = "", Optional ByVal Leg2Exp As String = "", Optional ByVal Seg As Custom.ExchSegment = Custom.ExchSegment.NSEFO)
        Try
            Dim row As DataRow()
            ' Legs are matched as exact strings, so a call with blank legs addresses the
            ' underlying-wide row.
            row = m_dtSpreads.Select("UnderLying='" & sUnderLying & "' and Leg1Exp='" & Leg1Exp & "' and Leg2Exp='" & Leg2Exp & "'")
            Dim drSPRD As DataRow = Nothing
            If row.Length = 0 Then
                drSPRD = m_dtSpreads.Rows.Add()
                drSPRD("UnderLying") = sUnderLying
                drSPRD("Leg1Exp") = Leg1Exp
                drSPRD("Leg2Exp") = Leg2Exp
                If drSPRD.Table.Columns.IndexOf("IMSpreadVl") <> -1 Then drSPRD("IMSpreadVl") = 0
                If drSPRD.Table.Columns.IndexOf("IMSpreads") <> -1 Then drSPRD("IMSpreads") = 0
                If drSPRD.Table.Columns.IndexOf("Price") <> -1 Then drSPRD("Price") = 0
                If drSPRD.Table.Columns.IndexOf("Segment") <> -1 Then drSPRD("Segment") = Seg
            Else
                drSPRD = row(0)
            End If
            drSPRD("IntraSpreads") = sngInterMonSpread
            drSPRD("SOM") = sngSOM
            If dblIMVal <> -1 AndAlso drSPRD.Table.Columns.IndexOf("IMSpreadVl") <> -1 Then drSPRD("IMSpreadVl") = dblIMVal
            If dblIMVal <> -1 AndAlso drSPRD.Table.Columns.IndexOf("IMSpreads") <> -1 Then drSPRD("IMSpreads") = dblIMVal
            If dblPrice <> -1 AndAlso drSPRD.Table.Columns.IndexOf("Price") <> -1 Then drSPRD("Price") = dblPrice
            m_dtSpreads.AcceptChanges()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Variant that matches by underlying only and sets no leg or segment column.
    ''' </summary>
    Private Sub UpdateDtSpreadsOld(ByVal sUnderLying As String, ByVal sngInterMonSpread As Single, ByVal sngSOM As Single, Optional ByVal dblPrice As Double = -1, Optional ByVal dblIMVal As Double = -1)
        Try
            Dim row As DataRow()
            row = m_dtSpreads.Select("UnderLying='" & sUnderLying & "'")
            Dim drSPRD As DataRow = Nothing
            If row.Length = 0 Then
                drSPRD = m_dtSpreads.Rows.Add()
                drSPRD("UnderLying") = sUnderLying
            Else
                drSPRD = row(0)
            End If
            drSPRD("IntraSpreads") = sngInterMonSpread
            drSPRD("SOM") = sngSOM
            If dblIMVal <> -1 AndAlso drSPRD.Table.Columns.IndexOf("IMSpreadVl") <> -1 Then drSPRD("IMSpreadVl") = dblIMVal
            If dblPrice <> -1 AndAlso drSPRD.Table.Columns.IndexOf("Price") <> -1 Then drSPRD("Price") = dblPrice
            m_dtSpreads.AcceptChanges()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Price overload. It takes the first row for the underlying whatever its legs; when there is
    ''' none, it creates a row with blank legs and the segment. It then sets Price.
    ''' </summary>
    Private Sub UpdateDtSpreads(ByVal sUnderLying As String, ByVal sngPrice As Single, ByVal Seg As Custom.ExchSegment)
        Try
            Dim row As DataRow()
            row = m_dtSpreads.Select("UnderLying='" & sUnderLying & "'")
            Dim drSPRD As DataRow = Nothing
            If row.Length = 0 Then
                drSPRD = m_dtSpreads.Rows.Add()
                drSPRD("UnderLying") = sUnderLying
                If drSPRD.Table.Columns.IndexOf("Segment") <> -1 Then drSPRD("Segment") = Seg
            Else
                drSPRD = row(0)
            End If

            drSPRD("Price") = sngPrice

            m_dtSpreads.AcceptChanges()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub UpdateSPANData(Optional ByVal iTbl As Integer = 0, Optional ByVal sFileName As String = "", Optional ByVal sType As String = "", Optional ByVal seg As Custom.ExchSegment = Custom.ExchSegment.None)
        Try
            Dim clsADO As New ClassLibrary.clsADO
            If iTbl = 0 Then
                clsADO.BulkCopy(m_dtRiskArray, "SPAN_RiskArray", g_sConnStr, 300, 500)
                clsADO.BulkCopy(m_dtSpreads, "SPAN_Spread", g_sConnStr, 300, 500)

                clsADO.BuildNewSQLCommand("Proc_SPANImportNew")
                Dim sName As String = sFileName.Substring(sFileName.LastIndexOf("\") + 1)
                clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FName", sName, ParameterDirection.Input)
                If isParameterExists("Proc_SPANImportNew", "@Spread", g_sConnStr) = True Then
                    clsADO.AddParameterToSQLCommand(SqlDbType.Int, "@Spread", 1, ParameterDirection.Input)
                End If
                If isParameterExists("Proc_SPANImportNew", "@seg", g_sConnStr) = True Then
                    clsADO.AddParameterToSQLCommand(SqlDbType.Int, "@Seg", seg, ParameterDirection.Input)
                End If
                If isParameterExists("Proc_SPANImportNew", "@type", g_sConnStr) = True Then
                    clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", sType, ParameterDirection.Input)
                End If
                clsADO.ExecuteStoredProcedure(g_sConnStr)

                m_dtRiskArray.Clear()
                m_dtSpreads.Clear()
            ElseIf iTbl = 1 Then
                clsADO.BulkCopy(m_dtRiskArray, "SPAN_RiskArray", g_sConnStr, 300, 500)
                m_dtRiskArray.Clear()
            ElseIf iTbl = 2 Then
                clsADO.BulkCopy(m_dtSpreads, "SPAN_Spread", g_sConnStr, 300, 500)
                clsADO.BuildNewSQLCommand("Proc_SPANImportNew")
                Dim sName As String = sFileName.Substring(sFileName.LastIndexOf("\") + 1)
                clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FName", sName, ParameterDirection.Input)
                If isParameterExists("Proc_SPANImportNew", "@Spread", g_sConnStr) = True Then
                    clsADO.AddParameterToSQLCommand(SqlDbType.Int, "@Spread", 1, ParameterDirection.Input)
                End If
                If isParameterExists("Proc_SPANImportNew", "@seg", g_sConnStr) = True Then
                    clsADO.AddParameterToSQLCommand(SqlDbType.Int, "@Seg", seg, ParameterDirection.Input)
                End If
                If isParameterExists("Proc_SPANImportNew", "@type", g_sConnStr) = True Then
                    clsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Type", sType, ParameterDirection.Input)
                End If
                clsADO.ExecuteStoredProcedure(g_sConnStr)

                clsADO.ExecuteStoredProcedure(g_sConnStr)

                m_dtSpreads.Clear()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try


    End Sub
    ''' <summary>
    ''' Reloads g_SPANExpiry from SpanHolidayDate as old expiry to new. The list is cleared first,
    ''' so an empty table leaves no mapping. A duplicate old expiry throws on Add, and only the rows
    ''' before it stay loaded.
    ''' </summary>
    Public Sub ReadExpiryHoliday()
        Try
            Dim sQry As String
            Dim clsADO As New ClassLibrary.clsADO
            sQry = "SELECT OldExpDate,NewExpDate FROM SpanHolidayDate WITH(NOLOCK)"
            Dim sqlEH As DataTable = clsADO.GetDataTable(sQry, g_sConnStr)

            g_SPANExpiry.Clear()

            If IsNothing(sqlEH) = False AndAlso sqlEH.Rows.Count >= 1 Then
                Dim i As Integer
                For i = 0 To sqlEH.Rows.Count - 1
                    g_SPANExpiry.Add(sqlEH.Rows(i).Item("OldExpDate").ToString, sqlEH.Rows(i).Item("NewExpDate").ToString)
                Next
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Returns the mapped expiry when g_SPANExpiry holds sExpiry as a key, and sExpiry unchanged
    ''' otherwise. The comparison is on the exact string.
    ''' </summary>
    Private Function GetProperExpiry(ByVal sExpiry As String) As String
        GetProperExpiry = sExpiry
        Try
            If g_SPANExpiry.IndexOfKey(sExpiry) <> -1 Then
                GetProperExpiry = g_SPANExpiry.Item(sExpiry).ToString
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Function
    ''' <summary>
    ''' Groups RSK_ARY records into one risk array per token, appending SCN_VAL values in file
    ''' order. Three records for token 101 with values 5, 7 and 9 give {5, 7, 9}. The token is the
    ''' g_htNMTokens value for TOKN_NM when mapped, otherwise TOKN_NM parsed as an integer. Records
    ''' whose token comes out as 0 are skipped.
    ''' </summary>
    Private Function getAllRiskArray(ByVal sText As String) As Hashtable
        getAllRiskArray = New Hashtable
        Try
            Dim matches As MatchCollection = GetMatchColl(sText, "RSK_ARY")
            For Each oMatch As Match In matches
                Dim mCollToken As MatchCollection = GetMatchColl(oMatch.Value, "TOKN_NM")
                Dim sToken As UInteger = 0
                Dim sCont As String = mCollToken(0).Value.Replace("<TOKN_NM>", "").Replace("</TOKN_NM>", "")
                If IsNothing(g_htNMTokens) = False AndAlso g_htNMTokens.Contains(sCont) = True Then
                    sToken = ClassLibrary.mdlCommon.Conv2UInt(g_htNMTokens(sCont))
                End If
                If sToken = 0 Then
                    sToken = ClassLibrary.mdlCommon.Conv2UInt(ClassLibrary.mdlCommon.Conv2Int(sCont))
                End If
                If Not sToken = 0 Then
                    If getAllRiskArray.Contains(sToken) Then
                        Dim arrrsk As Single() = CType(getAllRiskArray.Item(sToken), Single())
                        Dim mCollSpan As MatchCollection = GetMatchColl(oMatch.Value, "SCN_VAL")
                        Dim nValue As Single = mCollSpan(0).Value.Replace("<SCN_VAL>", "").Replace("</SCN_VAL>", "")
                        ReDim Preserve arrrsk(arrrsk.Length)
                        arrrsk(arrrsk.Length - 1) = nValue
                        getAllRiskArray.Item(sToken) = arrrsk
                    Else
                        Dim mCollSpan As MatchCollection = GetMatchColl(oMatch.Value, "SCN_VAL")
                        Dim nValue As Single = mCollSpan(0).Value.Replace("<SCN_VAL>", "").Replace("</SCN_VAL>", "")
                        Dim arrrsk(0) As Single
                        arrrsk(arrrsk.Length - 1) = nValue
                        getAllRiskArray.Add(sToken, arrrsk)
                    End If

                End If

            Next

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Token-based futures parser. For each CNTR_LTP record it resolves the token and takes the
    ''' name and expiry from m_htContractInfo. It maps the expiry through GetProperExpiry and
    ''' attaches the risk array from getAllRiskArray. It then stores delivery margins and prices and
    ''' adds a row to the returned table. It also saves the LTP on the token, for ReadSpreadInfo to
    ''' use.
    ''' </summary>
    Private Function ReadFuturesInfoNew(ByVal sText As String, ByVal sType As String, ByVal seg As Custom.ExchSegment, ByVal sFileName As String) As DataTable
        Dim htIMMult As New Hashtable
        ReadFuturesInfoNew = New DataTable
        Dim htRsk As Hashtable
        Try
            htRsk = getAllRiskArray(sText)

            Dim matches As MatchCollection = GetMatchColl(sText, "CNTR_LTP")
            For Each oMatch As Match In matches

                Dim seriesMatch As MatchCollection = GetMatchColl(oMatch.Value, "OCM_SMBL")
                Dim mCollToken As MatchCollection = GetMatchColl(oMatch.Value, "TOKN_NM")
                Dim sToken As UInteger = 0
                ' The token is taken from g_htNMTokens when TOKN_NM is mapped there; otherwise
                ' TOKN_NM is parsed as a number. This is the same rule getAllRiskArray uses, so
                ' the two lookups agree.
                Dim sCont As String = mCollToken(0).Value.Replace("<TOKN_NM>", "").Replace("</TOKN_NM>", "")
                If IsNothing(g_htNMTokens) = False AndAlso g_htNMTokens.Contains(sCont) = True Then
                    sToken = ClassLibrary.mdlCommon.Conv2UInt(g_htNMTokens(sCont))
                End If
                If sToken = 0 Then
                    sToken = ClassLibrary.mdlCommon.Conv2UInt(ClassLibrary.mdlCommon.Conv2Int(sCont))
                End If

                Dim sContract As String = ""
                Dim sExpiry As String = String.Empty

                ' A token missing from m_htContractInfo is skipped entirely: no risk array, no
                ' row, no LTP.
                If m_htContractInfo.Contains(sToken) Then
                    Dim ciInfo As New ContractInfo
                    ciInfo = CType(m_htContractInfo(sToken), ContractInfo)
                    sContract = ciInfo.Name
                    sExpiry = ciInfo.Expiry

                    sContract = sContract.Replace("&amp;", "&")

                    ' The expiry is remapped before any key is built, so risk keys, the expiry
                    ' list and the futures row all use the mapped value.
                    sExpiry = GetProperExpiry(sExpiry)

                    UpdateExpiry(sContract, sExpiry)

                    Dim sp As MatchCollection = GetMatchColl(oMatch.Value, "LTP")
                    Dim sngPrice As Single = sp(0).Value.Replace("<LTP>", "").Replace("</LTP>", "")
                    Dim sngANOV As Single = getDeltaValue(sContract)
                    Dim mctopts As Single()
                    ' ReDim to -1 gives an empty array, which stays in use when the token has no
                    ' RSK_ARY records.
                    ReDim mctopts(-1)
                    If htRsk.Contains(sToken) Then
                        mctopts = CType(htRsk(sToken), Single())
                    End If

                    Dim mcIMMult As MatchCollection = GetMatchColl(oMatch.Value, "OCM_IM_MULT")
                    Dim dblIMMult As Double = CSng(mcIMMult(0).Value.Replace("<OCM_IM_MULT>", "").Replace("</OCM_IM_MULT>", ""))
                    Dim sngIMMult As Double = sngPrice
                    Dim sngNum As Double = ciInfo.dblNum
                    Dim sngDeNum As Double = ciInfo.dblDeNum
                    ' htIMMult keeps the price of the first record seen for each contract name, so
                    ' every expiry of that name uses this price in the IM spread below.
                    If htIMMult.Contains(sContract) Then
                        sngIMMult = htIMMult(sContract)
                    Else
                        htIMMult.Add(sContract, sngIMMult)
                    End If
                    ' 1 is passed in the Delta slot of the risk array, in place of the
                    ' getDeltaValue result read above.
                    sngANOV = 1
                    Dim sExp As String = sExpiry
                    Dim sPropExp As String = sExpiry
                    Dim sDeliveryLongMgn As String = getValuefromXML(oMatch.Value, "OUM_MIN_DLVR_MNTH_CHRG_LNG")
                    Dim sDeliveryShortMgn As String = getValuefromXML(oMatch.Value, "OUM_MIN_DLVR_MNTH_CHRG_SHRT")
                    ' Delivery margins are stored on the RAD under name+expiry+NX0 before
                    ' UpdateRiskArrays runs. For type NX that call uses the same key and keeps
                    ' these fields, because it replaces only RA, ANOV, Delta and Price.
                    Dim sRiskKey As String = sContract.ToString & sPropExp & "NX" & "0"

                    If xSPAN.mdlCommon.g_htRiskArrays.ContainsKey(sRiskKey) Then
                        Dim rskArr As New xSPAN.mdlCommon.RAD
                        rskArr = CType(xSPAN.mdlCommon.g_htRiskArrays(sRiskKey), xSPAN.mdlCommon.RAD)
                        rskArr.DeliveryLongMgn = ClassLibrary.mdlCommon.Conv2Dbl(sDeliveryLongMgn)
                        rskArr.DeliveryShortMgn = ClassLibrary.mdlCommon.Conv2Dbl(sDeliveryShortMgn)
                        xSPAN.mdlCommon.g_htRiskArrays(sRiskKey) = rskArr
                    Else
                        Dim rskArr As New xSPAN.mdlCommon.RAD
                        rskArr.DeliveryLongMgn = ClassLibrary.mdlCommon.Conv2Dbl(sDeliveryLongMgn)
                        rskArr.DeliveryShortMgn = ClassLibrary.mdlCommon.Conv2Dbl(sDeliveryShortMgn)
                        xSPAN.mdlCommon.g_htRiskArrays.Add(sRiskKey, rskArr)
                    End If
                    If sType = "MC" OrElse sType = "NX" Then
                        UpdateRiskArrays(sContract & sExp & sType & "0", mctopts, 0, sngANOV, sngPrice)
                    ElseIf sType = "BF" Then
                        UpdateRiskArrays(sContract & sExp & "B" & "0", mctopts, 0, sngANOV, sngPrice)
                    Else
                        UpdateRiskArrays(sContract & sExp & "F" & "0", mctopts, 0, sngANOV, sngPrice)
                    End If

                    If sType = "SN" Then
                        UpdateDtFNO(ReadFuturesInfoNew, sContract, sngPrice, mctopts, sExpiry)
                    Else
                        UpdateDt(ReadFuturesInfoNew, sContract, sngPrice, mctopts, sExpiry, seg)
                    End If
                    If gblPref.SPANSpreadExist = True Then
                        UpdateDtRiskArray(sContract, sExpiry, "F", 0, mctopts, 0, sngANOV, sngPrice, sPropExp, seg, sFileName, sType)
                    End If

                    ' The IM spread is the multiplier times the first price seen for this name,
                    ' over 100, rounded to 2 places: 10 and 2500 give 250. It is stored as the
                    ' contract's inter-month spread, with the multiplier as IMSpread and SOM 0.
                    sngANOV = Math.Round(dblIMMult * sngIMMult / 100, 2)

                    UpdateContDet(sContract, sngANOV, 0, dblIMMult)

                    ' ContractInfo is a structure, so the local copy holding the new LTP has to be
                    ' written back into the table.
                    ciInfo.dblLTP = sngPrice
                    m_htContractInfo(sToken) = ciInfo
                End If
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Reads the contract master records. It refreshes the token info and, for NX, stores the
    ''' unidirectional margin per contract and expiry. For records whose OLP_LEG1 is 1, it computes
    ''' the inter-month spread from the IM multiplier and a token's LTP.
    ''' </summary>
    Private Sub ReadSpreadInfo(ByVal sText As String, ByVal sType As String, ByVal seg As Custom.ExchSegment)
        Try
            getAllContractInfo(sText)
            Dim matches As MatchCollection = GetMatchColl(sText, "OPM_CNTR_MSTR")
            Dim sngSOM As Single = 0
            Dim sngInterMonSpread As Single = 0

            For Each pfMatch As Match In matches
                Dim pfCodeMch As MatchCollection = GetMatchColl(pfMatch.Value, "OCM_SMBL")
                Dim sContName As String = pfCodeMch(0).Value.Replace("<OCM_SMBL>", "").Replace("</OCM_SMBL>", "")


                If sType = "NX" Then
                    ' Dashes are removed from the expiry, so YYYY-MM-DD becomes YYYYMMDD and the
                    ' key matches the one ReadFuturesInfoNew builds.
                    Dim sExpiry = getValuefromXML(pfMatch.Value, "OCM_EXP_DT").Replace("-", "")
                    Dim sLongMarginPer = getValuefromXML(pfMatch.Value, "OCM_LNG_ADHC_MRGN_PRCNTG")
                    Dim sShortMarginPer = getValuefromXML(pfMatch.Value, "OCM_SHRT_ADHC_MRGN_PRCNTG")
                    Dim sUnidirectionMgn = getValuefromXML(pfMatch.Value, "OCM_UNDRCNL_MRGN_PRCNTG")
                    Dim SMarginSideFlag = getValuefromXML(pfMatch.Value, "OCM_MRGN_SIDE_FLAG")
                    Dim sCont As String = sContName.ToString & sExpiry & "NX" & "0"
                    If xSPAN.mdlCommon.g_htRiskArrays.ContainsKey(sCont) Then
                        Dim rskArr As New xSPAN.mdlCommon.RAD
                        rskArr = CType(xSPAN.mdlCommon.g_htRiskArrays(sCont), xSPAN.mdlCommon.RAD)
                        rskArr.Unidirectionalmgn = ClassLibrary.mdlCommon.Conv2Dbl(sUnidirectionMgn)
                        xSPAN.mdlCommon.g_htRiskArrays(sCont) = rskArr
                    Else
                        Dim rskArr As New xSPAN.mdlCommon.RAD
                        rskArr.Unidirectionalmgn = ClassLibrary.mdlCommon.Conv2Dbl(sUnidirectionMgn)
                        xSPAN.mdlCommon.g_htRiskArrays.Add(sCont, rskArr)
                    End If
                End If


                Dim mctopts As MatchCollection = GetMatchColl(pfMatch.Value, "OLP_LEG1")
                If mctopts.Count > 0 Then
                    Dim nLeg1 As Double = ClassLibrary.mdlCommon.Conv2Int(mctopts(0).Value.Replace("<OLP_LEG1>", "").Replace("</OLP_LEG1>", ""))
                    ' Only the leg-1 record of a symbol computes a spread.
                    If nLeg1 = 1 Then

                        Dim sngLotSize As Double = 0
                        Dim sngExpiry As Double = 0
                        Dim sngMultiplier As Double = 0
                        Dim sngNum As Double = 0
                        Dim mctopSOMts As MatchCollection = GetMatchColl(pfMatch.Value, "OCM_IM_MULT")
                        sngMultiplier = ClassLibrary.mdlCommon.Conv2Dbl(mctopSOMts(0).Value.Replace("<OCM_IM_MULT>", "").Replace("</OCM_IM_MULT>", ""))
                        sngNum = 1
                        ' Every known token of the symbol receives the multiplier, and the first
                        ' known token supplies the LTP. An LTP exists only if ReadFuturesInfoNew
                        ' has already processed that token in this process; otherwise it is 0 and
                        ' the spread comes out 0.
                        Dim Tokens() As UInteger = getTokens(sContName)
                        Dim ciInfo As New ContractInfo
                        Dim bFound As Boolean = False
                        If IsNothing(Tokens) = False AndAlso Tokens.Length > 0 Then
                            For i As Integer = 0 To Tokens.Length - 1
                                Dim nToken As UInteger = Tokens(i)
                                If m_htContractInfo.Contains(nToken) Then
                                    ciInfo = CType(m_htContractInfo(nToken), ContractInfo)
                                    If bFound = False Then
                                        sngNum = ciInfo.dblLTP
                                        sngExpiry = ciInfo.dblDeNum
                                        sngLotSize = ciInfo.dblNum
                                    End If
                                    ciInfo.dblIMMult = sngMultiplier
                                    m_htContractInfo(nToken) = ciInfo
                                    bFound = True
                                Else
                                    ciInfo.dblIMMult = sngMultiplier
                                    m_htContractInfo.Add(nToken, ciInfo)
                                End If
                            Next
                        End If
                        If bFound = True Then
                            sngSOM = 0
                            ' Multiplier 5 and LTP 1200 give 60. The value goes to m_htSpread and
                            ' to the contract record, with SOM 0 and the multiplier as the IM
                            ' value.
                            sngInterMonSpread = Math.Round((sngMultiplier * sngNum / 100), 2)
                            If m_htSpread.Contains(sContName) = True Then
                                m_htSpread(sContName) = sngInterMonSpread
                            Else
                                m_htSpread.Add(sContName, sngInterMonSpread)
                            End If

                            UpdateContDet(sContName, sngInterMonSpread, sngSOM, sngMultiplier)

                        End If


                    End If

                End If

            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first element's inner text, or an empty string when the tag is absent. Only the
    ''' exact &lt;tag&gt; and &lt;/tag&gt; strings are removed, so an opening tag with attributes
    ''' stays in the result.
    ''' </summary>
    Private Function getValuefromXML(ByVal strxml As String, ByVal sTAG2Search As String) As String
        getValuefromXML = ""
        Try
            Dim mctopts As MatchCollection
            mctopts = GetMatchColl(strxml, sTAG2Search)
            If mctopts.Count > 0 Then
                getValuefromXML = mctopts(0).Value.Replace("<" & sTAG2Search & ">", "").Replace("</" & sTAG2Search & ">", "")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Applies the same spread rule as ReadSpreadInfo, but to OPM_LEG_PRIO records with OLP_SMBL
    ''' and OLP_IM_MULT, and without the unidirectional margin step. A record with no OLP_LEG1 fails
    ''' at index 0, and the catch ends the loop.
    ''' </summary>
    Private Sub ReadSpreadInfoOld(ByVal sText As String)
        Try
            getAllContractInfo(sText)
            Dim matches As MatchCollection = GetMatchColl(sText, "OPM_LEG_PRIO")
            Dim sngSOM As Single = 0
            Dim sngInterMonSpread As Single = 0

            For Each pfMatch As Match In matches
                Dim pfCodeMch As MatchCollection = GetMatchColl(pfMatch.Value, "OLP_SMBL")
                Dim sContName As String = pfCodeMch(0).Value.Replace("<OLP_SMBL>", "").Replace("</OLP_SMBL>", "")

                Dim mctopts As MatchCollection = GetMatchColl(pfMatch.Value, "OLP_LEG1")
                Dim nLeg1 As Double = ClassLibrary.mdlCommon.Conv2Int(mctopts(0).Value.Replace("<OLP_LEG1>", "").Replace("</OLP_LEG1>", ""))
                If nLeg1 = 1 Then

                    Dim sngLotSize As Double = 0
                    Dim sngExpiry As Double = 0
                    Dim sngMultiplier As Double = 0
                    Dim sngNum As Double = 0
                    Dim mctopSOMts As MatchCollection = GetMatchColl(pfMatch.Value, "OLP_IM_MULT")
                    sngMultiplier = ClassLibrary.mdlCommon.Conv2Dbl(mctopSOMts(0).Value.Replace("<OLP_IM_MULT>", "").Replace("</OLP_IM_MULT>", ""))
                    sngNum = 1
                    Dim Tokens() As UInteger = getTokens(sContName)
                    Dim ciInfo As New ContractInfo
                    Dim bFound As Boolean = False
                    If IsNothing(Tokens) = False AndAlso Tokens.Length > 0 Then
                        For i As Integer = 0 To Tokens.Length - 1
                            Dim nToken As UInteger = Tokens(i)
                            If m_htContractInfo.Contains(nToken) Then
                                ciInfo = CType(m_htContractInfo(nToken), ContractInfo)
                                If bFound = False Then
                                    sngNum = ciInfo.dblLTP
                                    sngExpiry = ciInfo.dblDeNum
                                    sngLotSize = ciInfo.dblNum
                                End If
                                ciInfo.dblIMMult = sngMultiplier
                                m_htContractInfo(nToken) = ciInfo
                                bFound = True
                            Else
                                ciInfo.dblIMMult = sngMultiplier
                                m_htContractInfo.Add(nToken, ciInfo)
                            End If
                        Next
                    End If
                    If bFound = True Then
                        sngSOM = 0
                        sngInterMonSpread = Math.Round((sngMultiplier * sngNum / 100), 2)
                        If m_htSpread.Contains(sContName) = True Then
                            m_htSpread(sContName) = sngInterMonSpread
                        Else
                            m_htSpread.Add(sContName, sngInterMonSpread)
                        End If

                        UpdateContDet(sContName, sngInterMonSpread, sngSOM, sngMultiplier)

                    End If


                End If

            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Fills m_htContractInfo and m_htUnderlyingInfo from the file's OPM_CNTR_MSTR records. Each
    ''' record gives a token, a symbol, an expiry reformatted to yyyyMMdd, a numerator and a
    ''' denominator. LTP is passed as -1, so a price already stored for the token is kept.
    ''' </summary>
    Private Sub getAllContractInfo(ByVal sText As String)
        Try

            Dim matches As MatchCollection = GetMatchColl(sText, "OPM_CNTR_MSTR")
            For Each oMatch As Match In matches

                Dim seriesMch As MatchCollection = GetMatchColl(oMatch.Value, "OCM_TOKN_NM")
                Dim nToken As UInteger = 0
                Dim sCont As String = seriesMch(0).Value.Replace("<OCM_TOKN_NM>", "").Replace("</OCM_TOKN_NM>", "")
                If IsNothing(g_htNMTokens) = False AndAlso g_htNMTokens.ContainsKey(sCont) = True Then
                    nToken = ClassLibrary.mdlCommon.Conv2UInt(g_htNMTokens(sCont))
                End If
                If nToken = 0 Then
                    nToken = ClassLibrary.mdlCommon.Conv2UInt(ClassLibrary.mdlCommon.Conv2Int(sCont))
                End If
                seriesMch = GetMatchColl(oMatch.Value, "OCM_SMBL")
                Dim sContName As String = seriesMch(0).Value.Replace("<OCM_SMBL>", "").Replace("</OCM_SMBL>", "")
                Dim sExpiry As String = String.Empty

                seriesMch = GetMatchColl(oMatch.Value, "OCM_EXP_DT")
                Dim sngExp As Double
                Dim sngNum As Double

                Dim dtExp As Date = ClassLibrary.mdlCommon.Conv2Date(seriesMch(0).Value.Replace("<OCM_EXP_DT>", "").Replace("</OCM_EXP_DT>", ""))

                sExpiry = dtExp.ToString("yyyyMMdd")

                seriesMch = GetMatchColl(oMatch.Value, "OCM_MF_NMR")
                sngNum = ClassLibrary.mdlCommon.Conv2Dbl(seriesMch(0).Value.Replace("<OCM_MF_NMR>", "").Replace("</OCM_MF_NMR>", ""))

                seriesMch = GetMatchColl(oMatch.Value, "OCM_MF_DMR")
                sngExp = ClassLibrary.mdlCommon.Conv2Dbl(seriesMch(0).Value.Replace("<OCM_MF_DMR>", "").Replace("</OCM_MF_DMR>", ""))


                UpdateContInfoHT(nToken, sContName, sExpiry, sngNum, -1, sngExp)
                UpdateUnderlyingHT(sContName, nToken)
            Next

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds the token to the symbol's list unless it is already there, creating the list for a new
    ''' symbol.
    ''' </summary>
    Private Sub UpdateUnderlyingHT(ByVal sCont As String, ByVal TokenNM As UInteger)
        Try
            Dim arr As ArrayList

            If m_htUnderlyingInfo.Contains(sCont) Then
                arr = New ArrayList
                arr = CType(m_htUnderlyingInfo(sCont), ArrayList)
                If arr.Contains(TokenNM) = False Then arr.Add(TokenNM)
                m_htUnderlyingInfo(sCont) = arr
            Else
                Dim arr1 As New ArrayList
                arr1.Add(TokenNM)
                m_htUnderlyingInfo.Add(sCont, arr1)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Creates or refreshes the ContractInfo for a token. Name, expiry, numerator and denominator
    ''' are always replaced. A dblLTP of -1 keeps the stored LTP. dblIMMult is never set here, so a
    ''' multiplier set by ReadSpreadInfo is kept.
    ''' </summary>
    Private Sub UpdateContInfoHT(ByVal TokenNM As UInteger, ByVal sCont As String, ByVal sExpiry As String, ByVal dblNum As Double, ByVal dblLTP As Double, ByVal dblDeNum As Double)
        Try
            Dim ciInfo As ContractInfo
            If m_htContractInfo.Contains(TokenNM) Then
                ciInfo = CType(m_htContractInfo(TokenNM), ContractInfo)
                ciInfo.Name = sCont
                ciInfo.Expiry = sExpiry
                ciInfo.dblNum = dblNum
                If dblLTP <> -1 Then ciInfo.dblLTP = dblLTP
                ciInfo.dblDeNum = dblDeNum
                m_htContractInfo(TokenNM) = ciInfo
            Else
                Dim ciNew As New ContractInfo
                ciNew.Name = sCont
                ciNew.Expiry = sExpiry
                If dblLTP <> -1 Then ciNew.dblLTP = dblLTP
                ciNew.dblNum = dblNum
                ciNew.dblDeNum = dblDeNum
                m_htContractInfo.Add(TokenNM, ciNew)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the stored spread for the symbol. When the symbol is absent, the function's default
    ''' value 0 is returned.
    ''' </summary>
    Private Function getDeltaValue(ByVal sContract As String) As Single
        Try
            If m_htSpread.Contains(sContract) Then
                getDeltaValue = m_htSpread(sContract)

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Per-token record. dblNum and dblDeNum come from the price numerator and denominator columns
    ''' or from the OCM_MF_NMR and OCM_MF_DMR tags. dblLTP is set by ReadFuturesInfoNew and
    ''' dblIMMult by ReadSpreadInfo. As a structure it is copied when read from a hashtable, hence
    ''' the write-backs after each change.
    ''' </summary>
    Private Structure ContractInfo
        Public Name As String
        Public Expiry As String
        Public dblIMMult As Double
        Public dblLTP As Double
        Public dblNum As Double
        Public dblDeNum As Double
    End Structure
    ''' <summary>
    ''' Returns the symbol's tokens as an array, or an empty array for an unknown symbol.
    ''' </summary>
    Private Function getTokens(ByVal sCont As String) As UInteger()
        getTokens = New UInteger() {}
        Try
            If m_htUnderlyingInfo.Contains(sCont) Then
                Dim arr As New ArrayList
                arr = CType(m_htUnderlyingInfo(sCont), ArrayList)
                ReDim getTokens(arr.Count - 1)
                arr.CopyTo(getTokens)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Loads every scrip master row into the token tables, converting stored expiry seconds back to
    ''' yyyyMMdd text. A NULL in Scripcode or in a price column throws and stops the load at that
    ''' row.
    ''' </summary>
    Public Sub getAllContractInfo()
        Try
            Dim sQry As String
            Dim clsADO As New ClassLibrary.clsADO
            sQry = "Select * From ScripMasterNCDEX"
            Dim dtNCDEX As DataTable = clsADO.GetDataTable(sQry, g_sConnStr)
            If IsNothing(dtNCDEX) = False AndAlso dtNCDEX.Rows.Count > 0 Then
                For i As Integer = 0 To dtNCDEX.Rows.Count - 1
                    Dim nToken As UInteger = dtNCDEX.Rows(i)("Scripcode")
                    Dim sContName As String = dtNCDEX.Rows(i)("Name").ToString.Trim
                    Dim dtExpiry As Date = ClassLibrary.mdlCommon.SecondsFrom1980ToDt(ClassLibrary.mdlCommon.Conv2Int(dtNCDEX.Rows(i)("Expiry")))
                    Dim sExpiry As String = dtExpiry.ToString("yyyyMMdd")
                    Dim sngNum As Double = dtNCDEX.Rows(i)("Price_Numerator")
                    Dim sngDeNum As Double = dtNCDEX.Rows(i)("Price_Denominator")
                    UpdateContInfoHT(nToken, sContName, sExpiry, sngNum, -1, sngDeNum)
                    UpdateUnderlyingHT(sContName, nToken)
                Next
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds a fixed offset per segment to a token unless htSegMaster already contains the segment;
    ''' in that case Exit Try skips to the Return and the value comes back unchanged. A segment
    ''' without a case is also unchanged. 123 for mcCOMM gives 20000123.
    ''' </summary>
    Public Function getNewToken(ByVal lngAddValue As Long, ByVal Segment As Custom.ExchSegment, ByVal htSegMaster As Hashtable) As Long
        Try
            If IsNothing(htSegMaster) = False AndAlso htSegMaster.Contains(Segment) = True Then Exit Try
            Select Case Segment
                Case Custom.ExchSegment.ncFNO
                    lngAddValue += 10000000
                Case Custom.ExchSegment.mcCOMM
                    lngAddValue += 20000000
                Case Custom.ExchSegment.ncCURR
                    lngAddValue += 30000000
                Case Custom.ExchSegment.bfFNO
                    lngAddValue += 40000000
                Case Custom.ExchSegment.bfBSECURR
                    lngAddValue += 50000000
                Case Custom.ExchSegment.dgmcfno
                    lngAddValue += 60000000
                Case Custom.ExchSegment.ncCOMM
                    lngAddValue += 70000000
                Case Custom.ExchSegment.bgBSECOMM
                    lngAddValue += 80000000
                Case Custom.ExchSegment.nmCOMM
                    lngAddValue += 90000000
            End Select

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return lngAddValue
    End Function
    ''' <summary>
    ''' Maps each tier number tn in the first IntraTiers block to its start and end leg expiries
    ''' {sPe, ePe}. Tiers without sPe are skipped, and a repeated tn keeps the later pair.
    ''' </summary>
    Private Function GetLegExp(ByVal sText As String) As Dictionary(Of Integer, String())
        Dim pairs As New Dictionary(Of Integer, String())

        Try
            Dim matches As MatchCollection = GetMatchColl(sText, "IntraTiers")
            If (matches.Count > 0) Then
                Dim tierMatches As MatchCollection = GetMatchColl(matches(0).Value, "Tier")
                For Each tier As Match In tierMatches

                    Dim pelist As MatchCollection = GetMatchColl(tier.Value, "sPe")
                    If (pelist.Count > 0) Then
                        Dim tnmMatch As MatchCollection = GetMatchColl(tier.Value, "tn")
                        Dim eMatch As MatchCollection = GetMatchColl(tier.Value, "ePe")
                        Dim tn As Integer = ClassLibrary.mdlCommon.Conv2Int(tnmMatch(0).Value.Replace("<tn>", "").Replace("</tn>", ""))
                        Dim pelegs As String() = New String(1) {}

                        pelegs(0) = pelist(0).Value.Replace("<sPe>", "").Replace("</sPe>", "")
                        pelegs(1) = eMatch(0).Value.Replace("<ePe>", "").Replace("</ePe>", "")

                        If pairs.ContainsKey(tn) Then
                            pairs(tn) = pelegs
                        Else
                            pairs.Add(tn, pelegs)
                        End If

                    End If

                Next
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

        Return pairs
    End Function
    ''' <summary>
    ''' Returns the path to parse. For a zip, each entry is extracted next to the archive and the
    ''' last extracted path is returned. For .gz it returns the decompressed file's path. Otherwise,
    ''' or when nothing is extracted, the original path comes back.
    ''' </summary>
    Private Function UncompressFileifRequired(ByVal sFileName As String) As String
        UncompressFileifRequired = sFileName
        Try
            Dim ofileInfo As New IO.FileInfo(sFileName)
            If C1.C1Zip.C1ZipFile.IsZipFile(sFileName) Then ' Zip
                Dim zipFile As New C1.C1Zip.C1ZipFile
                zipFile.Open(sFileName)
                zipFile.Password = ""
                Dim sPath As String = sFileName.Substring(0, sFileName.LastIndexOf("\") + 1)
                ' Each entry's full path must lie under the archive's own directory; an entry that
                ' resolves elsewhere, for example through ..\, is skipped rather than extracted.
                Dim sBaseDir As String = Path.GetFullPath(If(sPath.Length = 0, Directory.GetCurrentDirectory(), sPath))
                If Not sBaseDir.EndsWith(Path.DirectorySeparatorChar.ToString()) Then sBaseDir &= Path.DirectorySeparatorChar.ToString()
                For Each ent As C1.C1Zip.C1ZipEntry In zipFile.Entries

                    Dim sfileName1 As String = sPath & ent.FileName
                    If Not Path.GetFullPath(sfileName1).StartsWith(sBaseDir, StringComparison.OrdinalIgnoreCase) Then Continue For
                    zipFile.Entries.Extract(ent.FileName, sfileName1)
                    ' With several entries the last one extracted wins, so the caller parses only
                    ' that file.
                    UncompressFileifRequired = sfileName1
                Next
            ElseIf ofileInfo.Extension = ".gz" Then ' gz
                ' Decompressfile takes the path ByRef and replaces it with the output path on
                ' success. On failure the .gz path itself is returned.
                Decompressfile(sFileName)
                UncompressFileifRequired = sFileName
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Decompresses a gzip file into the same folder and, on success, replaces sFileName with the
    ''' new path. The output name drops .gz and keeps the inner extension, so data.spn.gz becomes
    ''' data.spn. With no inner extension .txt is used, so data.gz becomes data.txt.
    ''' </summary>
    Public Sub Decompressfile(ByRef sFileName As String)


        ' get the stream of the source file
        Dim inFile As System.IO.FileStream = Nothing
        ' get the stream of the destination file
        Dim outFile As System.IO.FileStream = Nothing


        Dim Decompress As System.IO.Compression.GZipStream = Nothing
        Try
            Dim ofileInfo As IO.FileInfo = New IO.FileInfo(sFileName)
            Dim filenameCut As String = ofileInfo.Name

            Dim ext1 As String = filenameCut.Substring(filenameCut.LastIndexOf("."))
            Dim filenameSource As String = filenameCut.Replace(ext1, "")
            Dim indx As Integer = filenameSource.LastIndexOf(".")
            Dim ext2 As String = ".txt"
            If Not indx = -1 Then
                ext2 = filenameSource.Substring(indx)
                Dim timpro As String = filenameSource.Replace(ext2, "")
                filenameSource = timpro
            End If
            Dim NewFileName As String = ofileInfo.Directory.ToString & "\" & filenameSource & ext2
            Dim destDir As String = Mid$(sFileName, 1, sFileName.LastIndexOf("\"))

            ' get the stream of the source file
            inFile = New System.IO.FileStream(sFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)


            ' Because the uncompressed size of the file is unknown, 
            ' we are using an arbitrary buffer size.

            Decompress = New System.IO.Compression.GZipStream(inFile, System.IO.Compression.CompressionMode.Decompress, True)

            Dim sReadByte(4) As Byte

            ' In the gzip format the last four bytes hold the uncompressed length. They are read
            ' here, and the stream is rewound to 0 so that decompression starts at the header.
            inFile.Position = inFile.Length - 4
            inFile.Read(sReadByte, 0, 4)
            inFile.Position = 0
            ' Each read may fill up to b bytes starting at Start, and the array then grows by b+1
            ' elements before the next read, so room for b more bytes always remains. After a full
            ' first read, Start is 50000 and the array grows from 50001 to 100002 elements.
            Dim b As Integer = 50000
            Dim sData(b) As Byte
            Dim Start As Integer = 0
            Dim tcount As Integer = 0
            While True
                Dim iBytesRead As Integer = Decompress.Read(sData, Start, b)

                If iBytesRead = 0 Then
                    Exit While
                End If
                ReDim Preserve sData(sData.Length + b)

                Start = Start + iBytesRead

                tcount = tcount + iBytesRead
            End While
            ' Only tcount bytes are written, so the unfilled tail of the buffer is not saved.
            outFile = New System.IO.FileStream(NewFileName, System.IO.FileMode.Create)
            outFile.Write(sData, 0, tcount)
            sFileName = NewFileName
        Catch ex As Exception
            ErrorLog(ex)
        Finally
            If Not inFile Is Nothing Then inFile.Close()
            If Not Decompress Is Nothing Then Decompress.Close()
            If Not outFile Is Nothing Then outFile.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only for type SN when the file name after the last backslash contains .s., as
    ''' in abc.s.xml. It returns False for every other type and on any error.
    ''' </summary>
    Private Function isFirstSpan(ByVal sFilePath As String, ByVal sType As String) As Boolean
        isFirstSpan = False
        Try
            Dim nPos As Integer = sFilePath.LastIndexOf("\")
            Dim sFileName As String = sFilePath.Substring(nPos + 1)
            If sType = "SN" Then
                If sFileName.Contains(".s.") Then
                    isFirstSpan = True
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
End Module
