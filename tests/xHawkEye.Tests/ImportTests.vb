' Tests of the server's import jobs through their own classes and forms, each on a small file of its own,
' against the SQL Server stand-in that ./test.sh starts (db/001_tables.sql, db/200_menus_imports.sql).
Imports ClassLibrary
Imports xHawkEyeServer
Imports xHawkEyeServer.mdlCommon

<Collection("xSPAN tables")>
Public Class ImportTests

    Private Shared Function Rows(ByVal sSql As String) As DataTable
        Return New clsADO().GetDataTable(sSql, DatabaseTests.ConnStr())
    End Function

    ''' <summary>A line of iFields fields joined by sSep, the fields given as "index=value;..." and the rest empty.</summary>
    Private Shared Function Line(ByVal iFields As Integer, ByVal sSep As String, ByVal sValues As String) As String
        Dim asField(iFields - 1) As String
        For Each sPair As String In sValues.Split(";"c)
            asField(CInt(sPair.Split("="c)(0))) = sPair.Split("="c)(1)
        Next
        Return String.Join(sSep, asField.Select(Function(x) If(x, "")))
    End Function

    ''' <summary>The 25th of next month, the expiry the test files give, and its D2N time.</summary>
    Private Shared ReadOnly Expiry As Date = New Date(Today.Year, Today.Month, 25).AddMonths(1)
    Private Shared ReadOnly ExpiryN As Integer = CInt((Expiry - #1/1/1980#).TotalSeconds)

    ''' <summary>
    ''' A scrip master file of its own through the scrip master import (MasterUpdates ProcessScripMasterUpdate, as frmMasterImport
    ''' runs it) for a segment: its reader stages the contract and the segment's procedure carries it into the master.
    ''' {N} is the expiry in seconds from 1980 (NSE files), {D} as MCX writes it.
    ''' </summary>
    <Theory>
    <InlineData(2, "NEATFO|1", "|", 64, "0=880001;2=FUTIDX;3=NIFTY;4=XX;6={N};7=-1;8=XX;14=1;31=50;32=5;63=1", "ScripMaster WHERE Exch = 'N' AND ExchType = 'D'", 880001, "NIFTY", 50, 0.05)>
    <InlineData(4, "MCX contracts", ",", 66, "1=FUTCOM;2=880002;4=GOLDM;5=GOLD;9={D};18=10;19=1;44=N", "ScripMasterMCX WHERE Exch = 'M' AND ExchType = 'M'", 880002, "GOLDM", 10, 1.0)>
    <InlineData(17, "NEATCO|1", "|", 33, "0=880003;2=FUTCOM;3=CRUDEOIL;4=XX;6={N};7=0;8=XX;14=1;31=100;32=10", "ScripMaster WHERE Exch = 'N' AND ExchType = 'G'", 880003, "CRUDEOIL", 100, 0.1)>
    Public Sub ScripMasterFileCarriesIntoTheMaster(ByVal iSeg As Integer, ByVal sHeader As String, ByVal sSep As String, ByVal iFields As Integer,
                                                   ByVal sValues As String, ByVal sMaster As String, ByVal iToken As Integer, ByVal sName As String,
                                                   ByVal iLot As Integer, ByVal dTick As Double)
        ImportMaster(iSeg, sHeader, Line(iFields, sSep, sValues.Replace("{N}", ExpiryN.ToString).Replace("{D}", Expiry.ToString("ddMMMyyyy", Globalization.CultureInfo.InvariantCulture).ToUpper)))
        Dim dt As DataTable = Rows("SELECT Name, MktLot, TickSize, Expiry, AllowedInMaster FROM " & sMaster & " AND ScripCode = " & iToken)
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(sName, dt.Rows(0)("Name").ToString)
        Assert.Equal(iLot, CInt(dt.Rows(0)("MktLot")))
        Assert.Equal(dTick, CDbl(dt.Rows(0)("TickSize")), 3)
        Assert.Equal(ExpiryN, CInt(dt.Rows(0)("Expiry")))
        Assert.Equal("Y", dt.Rows(0)("AllowedInMaster").ToString)
    End Sub

    ''' <summary>The scrip master import of a two-line file (header, one contract), modal boxes answered No.</summary>
    Private Shared Sub ImportMaster(ByVal iSeg As Integer, ByVal sHeader As String, ByVal sLine As String)
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "master_" & Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllLines(sFile, New String() {sHeader, sLine})
        Dim tmrAnswer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler tmrAnswer.Tick, AddressOf ServerStartTests.AnswerModalBoxes
        tmrAnswer.Start()
        Try
            Dim oScrip As New MasterUpdates.clsScripMasterUpdate
            oScrip.ConnectionString = DatabaseTests.ConnStr()
            MasterUpdates.mdlCommon.ProcessScripMasterUpdate(iSeg, sFile, "")
        Finally
            tmrAnswer.Dispose()
            File.Delete(sFile)
        End Try
    End Sub

    ''' <summary>
    ''' One trade line of each layout read by clsReadTrdFile (the trade import's reader) from a file of its own, staged and
    ''' moved into Trades by the type's upload procedure. {T} is today's trade time, {E} the expiry (25th of next month).
    ''' </summary>
    <Theory>
    <InlineData(eUploadType.NSE, "1001,11,RELIANCE,EQ,RELIANCE IND,0,1,1,12345,1,1,10,2500.50,1,IMPC01,PART1,,,,{T},{T},1000000001,0,{T},CTCL1",
                "IMPC01", 0, "RELIANCE", "B", 10, 25005.0, "", 0.0)>
    <InlineData(eUploadType.NSEFNO, "2001,11,OPTIDX,NIFTY,{E},24000.00,CE,NIFTY OPT,1,RL,1,12345,1,2,50,120.25,1,IMPC02,PART1,OPEN,UNCOVER,{T},{T},2000000001,0,{T},CTCL2",
                "IMPC02", 2, "NIFTY", "S", 50, 6012.5, "CE", 24000.0)>
    <InlineData(eUploadType.NSECurr, "3001,11,FUTCUR,USDINR,{E},0,XX,USDINR FUT,1,RL,1,12345,1,1,1000,83.5,1,IMPC03,PART1,OPEN,UNCOVER,{T},{T},3000000001,0,{T},CTCL3",
                "IMPC03", 3, "USDINR", "B", 1000, 83500.0, "", 0.0)>
    <InlineData(eUploadType.MCX, "4001,11,,FUTCOM,GOLD,{E},,0,XX,GOLD FUT,1,,,U1,,1,2,70000,,IMPC04,,,,,{T}",
                "IMPC04", 4, "GOLD", "B", 2, 140000.0, "", 0.0)>
    Public Sub TradeFileLineBecomesATrade(ByVal eType As eUploadType, ByVal sLine As String, ByVal sClient As String, ByVal iSeg As Integer,
                                          ByVal sSymbol As String, ByVal sBuySell As String, ByVal iQty As Integer, ByVal dValue As Double,
                                          ByVal sOptType As String, ByVal dStrike As Double)
        ' What the server's start sets: the database of the program and of its SPAN library, the installation's client type.
        g_sConnStr = DatabaseTests.ConnStr()
        xSPAN.mdlCommon.g_sSpanConnStr = g_sConnStr
        If gblVar.ClientType Is Nothing Then gblVar.ClientType = "STD"
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "trades_" & Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllText(sFile, sLine.Replace("{T}", Today.ToString("dd MMM yyyy", Globalization.CultureInfo.InvariantCulture) & " 10:15:20").Replace("{E}", Expiry.ToString("ddMMMyyyy", Globalization.CultureInfo.InvariantCulture).ToUpper) & vbCrLf)
        Dim bAutoSpan As Boolean = g_bisAutoSpanRunning
        Try
            Assert.True(New clsADO().ExecuteNonQuery("DELETE FROM Trades WHERE ClientCode = '" & sClient & "'", g_sConnStr))
            g_iNCLinesRead = 0 : g_iNDLinesRead = 0 : g_iCULinesRead = 0 : g_iMXLinesRead = 0
            ' The F&O pass would start the console's SPAN process, which runs on its own once a day.
            g_bisAutoSpanRunning = True
            Dim oRead As New clsReadTrdFile("", 0)
            oRead.UploadType = eType
            oRead.FileName = sFile
            oRead.ReadTrdFile(Nothing)
        Finally
            g_bisAutoSpanRunning = bAutoSpan
            File.Delete(sFile)
        End Try

        Dim dt As DataTable = Rows("SELECT Seg, Symbol, BuySell, Qty, Rate, Value, OptionType, StrikePrice, Expiry, TradeDate FROM Trades WHERE ClientCode = '" & sClient & "'")
        Assert.Equal(1, dt.Rows.Count)
        Dim dr As DataRow = dt.Rows(0)
        Assert.Equal(iSeg, CInt(dr("Seg")))
        Assert.Equal(sSymbol, dr("Symbol").ToString)
        Assert.Equal(sBuySell, dr("BuySell").ToString)
        Assert.Equal(iQty, CInt(dr("Qty")))
        Assert.Equal(dValue, CDbl(dr("Value")), 2)
        Assert.Equal(sOptType, dr("OptionType").ToString)
        Assert.Equal(dStrike, CDbl(dr("StrikePrice")), 2)
        Assert.Equal(Today, CDate(dr("TradeDate")).Date)
        Assert.Equal(If(iSeg = 0, 0, ExpiryN), CInt(dr("Expiry")))
    End Sub

    ''' <summary>
    ''' An ODIN BSE trade file and then an MCX order file, each read by clsReadTrdFile from its start: each type keeps its own
    ''' offset, so the MCX order file's order reaches Orders after the longer ODIN BSE file was read.
    ''' </summary>
    <Fact>
    Public Sub OdinBseAndMcxOrderFilesKeepTheirOwnOffsets()
        g_sConnStr = DatabaseTests.ConnStr()
        If gblVar.ClientType Is Nothing Then gblVar.ClientType = "STD"
        Dim sOdin As String = Path.Combine(Path.GetTempPath(), "odin_" & Guid.NewGuid.ToString("N") & ".txt")
        Dim sMcx As String = Path.Combine(Path.GetTempPath(), "mcxord_" & Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllText(sOdin, Line(24, "|", "1=OB1;3=ODINTEST;21=" & New String("X"c, 30) & ";22=" & New String("X"c, 30)) & vbCrLf)
        File.WriteAllText(sMcx, Line(40, ",", "0=MO1;1=B;2=1;3=70000;4=OPEN;9=GOLD;26=MOC01;30=10:15:20") & vbCrLf)
        Try
            Assert.True(New clsADO().ExecuteNonQuery("DELETE FROM Orders WHERE ClientCode = 'MOC01'", g_sConnStr))
            g_iODINBSELinesRead = 0 : g_iMCXOrderLinesRead = 0
            For Each oPass In {New With {.Type = eUploadType.ODINBSE, .File = sOdin}, New With {.Type = eUploadType.MCXORDER, .File = sMcx}}
                Dim oRead As New clsReadTrdFile("", 0)
                oRead.UploadType = oPass.Type
                oRead.FileName = oPass.File
                oRead.ReadTrdFile(Nothing)
            Next
        Finally
            File.Delete(sOdin)
            File.Delete(sMcx)
        End Try
        Dim dt As DataTable = Rows("SELECT Symbol FROM Orders WHERE ClientCode = 'MOC01'")
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("GOLD", dt.Rows(0)("Symbol").ToString)
    End Sub

    ''' <summary>
    ''' Transaction > MCX GiveUp Trades Import (frmTradesImport as its menu opens it): the file picked is the one the window
    ''' opens with again (as Reload Trades reopens it), and Start with today's MCX scrip master in logs to the MCX give-up log.
    ''' </summary>
    <Fact>
    Public Sub McxGiveUpTradesImport_LogsToItsOwnFile()
        g_sConnStr = DatabaseTests.ConnStr()
        Assert.True(New clsADO().ExecuteNonQuery("DELETE FROM ScripMasterMCX WHERE ScripCode = 880023", g_sConnStr))
        Assert.True(New clsADO().ExecuteNonQuery("INSERT INTO ScripMasterMCX (Exch, ExchType, ScripCode, Name, RecordUpdatedOn) VALUES ('M', 'N', 880023, 'GUTEST', " & CLng((Now - #1/1/1980#).TotalSeconds) & ")", g_sConnStr))
        Dim tp As Type = GetType(frmTradesImport)
        Dim eFlags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Using tmrAnswer As New Windows.Forms.Timer With {.Interval = 200}
            AddHandler tmrAnswer.Tick, AddressOf ServerStartTests.AnswerModalBoxes
            tmrAnswer.Start()
            ' What btnOpenFile does once its dialog returns the file chosen.
            Using frm As New frmTradesImport With {.UploadType = eUploadType.MCXGiveUpTradeImport}
                tp.GetProperty("FilePath", eFlags).SetValue(frm, "C:\Trades\giveup.txt")
            End Using
            Using frm As New frmTradesImport With {.UploadType = eUploadType.MCXGiveUpTradeImport}
                Assert.Equal("C:\Trades\giveup.txt", CStr(tp.GetField("m_sFileName", eFlags).GetValue(frm)))
                frm.Show()
                CType(frm.Controls.Find("btnStartReading", True)(0), Windows.Forms.Button).PerformClick()
                Dim dtEnd As Date = Now.AddMilliseconds(500)
                Do While Now < dtEnd
                    Windows.Forms.Application.DoEvents()
                Loop
                Assert.EndsWith("\logs\MCXNewUploadLog" & Now.ToString("yyMMdd") & ".txt", CType(tp.GetField("m_TrdReadLog", eFlags).GetValue(frm), clsWriteLog).FileName)
                frm.Close()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' A configured upload (group sGroup of FileImport) of a file of its own through its class (xHawkEyeServer clsUploadData, as
    ''' frmFileImport and the automatic uploads run it), the upload's settings read from its FileImport row.
    ''' </summary>
    Private Shared Function UploadFile(ByVal sGroup As String, ByVal sFileName As String, ByVal asLines() As String, Optional ByVal sSeparator As String = Nothing) As Boolean
        g_sConnStr = DatabaseTests.ConnStr()
        g_oDAL = New xHawkEyeDataLayer.clsDAL(g_sConnStr)
        g_oBusLogic.ConnectionString = g_sConnStr
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "upload_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sDir)
        File.WriteAllLines(Path.Combine(sDir, sFileName), asLines)
        Try
            Dim dr As DataRow = Rows("SELECT * FROM FileImport WHERE FileGroup = '" & sGroup & "'").Rows(0)
            Dim oUpload As New clsUploadData
            oUpload.Update(Path.Combine(sDir, sFileName).Replace("/"c, "\"c))
            oUpload.TableName = dr("TableName").ToString.ToUpper
            oUpload.Description = dr("Description").ToString
            oUpload.IgnoreFirstLine = CBool(dr("IgnoreFirstLine"))
            oUpload.FileGroup = dr("FileType").ToString
            oUpload.FileType = dr("FileType").ToString
            oUpload.Filter = dr("Extensions").ToString
            oUpload.Separator = If(sSeparator, dr("Separator").ToString)
            oUpload.PreSP = dr("PreSP").ToString
            oUpload.DBName = dr("DBName").ToString
            oUpload.Seg = CType(CInt(dr("Segment")), xHawkEyeStructures.Custom.ExchSegment)
            Return New clsUploadData().UploadData(oUpload, sFileName, oUpload.Description)
        Finally
            Directory.Delete(sDir, True)
        End Try
    End Function

    ''' <summary>
    ''' The configured upload of the exchange's exposure margin (ELM) file: the table is emptied, the file's lines loaded
    ''' and its procedure keeps the lines with an underlying and a rate, each with its total.
    ''' </summary>
    <Fact>
    Public Sub ConfiguredUploadLoadsTheExposureMarginFile()
        Assert.True(UploadFile("ExpMgn", "ael_" & Format(Today, "ddMMyyyy") & ".csv", New String() {
            "Sr No,Symbol,Instrument Type,Normal ELM Margin,Additional ELM Margin,Total",
            "1,ELMIDX,OTHIDX,3,1,4", "2,ELMSTK,OTHSTK,5,0,5", "3,,OTHSTK,5,0,5"}))
        Dim dt As DataTable = Rows("SELECT ScripName, ExposureMgn, AddExpMgn, TotalExpMgn FROM ExposureMargin ORDER BY ScripName")
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal("ELMIDX", dt.Rows(0)("ScripName").ToString)
        Assert.Equal(4.0, CDbl(dt.Rows(0)("TotalExpMgn")), 3)
        Assert.Equal("ELMSTK", dt.Rows(1)("ScripName").ToString)
        Assert.Equal(0.0, CDbl(dt.Rows(1)("AddExpMgn")), 3)
        Assert.Equal(5.0, CDbl(dt.Rows(1)("TotalExpMgn")), 3)
        Assert.Equal("Success", Rows("SELECT Status FROM UploadLog WHERE FileName LIKE 'ael_%' ORDER BY UploadedOn DESC").Rows(0)(0).ToString)
        ' The same file with tabs, its upload set up with a tab as its separator, is split into the same fields.
        Assert.True(UploadFile("ExpMgn", "ael_" & Format(Today, "ddMMyyyy") & ".csv", New String() {
            "Sr No" & vbTab & "Symbol", "1" & vbTab & "ELMIDX" & vbTab & "OTHIDX" & vbTab & "5" & vbTab & "1" & vbTab & "6"}, vbTab))
        Assert.Equal(6.0, CDbl(Rows("SELECT TotalExpMgn FROM ExposureMargin WHERE ScripName = 'ELMIDX'").Rows(0)(0)), 3)
    End Sub

    ''' <summary>
    ''' An NSE F&amp;O SPAN file of its own through the server's SPAN reader (xHawkEyeServer clsReadSpan, as the SPAN import runs it),
    ''' after the contract's scrip master and exposure margin files: Proc_SPANImportNew gives the contract its lot (25),
    ''' its exposure (3 %) and additional exposure (1 %) per lot at the close of 1000, and its total per lot.
    ''' </summary>
    <Fact>
    Public Sub SpanFileGivesMarginsPerLot()
        ImportMaster(2, "NEATFO|1", Line(64, "|", "0=880011;2=FUTIDX;3=SPANIDX;4=XX;6=" & ExpiryN & ";7=-1;8=XX;14=1;31=25;32=5;63=1"))
        Assert.True(UploadFile("ExpMgn", "ael_" & Format(Today, "ddMMyyyy") & ".csv", New String() {"Sr No,Symbol", "1,SPANIDX,OTHIDX,3,1,4"}))
        Dim sRA As String = "<ra><r>1</r>" & String.Concat(Enumerable.Range(0, 16).Select(Function(i) "<a>" & If(i Mod 2 = 0, 80, -80) & "</a>")) & "<d>1</d></ra>"
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "span_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sDir)
        Dim sFile As String = Path.Combine(sDir, "nsccl." & Format(Today, "yyyyMMdd") & ".i1.spn")
        File.WriteAllText(sFile, "<spanFile><pointInTime><clearingOrg><ec>NSCCL</ec><phyPf><pfCode>SPANIDX</pfCode><phy><p>990</p></phy></phyPf>" &
                          "<futPf><pfCode>SPANIDX</pfCode><fut><pe>" & Expiry.ToString("yyyyMMdd") & "</pe><p>1000</p>" & sRA &
                          "</fut></futPf></clearingOrg></pointInTime></spanFile>")
        Try
            Dim oRead As New clsReadSpan
            oRead.FilePath = sFile.Replace("/"c, "\"c)
            oRead.Segment = "SN"
            oRead.ConStr = g_sConnStr
            oRead.Seg = xHawkEyeStructures.Custom.ExchSegment.NSEFO
            oRead.StartReadingSpan(Nothing)
        Finally
            Directory.Delete(sDir, True)
        End Try
        Dim dt As DataTable = Rows("SELECT LotSize, SPANMgnPerLot, ExpMgnPerLot, AddExpMgnPerLot, NonSpreadMarginLot, Total FROM SPAN WHERE ScripName = 'SPANIDX'")
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(25, CInt(dt.Rows(0)("LotSize")))
        Assert.Equal(80.0, CDbl(dt.Rows(0)("SPANMgnPerLot")), 3)
        Assert.Equal(750.0, CDbl(dt.Rows(0)("ExpMgnPerLot")), 3)
        Assert.Equal(250.0, CDbl(dt.Rows(0)("AddExpMgnPerLot")), 3)
        Assert.Equal(2000.0, CDbl(dt.Rows(0)("NonSpreadMarginLot")), 3)
        Assert.Equal(3000.0, CDbl(dt.Rows(0)("Total")), 3)
        Assert.Equal(Path.GetFileName(sFile), Rows("SELECT TOP 1 FName FROM UploadFileName WHERE FType = 'SPAN' ORDER BY DataDt DESC").Rows(0)(0).ToString)
        ' An NCO segment's file goes through SPANNEW, which keeps its risk arrays in SPAN_RiskArray for the next start.
        Dim sNco As String = Path.Combine(Path.GetTempPath(), "nco_" & Guid.NewGuid.ToString("N") & ".spn")
        File.WriteAllText(sNco, "<spanFile><pointInTime><clearingOrg><futPf><pfCode>SPANNCO</pfCode><fut><setlDate>" & Expiry.ToString("yyyyMMdd") &
                          "</setlDate><p>1000</p>" & sRA & "</fut></futPf></clearingOrg></pointInTime></spanFile>")
        Dim oNco As New clsReadSpan With {.FilePath = sNco.Replace("/"c, "\"c), .Segment = "NCO", .ConStr = g_sConnStr, .Seg = xHawkEyeStructures.Custom.ExchSegment.NCO}
        oNco.StartReadingSpan(Nothing)
        File.Delete(sNco)
        Assert.Equal(80.0, CDbl(Rows("SELECT a1 FROM SPAN_RiskArray WHERE UnderLying LIKE 'SPANNCO%'").Rows(0)(0)), 3)
    End Sub

    ''' <summary>
    ''' A dBase file as a DBF upload reads it (mdlCommon ReadDBF): numeric, date, logical and timestamp fields keep their values.
    ''' </summary>
    <Fact>
    Public Sub DbfFileKeepsItsNumbersDatesAndFlags()
        Dim aFields() As String = {"AMT,N,8", "QTY,N,5", "DT,D,8", "FLG,L,1", "TS,T,8"}
        Dim oData As New MemoryStream
        Dim w As New BinaryWriter(oData)
        w.Write(CByte(3)) : w.Write(New Byte() {125, 1, 15}) : w.Write(1)
        w.Write(CShort(32 + 32 * aFields.Length + 1)) : w.Write(CShort(1 + 8 + 5 + 8 + 1 + 8)) : w.Write(New Byte(19) {})
        For Each sField As String In aFields
            Dim a() As String = sField.Split(","c)
            w.Write(Text.Encoding.ASCII.GetBytes(a(0).PadRight(11, Chr(0)))) : w.Write(CByte(AscW(a(1)))) : w.Write(0)
            w.Write(CByte(a(2))) : w.Write(New Byte(14) {})
        Next
        w.Write(CByte(13))
        ' One record: 123.50, 42, 15 Jan 2025, Y and 15 Jan 2025 (Julian day 2460691) 10:00.
        w.Write(Text.Encoding.ASCII.GetBytes("   123.50   4220250115Y"))
        w.Write(2460691) : w.Write(36000000)
        w.Write(CByte(26))
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "dbf_" & Guid.NewGuid.ToString("N") & ".dbf")
        File.WriteAllBytes(sFile, oData.ToArray)
        Try
            Dim dt As DataTable = ReadDBF(sFile)
            Assert.Equal(123.5D, CDec(dt.Rows(0)("AMT")))
            Assert.Equal(42, CInt(dt.Rows(0)("QTY")))
            Assert.Equal(#1/15/2025#, CDate(dt.Rows(0)("DT")))
            Assert.True(CBool(dt.Rows(0)("FLG")))
            Assert.Equal(#1/15/2025 10:00:00 AM#, CDate(dt.Rows(0)("TS")))
        Finally
            File.Delete(sFile)
        End Try
    End Sub
End Class
