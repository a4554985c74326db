' Copies one DataRow of client-position data into one slot of a stClientPositionResponse, so a
' caller walking a result table calls one of these routines once per row with that row's index.
' Each routine also rewrites the response's header BranchCode, ClientCode and Category from the
' row, so after a loop the header holds the values of the last row converted. The routines differ
' in which columns they read unconditionally and which they first probe with Columns.IndexOf, so
' the same structure can be filled from result sets of different shapes. Any exception inside a
' routine goes to ErrorLog and is swallowed, leaving the slot filled only up to the failing
' column.
Imports xHawkEyeDataLayer.XHEDataLayer
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.mdlStructures

Partial Module mdlReq_xHawkEye

    ''' <summary>
    ''' Fills slot iRow for the widest column layout. Most columns are optional, but BranchID,
    ''' ClientCode, Category, ScripCodeNSE, SymbolSeries, BOD, Rate, BuyQty, SellQty and LastRate
    ''' are read without a presence check, so a row lacking any of them raises an error that the
    ''' Catch logs, ending the copy at that point. The caller must have sized stClientPosnRespData
    ''' to include iRow; an out-of-range index is also caught and logged, after the three header
    ''' fields have already been written.
    ''' </summary>
    Public Sub ConvertDtSttoStru1(ByRef oRes As stClientPositionResponse, ByVal DtRow As DataRow, ByVal iRow As Integer, Optional ByVal isBod As Boolean = False)


        Try
            ' FOR Online And for BSE
            oRes.BranchCode = DtRow.Item("BranchID").ToString
            oRes.ClientCode = DtRow.Item("ClientCode")
            oRes.Category = DtRow.Item("Category")

            If DtRow.Table.Columns.IndexOf("ScripCode") <> -1 Then
                oRes.stClientPosnRespData(iRow).BSEScripCode = DtRow.Item("ScripCode")
            End If

            If DtRow.Table.Columns.IndexOf("ClientCode") <> -1 Then
                oRes.stClientPosnRespData(iRow).CCode = DtRow.Item("ClientCode")
            End If

            If DtRow.Table.Columns.IndexOf("ClientName") <> -1 Then
                oRes.stClientPosnRespData(iRow).ClientName = DtRow.Item("ClientName")
            End If

            If DtRow.Table.Columns.IndexOf("BranchName") <> -1 Then
                oRes.stClientPosnRespData(iRow).BranchName = (DtRow.Item("BranchName").ToString).Trim()
            End If


            ' Series is cleared when the column is absent, unlike most optional fields here, which
            ' keep whatever the slot already held.
            If DtRow.Table.Columns.IndexOf("Series") <> -1 Then
                oRes.stClientPosnRespData(iRow).Series = DtRow.Item("Series")
            Else
                oRes.stClientPosnRespData(iRow).Series = ""
            End If

            If DtRow.Table.Columns.IndexOf("BranchID") <> -1 Then
                oRes.stClientPosnRespData(iRow).BranchCode = DtRow.Item("BranchID").ToString
            End If

            If DtRow.Table.Columns.IndexOf("MktLot") <> -1 Then
                ' The MktLot column is stored in MktIncDec.
                oRes.stClientPosnRespData(iRow).MktIncDec = getNumDataIFColExists(DtRow, "MktLot")
            End If

            If DtRow.Table.Columns.IndexOf("Price_Denominator") <> -1 Then
                oRes.stClientPosnRespData(iRow).Price_Denominator = getNumDataIFColExists(DtRow, "Price_Denominator")
            End If

            If DtRow.Table.Columns.IndexOf("General_Denominator") <> -1 Then
                oRes.stClientPosnRespData(iRow).General_Denominator = getNumDataIFColExists(DtRow, "General_Denominator")
            End If
            oRes.stClientPosnRespData(iRow).Category = DtRow.Item("Category")
            ' TokenNo starts at zero and is replaced further down only when the row has a Token
            ' column.
            oRes.stClientPosnRespData(iRow).TokenNo = 0
            oRes.stClientPosnRespData(iRow).NSEScripCode = DtRow.Item("ScripCodeNSE")
            oRes.stClientPosnRespData(iRow).Exchange = getStrDataIFColExists(DtRow, "Exchange")
            oRes.stClientPosnRespData(iRow).SymbolSeries = DtRow.Item("SymbolSeries")
            oRes.stClientPosnRespData(iRow).BOD = DtRow.Item("BOD")
            oRes.stClientPosnRespData(iRow).Rate = Conv2Sng(DtRow.Item("Rate"))

            oRes.stClientPosnRespData(iRow).BuyQty = DtRow.Item("BuyQty")
            If DtRow.Table.Columns.IndexOf("BuyValue") <> -1 Then
                oRes.stClientPosnRespData(iRow).BuyValue = Conv2Sng(DtRow.Item("BuyValue"))
            End If

            If DtRow.Table.Columns.IndexOf("BuyAvgRate") <> -1 Then
                oRes.stClientPosnRespData(iRow).BuyAvgRate = Conv2Sng(DtRow.Item("BuyAvgRate"))
            End If

            ' BuyPrice is applied after BuyAvgRate into the same field, so a row carrying both
            ' ends with the BuyPrice value; for example BuyAvgRate 101.5 and BuyPrice 102 leave
            ' BuyAvgRate at 102.
            If DtRow.Table.Columns.IndexOf("BuyPrice") <> -1 Then
                oRes.stClientPosnRespData(iRow).BuyAvgRate = Conv2Sng(DtRow.Item("BuyPrice"))
            End If

            oRes.stClientPosnRespData(iRow).SellQty = DtRow.Item("SellQty")

            If DtRow.Table.Columns.IndexOf("SellAvgRate") <> -1 Then
                oRes.stClientPosnRespData(iRow).SellAvgRate = Conv2Sng(DtRow.Item("SellAvgRate"))
            End If

            ' As with the buy side, SellPrice overrides SellAvgRate when both columns exist,
            ' because it is assigned second.
            If DtRow.Table.Columns.IndexOf("SellPrice") <> -1 Then
                oRes.stClientPosnRespData(iRow).SellAvgRate = Conv2Sng(DtRow.Item("SellPrice"))
            End If

            oRes.stClientPosnRespData(iRow).LastRate = Conv2Sng(DtRow.Item("LastRate"))
            ' This overwrites the BranchCode taken from BranchID above, so the helper's result for
            ' "BranchId" is the value that remains.
            oRes.stClientPosnRespData(iRow).BranchCode = getStrDataIFColExists(DtRow, "BranchId")
            ' The SpanMgn column gates the whole margin and contract block; inside it ExposureMgn
            ' and StrikePrice are read unchecked, so any layout with SpanMgn must also carry them.
            ' DBNull margins are stored as 0 instead of being passed to Conv2Sng.
            If DtRow.Table.Columns.IndexOf("SpanMgn") <> -1 Then
                If DtRow.Item("SPANMgn") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).SPANMgn = 0
                Else
                    oRes.stClientPosnRespData(iRow).SPANMgn = Conv2Sng(DtRow.Item("SPANMgn"))
                End If

                If DtRow.Item("ExposureMgn") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).ExpMgn = 0
                Else
                    oRes.stClientPosnRespData(iRow).ExpMgn = Conv2Sng(DtRow.Item("ExposureMgn"))
                End If

                ' AndAlso keeps IsDate from reading a missing column; a null or non-date Expiry
                ' leaves the slot's Expiry untouched rather than zeroing it.
                If DtRow.Table.Columns.IndexOf("Expiry") <> -1 AndAlso IsDate(DtRow.Item("Expiry")) Then
                    oRes.stClientPosnRespData(iRow).Expiry = D2N(CDate(DtRow.Item("Expiry")))
                End If
                oRes.stClientPosnRespData(iRow).StrikePrice = Conv2Sng(DtRow.Item("StrikePrice"))
                If DtRow.Table.Columns.IndexOf("Inst") <> -1 Then
                    ' A DBNull Inst becomes an empty OptType; when the Inst column is absent
                    ' OptType is not assigned at all.
                    If DtRow.Item("Inst") Is DBNull.Value Then
                        oRes.stClientPosnRespData(iRow).OptType = ""
                    Else
                        oRes.stClientPosnRespData(iRow).OptType = DtRow.Item("Inst")
                    End If
                End If
            End If

            If DtRow.Table.Columns.IndexOf("Ledger") <> -1 Then
                oRes.stClientPosnRespData(iRow).Ledger = Conv2Sng(DtRow.Item("Ledger"))
            End If

            If DtRow.Table.Columns.IndexOf("AHCValue") <> -1 Then
                ' CLng rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4; a DBNull here is
                ' not handled and ends the copy through the Catch.
                oRes.stClientPosnRespData(iRow).AHCValue = CLng(DtRow.Item("AHCValue"))
            End If

            If DtRow.Table.Columns.IndexOf("Instrument") <> -1 Then
                oRes.stClientPosnRespData(iRow).Instrument = CStr(DtRow.Item("Instrument"))
            End If

            If DtRow.Table.Columns.IndexOf("HairCut") <> -1 Then
                oRes.stClientPosnRespData(iRow).Haircut = CLng(DtRow.Item("HairCut"))
            End If

            If DtRow.Table.Columns.IndexOf("SellValue") <> -1 Then
                oRes.stClientPosnRespData(iRow).SellValue = Conv2Sng(DtRow.Item("SellValue"))
            End If

            ' BODValue, MACode, MAName and ProductCode go straight to the helpers without a
            ' presence test of their own, so whatever the helpers return for a missing column is
            ' what gets stored.
            oRes.stClientPosnRespData(iRow).BODValue = getDecDataIFColExists(DtRow, "BODValue")

            oRes.stClientPosnRespData(iRow).MACode = getStrDataIFColExists(DtRow, "MACode")
            oRes.stClientPosnRespData(iRow).MAName = getStrDataIFColExists(DtRow, "MAName")
            oRes.stClientPosnRespData(iRow).ProductCode = getStrDataIFColExists(DtRow, "ProductCode")

            'this was earlier kept for SENSEX only but now we have given this service for NIFTY also
            'to get all token based Scrip data for Sensex Premium Strategy
            If DtRow.Table.Columns.IndexOf("Token") <> -1 Then
                ' Replaces the zero TokenNo set earlier.
                oRes.stClientPosnRespData(iRow).TokenNo = DtRow.Item("Token")
            End If

            If DtRow.Table.Columns.IndexOf("General_Numerator") <> -1 Then
                oRes.stClientPosnRespData(iRow).General_Numerator = getNumDataIFColExists(DtRow, "General_Numerator")
            End If

            If DtRow.Table.Columns.IndexOf("Price_Numerator") <> -1 Then
                oRes.stClientPosnRespData(iRow).Price_Numerator = getNumDataIFColExists(DtRow, "Price_Numerator")
            End If

            If DtRow.Table.Columns.IndexOf("Exchange") <> -1 Then
                oRes.stClientPosnRespData(iRow).Exchange = getStrDataIFColExists(DtRow, "Exchange")
            End If

            ' When the LiqValue column is absent the field receives the fixed value
            ' 9999999999999999 instead of zero; it fits within a Long, whose maximum is about
            ' 9.22e18. A present but DBNull value fails in CLng.
            If DtRow.Table.Columns.IndexOf("LiqValue") <> -1 Then
                oRes.stClientPosnRespData(iRow).LiqValue = CLng(DtRow.Item("LiqValue"))
            Else
                oRes.stClientPosnRespData(iRow).LiqValue = 9999999999999999
            End If

            ' The Family column is stored in FamilyName.
            If DtRow.Table.Columns.IndexOf("Family") <> -1 Then
                oRes.stClientPosnRespData(iRow).FamilyName = CStr(DtRow.Item("Family"))
            End If

        Catch ex As Exception
            ' After logging, the sub returns normally, so the caller gets no sign that the slot
            ' may be only partly filled.
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Variant for a layout that adds LiqValue, Bkd, BkdM2M, M2M and NetValue; it requires the same
    ''' unchecked columns as ConvertDtSttoStru1 and shares its header handling. It skips ClientName,
    ''' BranchName, lot size, the numerator and denominator fields and Family, and it has no
    ''' fallback value for LiqValue.
    ''' </summary>
    Public Sub ConvertDtSttoStruRTCurr(ByRef oRes As stClientPositionResponse, ByVal DtRow As DataRow, ByVal iRow As Integer, Optional ByVal isBod As Boolean = False)
        Try
            ' FOR Online And for BSE
            oRes.BranchCode = DtRow.Item("BranchID").ToString
            oRes.ClientCode = DtRow.Item("ClientCode")
            oRes.Category = DtRow.Item("Category")


            If DtRow.Table.Columns.IndexOf("ScripCode") <> -1 Then
                oRes.stClientPosnRespData(iRow).BSEScripCode = DtRow.Item("ScripCode")
            End If


            If DtRow.Table.Columns.IndexOf("ClientCode") <> -1 Then
                oRes.stClientPosnRespData(iRow).CCode = DtRow.Item("ClientCode")
            End If

            If DtRow.Table.Columns.IndexOf("Series") <> -1 Then
                oRes.stClientPosnRespData(iRow).Series = DtRow.Item("Series")
            Else
                oRes.stClientPosnRespData(iRow).Series = ""
            End If

            If DtRow.Table.Columns.IndexOf("BranchID") <> -1 Then
                oRes.stClientPosnRespData(iRow).BranchCode = DtRow.Item("BranchID").ToString
            End If

            oRes.stClientPosnRespData(iRow).Category = DtRow.Item("Category")

            ' TokenNo is reset to zero and replaced only if a Token column exists at the end of
            ' the routine.
            oRes.stClientPosnRespData(iRow).TokenNo = 0

            oRes.stClientPosnRespData(iRow).NSEScripCode = DtRow.Item("ScripCodeNSE")
            oRes.stClientPosnRespData(iRow).Exchange = getStrDataIFColExists(DtRow, "Exchange")
            oRes.stClientPosnRespData(iRow).SymbolSeries = DtRow.Item("SymbolSeries")
            oRes.stClientPosnRespData(iRow).BOD = DtRow.Item("BOD")

            oRes.stClientPosnRespData(iRow).Rate = Conv2Sng(DtRow.Item("Rate"))

            oRes.stClientPosnRespData(iRow).BuyQty = DtRow.Item("BuyQty")

            ' LiqValue goes into LiqVal through Conv2Sng here; an absent column leaves LiqVal as
            ' the slot already held it.
            If DtRow.Table.Columns.IndexOf("LiqValue") <> -1 Then
                oRes.stClientPosnRespData(iRow).LiqVal = Conv2Sng(DtRow.Item("LiqValue"))
            End If

            If DtRow.Table.Columns.IndexOf("Bkd") <> -1 Then
                oRes.stClientPosnRespData(iRow).Bkd = Conv2Sng(DtRow.Item("Bkd"))
            End If

            If DtRow.Table.Columns.IndexOf("BkdM2M") <> -1 Then
                oRes.stClientPosnRespData(iRow).BkdM2M = Conv2Sng(DtRow.Item("BkdM2M"))
            End If

            If DtRow.Table.Columns.IndexOf("M2M") <> -1 Then
                oRes.stClientPosnRespData(iRow).M2M = Conv2Sng(DtRow.Item("M2M"))
            End If


            If DtRow.Table.Columns.IndexOf("BuyValue") <> -1 Then
                oRes.stClientPosnRespData(iRow).BuyValue = Conv2Sng(DtRow.Item("BuyValue"))
            End If

            If DtRow.Table.Columns.IndexOf("BuyAvgRate") <> -1 Then
                oRes.stClientPosnRespData(iRow).BuyAvgRate = Conv2Sng(DtRow.Item("BuyAvgRate"))
            End If

            ' BuyPrice wins over BuyAvgRate when both are present, as it is assigned second.
            If DtRow.Table.Columns.IndexOf("BuyPrice") <> -1 Then
                oRes.stClientPosnRespData(iRow).BuyAvgRate = Conv2Sng(DtRow.Item("BuyPrice"))
            End If

            oRes.stClientPosnRespData(iRow).SellQty = DtRow.Item("SellQty")

            If DtRow.Table.Columns.IndexOf("SellAvgRate") <> -1 Then
                oRes.stClientPosnRespData(iRow).SellAvgRate = Conv2Sng(DtRow.Item("SellAvgRate"))
            End If

            If DtRow.Table.Columns.IndexOf("SellPrice") <> -1 Then
                ' SellPrice likewise overrides SellAvgRate.
                oRes.stClientPosnRespData(iRow).SellAvgRate = Conv2Sng(DtRow.Item("SellPrice"))
            End If

            oRes.stClientPosnRespData(iRow).LastRate = Conv2Sng(DtRow.Item("LastRate"))
            ' Overwrites the BranchID-based BranchCode set above with the helper's result.
            oRes.stClientPosnRespData(iRow).BranchCode = getStrDataIFColExists(DtRow, "BranchId")
            ' Presence of SpanMgn makes ExposureMgn and StrikePrice mandatory; null margins become
            ' 0.
            If DtRow.Table.Columns.IndexOf("SpanMgn") <> -1 Then
                If DtRow.Item("SPANMgn") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).SPANMgn = 0
                Else
                    oRes.stClientPosnRespData(iRow).SPANMgn = Conv2Sng(DtRow.Item("SPANMgn"))
                End If

                If DtRow.Item("ExposureMgn") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).ExpMgn = 0
                Else
                    oRes.stClientPosnRespData(iRow).ExpMgn = Conv2Sng(DtRow.Item("ExposureMgn"))
                End If

                ' Expiry is written only for a present column holding a date; otherwise the
                ' previous value stays.
                If DtRow.Table.Columns.IndexOf("Expiry") <> -1 AndAlso IsDate(DtRow.Item("Expiry")) Then
                    oRes.stClientPosnRespData(iRow).Expiry = D2N(CDate(DtRow.Item("Expiry")))
                End If
                oRes.stClientPosnRespData(iRow).StrikePrice = Conv2Sng(DtRow.Item("StrikePrice"))
                If DtRow.Table.Columns.IndexOf("Inst") <> -1 Then
                    If DtRow.Item("Inst") Is DBNull.Value Then
                        oRes.stClientPosnRespData(iRow).OptType = ""
                    Else
                        oRes.stClientPosnRespData(iRow).OptType = DtRow.Item("Inst")
                    End If
                End If
            End If


            If DtRow.Table.Columns.IndexOf("Ledger") <> -1 Then
                oRes.stClientPosnRespData(iRow).Ledger = Conv2Sng(DtRow.Item("Ledger"))
            End If

            If DtRow.Table.Columns.IndexOf("AHCValue") <> -1 Then
                oRes.stClientPosnRespData(iRow).AHCValue = CLng(DtRow.Item("AHCValue"))
            End If

            If DtRow.Table.Columns.IndexOf("Instrument") <> -1 Then
                oRes.stClientPosnRespData(iRow).Instrument = CStr(DtRow.Item("Instrument"))
            End If

            If DtRow.Table.Columns.IndexOf("HairCut") <> -1 Then
                oRes.stClientPosnRespData(iRow).Haircut = CLng(DtRow.Item("HairCut"))
            End If

            If DtRow.Table.Columns.IndexOf("SellValue") <> -1 Then
                oRes.stClientPosnRespData(iRow).SellValue = Conv2Sng(DtRow.Item("SellValue"))
            End If

            oRes.stClientPosnRespData(iRow).BODValue = getDecDataIFColExists(DtRow, "BODValue")
            ' NetValue is read through the decimal helper, like BODValue, with no presence check
            ' here.
            oRes.stClientPosnRespData(iRow).NetValue = getDecDataIFColExists(DtRow, "NetValue")

            oRes.stClientPosnRespData(iRow).MACode = getStrDataIFColExists(DtRow, "MACode")
            oRes.stClientPosnRespData(iRow).MAName = getStrDataIFColExists(DtRow, "MAName")
            oRes.stClientPosnRespData(iRow).ProductCode = getStrDataIFColExists(DtRow, "ProductCode")

            'this was earlier kept for SENSEX only but now we have given this service for NIFTY also
            'to get all token based Scrip data for Sensex Premium Strategy
            If DtRow.Table.Columns.IndexOf("Token") <> -1 Then
                ' Only a Token column replaces the zero TokenNo.
                oRes.stClientPosnRespData(iRow).TokenNo = DtRow.Item("Token")
            End If

        Catch ex As Exception
            ' Errors are logged and swallowed, leaving fields after the failing column unset.
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' BSE variant that, besides the header columns, also reads ScripCode, Exchange, BuyAvgRate and
    ''' SellAvgRate unconditionally, so a row missing any of them stops the copy through the Catch.
    ''' It has no BuyPrice or SellPrice override and no value, ledger or haircut fields, but adds
    ''' offlinestatus.
    ''' </summary>
    Public Sub ConvertDtSttoStruBSE(ByRef oRes As stClientPositionResponse, ByVal DtRow As DataRow, ByVal iRow As Integer, Optional ByVal isBod As Boolean = False)
        Try
            ' FOR Online And BSE
            oRes.BranchCode = DtRow.Item("BranchID").ToString
            oRes.ClientCode = DtRow.Item("ClientCode")
            oRes.Category = DtRow.Item("Category")

            ' ScripCode is read without a presence check here, unlike the other two routines.
            oRes.stClientPosnRespData(iRow).BSEScripCode = DtRow.Item("ScripCode")


            If DtRow.Table.Columns.IndexOf("ClientCode") <> -1 Then
                oRes.stClientPosnRespData(iRow).CCode = DtRow.Item("ClientCode")
            End If


            If DtRow.Table.Columns.IndexOf("BranchID") <> -1 Then
                oRes.stClientPosnRespData(iRow).BranchCode = DtRow.Item("BranchID").ToString
            End If

            oRes.stClientPosnRespData(iRow).Category = DtRow.Item("Category")

            oRes.stClientPosnRespData(iRow).TokenNo = 0

            oRes.stClientPosnRespData(iRow).NSEScripCode = DtRow.Item("ScripCodeNSE")
            ' Exchange is read directly instead of through getStrDataIFColExists, so the column
            ' must exist.
            oRes.stClientPosnRespData(iRow).Exchange = DtRow.Item("Exchange")
            oRes.stClientPosnRespData(iRow).SymbolSeries = DtRow.Item("SymbolSeries")
            oRes.stClientPosnRespData(iRow).BOD = DtRow.Item("BOD")
            oRes.stClientPosnRespData(iRow).Rate = Conv2Sng(DtRow.Item("Rate"))

            oRes.stClientPosnRespData(iRow).BuyQty = DtRow.Item("BuyQty")
            ' Average rates come only from BuyAvgRate and SellAvgRate in this variant.
            oRes.stClientPosnRespData(iRow).BuyAvgRate = Conv2Sng(DtRow.Item("BuyAvgRate"))

            oRes.stClientPosnRespData(iRow).SellQty = DtRow.Item("SellQty")
            oRes.stClientPosnRespData(iRow).SellAvgRate = Conv2Sng(DtRow.Item("SellAvgRate"))

            oRes.stClientPosnRespData(iRow).LastRate = Conv2Sng(DtRow.Item("LastRate"))

            ' As in the other routines, this final BranchCode assignment replaces the one taken
            ' from BranchID.
            oRes.stClientPosnRespData(iRow).BranchCode = getStrDataIFColExists(DtRow, "BranchId")

            ' With SpanMgn present, ExposureMgn and Inst are read unchecked; null margins become
            ' 0.
            If DtRow.Table.Columns.IndexOf("SpanMgn") <> -1 Then
                If DtRow.Item("SPANMgn") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).SPANMgn = 0
                Else
                    oRes.stClientPosnRespData(iRow).SPANMgn = Conv2Sng(DtRow.Item("SPANMgn"))
                End If

                If DtRow.Item("ExposureMgn") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).ExpMgn = 0
                Else
                    oRes.stClientPosnRespData(iRow).ExpMgn = Conv2Sng(DtRow.Item("ExposureMgn"))
                End If

                ' Expiry is always written inside this block: 0 when the column is missing or
                ' null, otherwise D2N of the date. With no IsDate guard, text that is not a date
                ' makes CDate throw, which the Catch logs.
                If DtRow.Table.Columns.IndexOf("Expiry") <> -1 Then
                    If DtRow.Item("Expiry") Is DBNull.Value Then
                        oRes.stClientPosnRespData(iRow).Expiry = 0
                    Else
                        oRes.stClientPosnRespData(iRow).Expiry = D2N(CDate(DtRow.Item("Expiry")))
                    End If

                Else
                    oRes.stClientPosnRespData(iRow).Expiry = 0
                End If
                ' StrikePrice uses the numeric helper here instead of Conv2Sng.
                oRes.stClientPosnRespData(iRow).StrikePrice = getNumDataIFColExists(DtRow, "StrikePrice")

                ' Inst has no column check in this variant; DBNull gives an empty OptType.
                If DtRow.Item("Inst") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).OptType = ""
                Else
                    oRes.stClientPosnRespData(iRow).OptType = DtRow.Item("Inst")
                End If
            End If

            ' NetValue, MACode, MAName and ProductCode are read through helpers, with no presence
            ' check here.
            oRes.stClientPosnRespData(iRow).NetValue = getDecDataIFColExists(DtRow, "NetValue")
            oRes.stClientPosnRespData(iRow).MACode = getStrDataIFColExists(DtRow, "MACode")
            oRes.stClientPosnRespData(iRow).MAName = getStrDataIFColExists(DtRow, "MAName")
            oRes.stClientPosnRespData(iRow).ProductCode = getStrDataIFColExists(DtRow, "ProductCode")


            ' A DBNull offlinestatus is stored as Nothing; an absent column leaves the field as
            ' the slot already held it.
            If DtRow.Table.Columns.IndexOf("offlinestatus") <> -1 Then
                If DtRow.Item("offlinestatus") Is DBNull.Value Then
                    oRes.stClientPosnRespData(iRow).offlinestatus = Nothing
                Else
                    oRes.stClientPosnRespData(iRow).offlinestatus = DtRow.Item("offlinestatus")
                End If


            End If

        Catch ex As Exception
            ' Logged and swallowed like the other routines, so a failure leaves the slot partly
            ' filled.
            ErrorLog(ex)
        End Try
    End Sub

End Module
