
''' <summary>
''' The server's own SPAN reader (xHawkEyeServer clsReadSpan → SPAN.ReadSpanFile) on a small NSE F&amp;O ("SN")
''' SPAN file made for the test, then xSPAN's margin on what it read. The file holds the contracts
''' SpanTests puts in the tables by hand, so the same hand calculation applies: a key, value or
''' field the reader stores differently from what xSPAN looks up changes the margin.
''' The reader's database steps run as behind the login (its connection, SPAN_Spread found), on the SQL Server stand-in.
''' </summary>
<Collection("xSPAN tables")>
Public Class SpanReaderTests

    Private Shared Function RA(ByVal ParamArray a() As Integer) As String
        Dim sRA As String = "<ra><r>1</r>"
        For i As Integer = 0 To 15
            sRA &= "<a>" & If(i < a.Length, a(i), 0) & "</a>"
        Next
        Return sRA
    End Function

    Private Const SPAN_FILE As String =
        "<spanFile><pointInTime><clearingOrg><ec>NSCCL</ec>" &
        "<ccDef><cc>NIFTY</cc><somTiers><tier><val>5</val></tier></somTiers>" &
        "<dSpread><spread>1</spread><val>10</val><pLeg><pe>20250130</pe></pLeg><pLeg><pe>20250227</pe></pLeg></dSpread>" &
        "<dSpread><spread>2</spread><val>12</val><pLeg><pe>20241226</pe></pLeg><pLeg><pe>20250130</pe></pLeg></dSpread></ccDef>" &
        "<phyPf><pfCode>NIFTY</pfCode><phy><p>24100</p></phy></phyPf>" &
        "<futPf><pfCode>NIFTY</pfCode>" &
        "<fut><pe>20241226</pe><p>24200</p>{F1}<d>1</d></ra></fut>" &
        "<fut><pe>20250130</pe><p>24300</p>{F2}<d>1</d></ra></fut></futPf>" &
        "<oopPf><pfCode>NIFTY</pfCode><series><pe>20241226</pe><cvf>1</cvf>" &
        "<opt><o>C</o><k>24000</k><p>60</p>{O1}<d>0.5</d></ra></opt>" &
        "<opt><o>C</o><k>26000</k><p>1.5</p>{O2}<d>0.05</d></ra></opt></series></oopPf>" &
        "</clearingOrg></pointInTime></spanFile>"

    ''' <summary>
    ''' Same positions and hand calculation as SpanTests: C1 SPAN 5975 (scanning risk 2675, leg
    ''' spread 25 × 12, NOV −3000), C2 SPAN 650 (SOM 100 × 5, NOV −150).
    ''' </summary>
    <Fact>
    Public Sub ReadSpanFile_FillsTablesThatCalcSpanExpPrices()
        xSPAN.mdlCommon.g_htRiskArrays.Clear()
        xSPAN.mdlCommon.g_htContractDetails.Clear()
        xSPAN.mdlCommon.g_htStrikePrices.Clear()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "SpanReaderTests" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sDir)
        ' The reader takes the file name after the last "\" and checks its NSCCL. prefix (under Mono,
        ' MONO_IOMAP=all as test.sh sets it maps the "\" back).
        Dim sFile As String = Path.Combine(sDir, "nsccl.20241220.i1.spn")
        File.WriteAllText(sFile, SPAN_FILE.Replace("{F1}", RA(100, -100, 200, -200, 300, -300)) _
            .Replace("{F2}", RA(101, -101, 202, -202, 303, -303)) _
            .Replace("{O1}", RA(40, -50, 70, -110, 95, -170, 5, -5)) _
            .Replace("{O2}", RA(2, -1, 3, -2, 4, -3, 1, -1)))
        Dim oRead As New xHawkEyeServer.clsReadSpan
        oRead.FilePath = sFile.Replace("/"c, "\"c)
        oRead.Segment = "SN"
        ' What the login (frmServerLogin popGblVar) and the reader's start (mdlCommon StartReadingSpan) give the reader.
        xHawkEyeServer.mdlCommon.g_sConnStr = DatabaseTests.ConnStr()
        xHawkEyeServer.mdlCommon.gblPref.SPANSpreadExist = New xHawkEyeDataLayer.clsDAL(DatabaseTests.ConnStr()).isTblExists("SPAN_Spread")
        oRead.ConStr = xHawkEyeServer.mdlCommon.g_sConnStr
        oRead.Seg = xHawkEyeStructures.Custom.ExchSegment.NSEFO
        ' Read on this thread: a reader on a short-lived thread of its own leaves Mono's WinForms bound to that thread,
        ' and the later tests' windows then never get their async work back.
        oRead.StartReadingSpan(Nothing)
        Directory.Delete(sDir, True)

        Dim dt As New DataTable
        For Each sCol As String In New String() {"ClientCode", "Contract", "Contract1", "opttype", "expiry"}
            dt.Columns.Add(sCol, GetType(String))
        Next
        dt.Columns.Add("strikeprice", GetType(Double))
        dt.Columns.Add("qty", GetType(Integer))
        dt.Columns.Add("LastRate", GetType(Double))
        dt.Rows.Add("C1", "NIFTY", "NIFTY", "FUTIDX", "20241226", 0, 50, 24150)
        dt.Rows.Add("C1", "NIFTY", "NIFTY", "FUTIDX", "20250130", 0, -25, DBNull.Value)
        dt.Rows.Add("C1", "NIFTY", "NIFTY", "CE", "20241226", 24000, -50, 55)
        dt.Rows.Add("C2", "NIFTY", "NIFTY", "CE", "20241226", 26000, -100, 1)

        Dim dtMgn As DataTable = xSPAN.mdlSPAN.CalcSpanExpSingleClient(dt, "ScripCodeNse", "ClientCode", True, True)

        Assert.Equal(2, dtMgn.Rows.Count)
        Assert.Equal(5975.0, CDbl(dtMgn.Select("ClientCode='C1'")(0)("SpanMgn")), 2)
        Assert.Equal(650.0, CDbl(dtMgn.Select("ClientCode='C2'")(0)("SpanMgn")), 2)
    End Sub
End Class
