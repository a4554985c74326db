Imports ClassLibrary.mdlCommon
Imports xSPAN.mdlCommon

''' <summary>
''' Start-up load of the SPAN tables from the copy the SPAN readers keep in the database when spread
''' storage is on (SPAN_RiskArray and SPAN_Spread, written by xHawkEyeServer SPAN.vb UpdateDtRiskArray /
''' UpdateDtSpreads / UpdateSPANData), so margins can be calculated after a restart without a new
''' upload. Entries an upload has already put in memory are kept.
''' </summary>
Public Module mdlCommon
    Public Sub LoadMemory(ByVal state As Object)
        Try
            Dim oADO As New ClassLibrary.clsADO
            Dim sConn As String = xSPAN.mdlCommon.g_sSpanConnStr
            If Not oADO.TableExists("SPAN_RiskArray", sConn) Then Exit Sub
            Dim dtRA As DataTable = oADO.GetDataTable("SELECT * FROM SPAN_RiskArray WITH(NOLOCK)", sConn)
            If dtRA IsNot Nothing Then
                Dim iScen As Integer = 0
                While dtRA.Columns.Contains("a" & (iScen + 1))
                    iScen += 1
                End While
                For Each dr As DataRow In dtRA.Rows
                    ' Expiry is stored as seconds from 1980 plus 52200 (14:30); the key uses yyyyMMdd.
                    Dim sExpiry As String = New Date(1980, 1, 1).AddSeconds(Conv2Dbl(dr("Expiry"))).ToString("yyyyMMdd")
                    Dim sUnderlying As String = dr("UnderLying").ToString
                    Dim sCP As String = dr("CPType").ToString.Trim
                    Dim stRAD As New RAD
                    ReDim stRAD.RA(iScen - 1)
                    For i As Integer = 0 To iScen - 1
                        stRAD.RA(i) = CSng(Conv2Dbl(dr("a" & (i + 1))))
                    Next
                    stRAD.ANOV = CSng(Conv2Dbl(dr("ANOV")))
                    stRAD.Delta = CSng(Conv2Dbl(dr("delta")))
                    stRAD.Price = CSng(Conv2Dbl(dr("price")))
                    Dim sngStrike As Single = CSng(Conv2Dbl(dr("StrikePrice")))
                    If sCP = "F" OrElse sCP = "" Then
                        stRAD.ContDesc = sUnderlying & sExpiry & "F0"
                    Else
                        stRAD.ContDesc = sUnderlying & sExpiry & sCP & sngStrike.ToString
                        AddStrike(sUnderlying & sExpiry & sCP, sngStrike)
                    End If
                    SyncLock g_htRiskArrays.SyncRoot
                        If Not g_htRiskArrays.ContainsKey(stRAD.ContDesc) Then g_htRiskArrays.Add(stRAD.ContDesc, stRAD)
                    End SyncLock
                    AddExpiry(sUnderlying, sExpiry)
                Next
            End If
            Dim dtSpread As DataTable = oADO.GetDataTable("SELECT * FROM SPAN_Spread WITH(NOLOCK)", sConn)
            If dtSpread IsNot Nothing Then
                For Each dr As DataRow In dtSpread.Rows
                    Dim sKey As String = dr("UnderLying").ToString & dr("Leg1Exp").ToString & dr("Leg2Exp").ToString
                    SyncLock g_htContractDetails.SyncRoot
                        Dim stCD As ContractDetails
                        If g_htContractDetails.ContainsKey(sKey) Then
                            stCD = g_htContractDetails(sKey)
                            If stCD.IntraSpreads <> 0 OrElse stCD.SOM <> 0 Then Continue For
                        Else
                            stCD = New ContractDetails
                            stCD.Contract = sKey
                        End If
                        stCD.IntraSpreads = CSng(Conv2Dbl(dr("IntraSpreads")))
                        stCD.SOM = CSng(Conv2Dbl(dr("SOM")))
                        If dtSpread.Columns.Contains("Price") AndAlso stCD.Price = 0 Then stCD.Price = CSng(Conv2Dbl(dr("Price")))
                        g_htContractDetails(sKey) = stCD
                    End SyncLock
                Next
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub AddExpiry(ByVal sUnderlying As String, ByVal sExpiry As String)
        SyncLock g_htContractDetails.SyncRoot
            Dim stCD As ContractDetails
            If g_htContractDetails.ContainsKey(sUnderlying) Then
                stCD = g_htContractDetails(sUnderlying)
            Else
                stCD = New ContractDetails
                stCD.Contract = sUnderlying
            End If
            If stCD.Expiries Is Nothing Then stCD.Expiries = New String() {}
            If Array.IndexOf(stCD.Expiries, sExpiry) = -1 Then
                ReDim Preserve stCD.Expiries(stCD.Expiries.Length)
                stCD.Expiries(stCD.Expiries.Length - 1) = sExpiry
            End If
            g_htContractDetails(sUnderlying) = stCD
        End SyncLock
    End Sub

    Private Sub AddStrike(ByVal sKey As String, ByVal sngStrike As Single)
        SyncLock g_htStrikePrices.SyncRoot
            Dim stSP As StrikePrices
            If g_htStrikePrices.ContainsKey(sKey) Then
                stSP = g_htStrikePrices(sKey)
            Else
                stSP = New StrikePrices
                stSP.ContDesc = sKey
                stSP.StrikePrice = New Single() {}
            End If
            If Array.IndexOf(stSP.StrikePrice, sngStrike) = -1 Then
                ReDim Preserve stSP.StrikePrice(stSP.StrikePrice.Length)
                stSP.StrikePrice(stSP.StrikePrice.Length - 1) = sngStrike
                Array.Sort(stSP.StrikePrice)
            End If
            g_htStrikePrices(sKey) = stSP
        End SyncLock
    End Sub
End Module
