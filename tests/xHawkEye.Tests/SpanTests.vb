Imports xSPAN.mdlCommon

''' <summary>
''' SPAN margin over a small SPAN file made for the test. The server's reader (xHawkEyeServer SPAN.vb
''' ReadSpanFile) needs the whole server (forms, database, preferences), so the tables are filled
''' here the way its UpdateRiskArrays / UpdateContDet / UpdateExpiry / ReadPhyPfInfo and SpanFile's
''' UpdateExposureMargin fill them for an NSE F&amp;O ("SN") file holding:
'''   futPf NIFTY, pe 20241226: d 1, p 24200, a = 100 -100 200 -200 300 -300 0 ... 0
'''   futPf NIFTY, pe 20250130: d 1, p 24300, a = 101 -101 202 -202 303 -303 0 ... 0
'''   oopPf NIFTY, pe 20241226, cvf 1, opt C k 24000: p 60,  d 0.5,  a = 40 -50 70 -110 95 -170 5 -5 0 ... 0
'''   oopPf NIFTY, pe 20241226, cvf 1, opt C k 26000: p 1.5, d 0.05, a = 2 -1 3 -2 4 -3 1 -1 0 ... 0
'''   ccDef cc NIFTY: dSpread 10 (base) and 12 for legs 20241226/20250130, somTiers val 5
'''   phyPf NIFTY p 24100; exposure margin 2 %, additional exposure 1 % (ExposureMargin table)
''' </summary>
<Collection("xSPAN tables")>
Public Class SpanTests

    Private Shared Function RA(ByVal ParamArray a() As Single) As Single()
        Dim aRes(15) As Single
        Array.Copy(a, aRes, a.Length)
        Return aRes
    End Function

    Private Shared Sub AddRAD(ByVal sKey As String, ByVal a() As Single, ByVal sngANOV As Single, ByVal sngDelta As Single, ByVal sngPrice As Single)
        Dim stRAD As New RAD
        stRAD.ContDesc = sKey
        stRAD.RA = a
        stRAD.ANOV = sngANOV
        stRAD.Delta = sngDelta
        stRAD.Price = sngPrice
        g_htRiskArrays(sKey) = stRAD
    End Sub

    Private Shared Sub LoadTestSpanFile()
        g_htRiskArrays.Clear()
        g_htContractDetails.Clear()
        g_htStrikePrices.Clear()
        ' Futures keys: underlying + expiry + "F0"; SN option keys: underlying + expiry + "SN" + C/P + strike "#0.00".
        AddRAD("NIFTY20241226F0", RA(100, -100, 200, -200, 300, -300), 0, 1, 24200)
        AddRAD("NIFTY20250130F0", RA(101, -101, 202, -202, 303, -303), 0, 1, 24300)
        AddRAD("NIFTY20241226SNC24000.00", RA(40, -50, 70, -110, 95, -170, 5, -5), 60, 0.5, 0)
        AddRAD("NIFTY20241226SNC26000.00", RA(2, -1, 3, -2, 4, -3, 1, -1), 1.5, 0.05, 0)
        Dim stCD As New ContractDetails
        stCD.Contract = "NIFTY"
        stCD.Expiries = New String() {"20241226", "20250130"}
        stCD.IntraSpreads = 10
        stCD.SOM = 5
        stCD.Price = 24100
        stCD.ExpMgn = 0.02
        stCD.AddExpMgn = 0.01
        g_htContractDetails("NIFTY") = stCD
        Dim stLeg As New ContractDetails
        stLeg.Contract = "NIFTY2024122620250130"
        stLeg.IntraSpreads = 12
        stLeg.SOM = 5
        g_htContractDetails(stLeg.Contract) = stLeg
        g_htContractDetails("NIFTY2025013020241226") = stLeg
    End Sub

    ''' <summary>
    ''' Hand calculation.
    ''' C1: +50 Dec fut (last rate 24150), -25 Jan fut (no last rate), -50 Dec 24000 CE.
    '''   Scenario losses 50·F − 25·J − 50·C:
    '''     s1 5000−2525−2000 = 475, s2 −5000+2525+2500 = 25, s3 10000−5050−3500 = 1450,
    '''     s4 −10000+5050+5500 = 550, s5 15000−7575−4750 = 2675, s6 −15000+7575+8500 = 1075,
    '''     s7 −250, s8 250, rest 0  → scanning risk 2675
    '''   Net delta: Dec 50·1 − 50·0.5 = +25, Jan −25 → 25 spread units × leg rate 12 = 300
    '''   SOM 50 × 5 = 250; NOV = 60 × (−50) = −3000
    '''   SPAN = max(2675 + 300, 250) − (−3000) = 5975
    '''   Value: 50×24150 + 25×24300 (SPAN price) + 50×24100 (underlying) = 1207500 + 607500 + 1205000 = 3020000
    '''   Exposure 2 % = 60400, additional 1 % = 30200
    ''' C2: −100 Dec 26000 CE.
    '''   Losses −100·C: −200, 100, −300, 200, −400, 300, −100, 100 → scanning risk 300; no spread
    '''   SOM 100 × 5 = 500; NOV = 1.5 × (−100) = −150 → SPAN = max(300, 500) + 150 = 650
    '''   Value 100 × 24100 = 2410000 → exposure 48200, additional 24100
    ''' </summary>
    <Fact>
    Public Sub CalcSpanExpSingleClient_GivesHandCalculatedMargins()
        LoadTestSpanFile()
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
        Dim drC1 As DataRow = dtMgn.Select("ClientCode='C1'")(0)
        Assert.Equal("NIFTY", drC1("ScripName"))
        Assert.Equal(5975.0, CDbl(drC1("SpanMgn")), 2)
        Assert.Equal(60400.0, CDbl(drC1("ExposureMgn")), 2)
        Assert.Equal(30200.0, CDbl(drC1("AddExpMgn")), 2)
        Dim drC2 As DataRow = dtMgn.Select("ClientCode='C2'")(0)
        Assert.Equal(650.0, CDbl(drC2("SpanMgn")), 2)
        Assert.Equal(48200.0, CDbl(drC2("ExposureMgn")), 2)
        Assert.Equal(24100.0, CDbl(drC2("AddExpMgn")), 2)
    End Sub
End Class
