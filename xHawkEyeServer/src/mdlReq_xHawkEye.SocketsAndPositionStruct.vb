' Converts socket registrations and database position rows into the in-memory shapes the server
' works with. AddSocket2Coll keeps a SortedList that maps trimmed client codes to ArrayLists of
' socket IDs, and it moves a socket so that it sits under only the client code it was last
' registered with. ConvertDtSttoStru copies one DataRow into the element at iRow of a client
' position response's data array, copying most fields only when their column exists. Both methods
' catch every exception and pass it to ErrorLog, so any assignments made before a failure stay in
' place and the caller sees no error.
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.mdlStructures

Partial Module mdlReq_xHawkEye


    ''' <summary>
    ''' Unregisters the socket from every client first and then adds it under ClientCode. For
    ''' example, if socket 5 is listed under "A" and this is called with "B ", socket 5 is removed
    ''' from A's list and placed in the list keyed "B". MsgCd is not read.
    ''' </summary>
    Public Sub AddSocket2Coll(ByRef SLColl As SortedList, ClientCode As String, iSocketID As Integer, MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim AlObj As ArrayList
            ' Keys whose list becomes empty stay in the collection with an empty ArrayList; they
            ' are never removed here.
            For i As Integer = 0 To SLColl.Count - 1
                AlObj = CType(SLColl.GetByIndex(i), ArrayList)
                ' Only the first occurrence is removed. One removal is enough because this method
                ' never adds a socket ID that is already in a list.
                If AlObj.IndexOf(iSocketID) <> -1 Then
                    AlObj.RemoveAt(AlObj.IndexOf(iSocketID))
                    ' The ArrayList is a reference, so the removal already shows in the
                    ' collection. Writing to an existing key does not change Count or key order,
                    ' so index i stays valid inside the loop.
                    SLColl(SLColl.GetKey(i)) = AlObj
                End If
            Next
            ' The key is trimmed on every use, so "C01 " and "C01" share one entry.
            If SLColl.IndexOfKey(ClientCode.Trim) = -1 Then
                Dim arry As ArrayList
                arry = New ArrayList
                arry.Add(iSocketID)
                SLColl.Add(ClientCode.Trim, arry)
            Else
                Dim arry As ArrayList
                arry = CType(SLColl(ClientCode.Trim), ArrayList)
                ' The loop above has already removed the ID from every list, so at this point it
                ' is appended to the end of this client's list.
                If arry.IndexOf(iSocketID) = -1 Then
                    arry.Add(iSocketID)
                    SLColl(ClientCode.Trim) = arry
                End If
            End If
        Catch ex As Exception
            ' Errors are only logged. A Nothing collection, or a value that is not an ArrayList
            ' (so the CType cast fails), leaves the collection partly updated and gives the caller
            ' no signal.
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Precondition: oRes.stClientPosnRespData must already hold an element at iRow. ClientCode,
    ''' ScripCodeNSE, SymbolSeries, BOD, Rate, BuyQty and SellQty are read without a column check,
    ''' so if one of them is missing, an exception skips every assignment after it. isBod is not
    ''' read.
    ''' </summary>
    Public Sub ConvertDtSttoStru(ByRef oRes As  _
                                 xHawkEyeStructures.mdlStructures.stClientPositionResponse, _
                                 ByVal DtRow As DataRow, _
                                 ByVal iRow As Integer, Optional ByVal isBod As Boolean = False)
        Try

            ' When both BranchID and BranchCode exist, BranchCode wins because it is assigned
            ' second.
            If DtRow.Table.Columns.IndexOf("BranchID") <> -1 Then oRes.BranchCode = DtRow("BranchID").ToString
            If DtRow.Table.Columns.IndexOf("BranchCode") <> -1 Then oRes.BranchCode = DtRow("BranchCode").ToString

            oRes.ClientCode = DtRow("ClientCode")
            If DtRow.Table.Columns.IndexOf("Category") <> -1 Then oRes.Category = DtRow("Category")

            If DtRow.Table.Columns.IndexOf("ScripCode") <> -1 Then oRes.stClientPosnRespData(iRow).BSEScripCode = DtRow("ScripCode")
            If DtRow.Table.Columns.IndexOf("ClientCode") <> -1 Then oRes.stClientPosnRespData(iRow).CCode = DtRow("ClientCode")
            If DtRow.Table.Columns.IndexOf("ClientName") <> -1 Then oRes.stClientPosnRespData(iRow).ClientName = DtRow("ClientName")
            If DtRow.Table.Columns.IndexOf("BranchName") <> -1 Then oRes.stClientPosnRespData(iRow).BranchName = DtRow("BranchName").ToString.Trim
            ' Series is the only optional text field that gets a default (an empty string) when
            ' its column is absent. Other optional fields keep whatever value the structure
            ' already held.
            If DtRow.Table.Columns.IndexOf("Series") <> -1 Then
                oRes.stClientPosnRespData(iRow).Series = DtRow("Series")
            Else
                oRes.stClientPosnRespData(iRow).Series = ""
            End If

            ' DataColumnCollection name lookup ignores case when there is a single match, so
            ' "BranchId" further down refers to the same column and assigns BranchCode again
            ' through getStrDataIFColExists.
            If DtRow.Table.Columns.IndexOf("BranchID") <> -1 Then oRes.stClientPosnRespData(iRow).BranchCode = DtRow("BranchID").ToString
            If DtRow.Table.Columns.IndexOf("MktLot") <> -1 Then oRes.stClientPosnRespData(iRow).MktIncDec = mdlCommon.getNumDataIFColExists(DtRow, "MktLot")
            If DtRow.Table.Columns.IndexOf("Price_Denominator") <> -1 Then oRes.stClientPosnRespData(iRow).Price_Denominator = mdlCommon.getNumDataIFColExists(DtRow, "Price_Denominator")
            If DtRow.Table.Columns.IndexOf("General_Denominator") <> -1 Then oRes.stClientPosnRespData(iRow).General_Denominator = mdlCommon.getNumDataIFColExists(DtRow, "General_Denominator")
            If DtRow.Table.Columns.IndexOf("Category") <> -1 Then oRes.stClientPosnRespData(iRow).Category = DtRow("Category")

            ' TokenNo is reset first. NSEVAR and then Token can overwrite it, so when both exist,
            ' Token is the value that remains.
            oRes.stClientPosnRespData(iRow).TokenNo = 0
            oRes.stClientPosnRespData(iRow).NSEScripCode = DtRow("ScripCodeNSE")
            ' Exchange is read again near the end of the method, and that read gives the final
            ' value.
            oRes.stClientPosnRespData(iRow).Exchange = mdlCommon.getStrDataIFColExists(DtRow, "Exchange")
            oRes.stClientPosnRespData(iRow).SymbolSeries = DtRow("SymbolSeries")
            oRes.stClientPosnRespData(iRow).BOD = DtRow("BOD")
            oRes.stClientPosnRespData(iRow).Rate = Conv2Sng(DtRow("Rate"))
            oRes.stClientPosnRespData(iRow).BuyQty = DtRow("BuyQty")
            ' BuyValue and SellValue are assigned again further down through
            ' getDecDataIFColExists, and those later reads replace the values set here.
            If DtRow.Table.Columns.IndexOf("BuyValue") <> -1 Then oRes.stClientPosnRespData(iRow).BuyValue = Conv2Sng(DtRow("BuyValue"))
            If DtRow.Table.Columns.IndexOf("BuyAvgRate") <> -1 Then oRes.stClientPosnRespData(iRow).BuyAvgRate = Conv2Sng(DtRow("BuyAvgRate"))
            ' When both columns exist, BuyPrice overrides BuyAvgRate because it is assigned
            ' second; SellPrice overrides SellAvgRate in the same way.
            If DtRow.Table.Columns.IndexOf("BuyPrice") <> -1 Then oRes.stClientPosnRespData(iRow).BuyAvgRate = Conv2Sng(DtRow("BuyPrice"))
            oRes.stClientPosnRespData(iRow).SellQty = DtRow("SellQty")
            If DtRow.Table.Columns.IndexOf("SellAvgRate") <> -1 Then oRes.stClientPosnRespData(iRow).SellAvgRate = Conv2Sng(DtRow("SellAvgRate"))
            If DtRow.Table.Columns.IndexOf("SellPrice") <> -1 Then oRes.stClientPosnRespData(iRow).SellAvgRate = Conv2Sng(DtRow("SellPrice"))
            ' The NSEVAR column fills TokenNo and the BSEVAR column fills NetQty, as written.
            If DtRow.Table.Columns.IndexOf("NSEVAR") <> -1 Then oRes.stClientPosnRespData(iRow).TokenNo = DtRow("NSEVAR")
            If DtRow.Table.Columns.IndexOf("BSEVAR") <> -1 Then oRes.stClientPosnRespData(iRow).NetQty = DtRow("BSEVAR")
            If DtRow.Table.Columns.IndexOf("LastRate") <> -1 Then oRes.stClientPosnRespData(iRow).LastRate = Conv2Sng(DtRow("LastRate"))
            If DtRow.Table.Columns.IndexOf("BranchId") <> -1 Then oRes.stClientPosnRespData(iRow).BranchCode = mdlCommon.getStrDataIFColExists(DtRow, "BranchId")

            ' The margin and contract fields are filled only when SpanMgn exists. Inside this
            ' block, ExposureMgn and StrikePrice are read without a column check, so they must
            ' also be present. Because lookup ignores case, "SPANMgn" finds the "SpanMgn" column.
            If DtRow.Table.Columns.IndexOf("SpanMgn") <> -1 Then
                If DtRow("SPANMgn") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).SPANMgn = 0
                Else
                    oRes.stClientPosnRespData(iRow).SPANMgn = Conv2Sng(DtRow("SPANMgn"))
                End If

                If DtRow("ExposureMgn") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).ExpMgn = 0
                Else
                    oRes.stClientPosnRespData(iRow).ExpMgn = Conv2Sng(DtRow("ExposureMgn"))
                End If

                ' Expiry is converted through D2N only when the value parses as a date. A null or
                ' unparseable value leaves the previous Expiry unchanged.
                If DtRow.Table.Columns.IndexOf("Expiry") <> -1 AndAlso IsDate(DtRow("Expiry")) Then
                    oRes.stClientPosnRespData(iRow).Expiry = ClassLibrary.mdlCommon.D2N(CDate(DtRow("Expiry")))
                End If

                oRes.stClientPosnRespData(iRow).StrikePrice = Conv2Sng(DtRow("StrikePrice"))
                ' A null Inst becomes an empty OptType, so the string field never holds DBNull.
                If DtRow.Table.Columns.IndexOf("Inst") <> -1 Then
                    If DtRow("Inst") Is DBNull.Value Then
                        oRes.stClientPosnRespData(iRow).OptType = ""
                    Else
                        oRes.stClientPosnRespData(iRow).OptType = DtRow("Inst")
                    End If
                End If
            End If

            ' When a Portfolio column exists, it later overwrites Ledger.
            If DtRow.Table.Columns.IndexOf("Ledger") <> -1 Then oRes.stClientPosnRespData(iRow).Ledger = Conv2Sng(DtRow("Ledger"))
            If DtRow.Table.Columns.IndexOf("AHCValue") <> -1 Then oRes.stClientPosnRespData(iRow).AHCValue = DtRow("AHCValue")
            If DtRow.Table.Columns.IndexOf("Instrument") <> -1 Then oRes.stClientPosnRespData(iRow).Instrument = (DtRow("Instrument"))
            ' CLng rounds to the nearest whole number, with halves going to the even number, so a
            ' HairCut of 2.5 becomes 2 and 3.5 becomes 4.
            If DtRow.Table.Columns.IndexOf("HairCut") <> -1 Then oRes.stClientPosnRespData(iRow).Haircut = CLng(DtRow("HairCut"))
            If DtRow.Table.Columns.IndexOf("SellValue") <> -1 Then oRes.stClientPosnRespData(iRow).SellValue = CLng(DtRow("SellValue"))
            oRes.stClientPosnRespData(iRow).BODValue = mdlCommon.getDecDataIFColExists(DtRow, "BODValue")
            oRes.stClientPosnRespData(iRow).BuyValue = mdlCommon.getDecDataIFColExists(DtRow, "BuyValue")
            oRes.stClientPosnRespData(iRow).SellValue = mdlCommon.getDecDataIFColExists(DtRow, "SellValue")
            oRes.stClientPosnRespData(iRow).NetValue = mdlCommon.getDecDataIFColExists(DtRow, "NetValue")
            oRes.stClientPosnRespData(iRow).MACode = mdlCommon.getStrDataIFColExists(DtRow, "MACode")
            oRes.stClientPosnRespData(iRow).MAName = mdlCommon.getStrDataIFColExists(DtRow, "MAName")
            oRes.stClientPosnRespData(iRow).ProductCode = mdlCommon.getStrDataIFColExists(DtRow, "ProductCode")
            If DtRow.Table.Columns.IndexOf("Token") <> -1 Then oRes.stClientPosnRespData(iRow).TokenNo = DtRow("Token")
            If DtRow.Table.Columns.IndexOf("General_Numerator") <> -1 Then oRes.stClientPosnRespData(iRow).General_Numerator = mdlCommon.getNumDataIFColExists(DtRow, "General_Numerator")
            If DtRow.Table.Columns.IndexOf("Price_Numerator") <> -1 Then oRes.stClientPosnRespData(iRow).Price_Numerator = mdlCommon.getNumDataIFColExists(DtRow, "Price_Numerator")
            If DtRow.Table.Columns.IndexOf("Exchange") <> -1 Then oRes.stClientPosnRespData(iRow).Exchange = mdlCommon.getStrDataIFColExists(DtRow, "Exchange")
            ' The lookup ignores case, so "scripgroup" reads the same column that the check found
            ' as "ScripGroup".
            If DtRow.Table.Columns.IndexOf("ScripGroup") <> -1 Then oRes.stClientPosnRespData(iRow).ScripGroup = mdlCommon.getStrDataIFColExists(DtRow, "scripgroup")
            ' These direct assignments rely on implicit conversion. A DBNull in a numeric column
            ' throws, and the outer handler then skips every field after it.
            If DtRow.Table.Columns.IndexOf("LedBal") <> -1 Then oRes.stClientPosnRespData(iRow).LedBal = DtRow("LedBal")
            If DtRow.Table.Columns.IndexOf("MTMValue") <> -1 Then oRes.stClientPosnRespData(iRow).MTMValue = DtRow("MTMValue")
            If DtRow.Table.Columns.IndexOf("Today'sNetTrans") <> -1 Then oRes.stClientPosnRespData(iRow).TodNetTrans = DtRow("Today'sNetTrans")
            If DtRow.Table.Columns.IndexOf("MTMProfitLoss") <> -1 Then oRes.stClientPosnRespData(iRow).MTMProfitLoss = DtRow("MTMProfitLoss")
            If DtRow.Table.Columns.IndexOf("BroughtFwdOpenPosn") <> -1 Then oRes.stClientPosnRespData(iRow).BrtFwdOpenPosn = DtRow("BroughtFwdOpenPosn")
            If DtRow.Table.Columns.IndexOf("NetCFPosn") <> -1 Then oRes.stClientPosnRespData(iRow).NetCFPosn = DtRow("NetCFPosn")
            If DtRow.Table.Columns.IndexOf("PreviousClosingPrice") <> -1 Then oRes.stClientPosnRespData(iRow).PrevclsPrice = Conv2Sng(DtRow("PreviousClosingPrice"))
            If DtRow.Table.Columns.IndexOf("Portfolio") <> -1 Then oRes.stClientPosnRespData(iRow).Ledger = DtRow("Portfolio")
            If DtRow.Table.Columns.IndexOf("NetMargin") <> -1 Then oRes.stClientPosnRespData(iRow).NetMargin = DtRow("NetMargin")
            If DtRow.Table.Columns.IndexOf("NetCollateral") <> -1 Then oRes.stClientPosnRespData(iRow).NetColl = DtRow("NetCollateral")
            If DtRow.Table.Columns.IndexOf("MTMPerc") <> -1 Then oRes.stClientPosnRespData(iRow).MTMPerc = DtRow("MTMPerc")
            If DtRow.Table.Columns.IndexOf("SpanErosion") <> -1 Then oRes.stClientPosnRespData(iRow).Spanerosion = DtRow("SpanErosion")
            If DtRow.Table.Columns.IndexOf("ISIN") <> -1 Then oRes.stClientPosnRespData(iRow).ISINno = DtRow("ISIN").ToString
            If DtRow.Table.Columns.IndexOf("Product") <> -1 Then oRes.stClientPosnRespData(iRow).Product = DtRow("Product").ToString
            If DtRow.Table.Columns.IndexOf("ClientCategory") <> -1 Then oRes.stClientPosnRespData(iRow).ClientCategory = DtRow("ClientCategory").ToString
            If DtRow.Table.Columns.IndexOf("ClientRMSCategory") <> -1 Then oRes.stClientPosnRespData(iRow).ClientRMSCategory = DtRow("ClientRMSCategory").ToString
            If DtRow.Table.Columns.IndexOf("ClientStatus") <> -1 Then oRes.stClientPosnRespData(iRow).ClientStatus = DtRow("ClientStatus").ToString
            If DtRow.Table.Columns.IndexOf("Region") <> -1 Then oRes.stClientPosnRespData(iRow).Region = DtRow("Region").ToString
            If DtRow.Table.Columns.IndexOf("Branch") <> -1 Then oRes.stClientPosnRespData(iRow).Branch = DtRow("Branch").ToString
            If DtRow.Table.Columns.IndexOf("Franchise") <> -1 Then oRes.stClientPosnRespData(iRow).Franchise = DtRow("Franchise").ToString
            If DtRow.Table.Columns.IndexOf("Partner") <> -1 Then oRes.stClientPosnRespData(iRow).Partner = DtRow("Partner").ToString
            If DtRow.Table.Columns.IndexOf("SebiMTFDebit") <> -1 Then oRes.stClientPosnRespData(iRow).SebiMTFDebit = DtRow("SebiMTFDebit")
            If DtRow.Table.Columns.IndexOf("Nrml_FO_Margin") <> -1 Then oRes.stClientPosnRespData(iRow).Nrml_FO_Margin = DtRow("Nrml_FO_Margin")
            If DtRow.Table.Columns.IndexOf("Spot_Rate") <> -1 Then oRes.stClientPosnRespData(iRow).Spot_Rate = DtRow("Spot_Rate")
            If DtRow.Table.Columns.IndexOf("AddExpMgn") <> -1 Then oRes.stClientPosnRespData(iRow).AdditionExpMgn = DtRow("AddExpMgn")
            If DtRow.Table.Columns.IndexOf("VarNetColl") <> -1 Then oRes.stClientPosnRespData(iRow).VarNetColl = DtRow("VarNetColl")
            If DtRow.Table.Columns.IndexOf("VarELMNetColl") <> -1 Then oRes.stClientPosnRespData(iRow).VarELMNetColl = DtRow("VarELMNetColl")
            If DtRow.Table.Columns.IndexOf("RFLLoan") <> -1 Then oRes.stClientPosnRespData(iRow).RFLLoan = DtRow("RFLLoan")

        Catch ex As Exception
            ' A failure leaves oRes with the fields assigned up to that point and is reported only
            ' to ErrorLog.
            ErrorLog(ex)
        End Try
    End Sub

End Module
