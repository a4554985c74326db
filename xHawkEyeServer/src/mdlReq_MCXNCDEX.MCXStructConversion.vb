' Turns database results into the structures sent to clients: one routine fetches UCXSPAN file
' names from the business layer and pushes them to a socket, and two routines copy a single
' position row into a client-position response. The two row converters fill the same header fields
' and one element of the response's stMCXBaseData array. The offline one also reads offlineorders,
' and it skips Series, DaysLeft and the early StrikePrice read. Some columns are read
' unconditionally and the rest only when the row's table has them, so the caller's query decides
' which optional fields get filled. Errors are logged, not rethrown.
Imports xHawkEyeStructures.mdlStructures
Imports System.Reflection
Imports xHawkEyeStructures.mdlEnums
Imports xHawkEyeStructures.mdlStructMCX
Imports xHawkEyeStructures.mdlStructIntra
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.mdlEnums
Imports ClassLibrary.mdlFOStructure
Imports ClassLibrary.mdlCommon
Imports xHawkEyeDataLayer

Partial Module mdlReq_MCXNCDEX

#Region "New UCXSPAN Functions"
    ''' <summary>
    ''' Answers a client's request for the UCXSPAN file list on the given socket. Success replies
    ''' use Res_UCXSPANDownload_List, while failures echo the caller's MsgCd back through
    ''' SendErrorMsg.
    ''' </summary>
    Sub ProcessUCXSPANFileDisplay(ByVal SocketID As Integer, ByVal MsgCd As MessageCodes)
        '---- get the UCXSPAN filenames into Datatable
        Dim oResFuncResponse As New FuncResponse
        Try
            ' The business layer reports success through bStatus and carries the payload in
            ' oRetObject, which must be a DataTable on success or the cast below throws into the
            ' catch.
            oResFuncResponse = g_oBusLogic.GetUCXSPANFileName()
            If oResFuncResponse.bStatus = True Then
                Dim otemDt As New DataTable
                otemDt = CType(oResFuncResponse.oRetObject, DataTable)
                Dim oData As stUploadFileDetails = Nothing
                ' Each row supplies a file name from FName and a date from DataDt, converted by
                ' D2N. Both are written into the same oData fields on every pass.
                For i As Integer = 0 To otemDt.Rows.Count - 1
                    oData.FileName = otemDt.Rows(i)("FName").ToString
                    oData.Expiry = D2N(CDate(otemDt.Rows(i)("DataDt")))
                Next i
                ' SendComplete is set to 0 before the structure goes out to the requesting socket
                ' only.
                oData.SendComplete = 0
                SendData2Clients(oData, MessageCodes.Res_UCXSPANDownload_List, SocketID)
            Else
                ''---- send error response 
                SendErrorMsg(SocketID, oResFuncResponse.Msg, MsgCd)
            End If
        Catch ex As Exception
            ' If GetUCXSPANFileName itself threw, oResFuncResponse is still the instance created
            ' above, so the error text sent is whatever Msg that new object holds.
            ErrorLog(ex)
            SendErrorMsg(SocketID, oResFuncResponse.Msg, MsgCd)
        End Try
    End Sub

#End Region

#Region "MCX Requests"

    ''' <summary>
    ''' Copies one DataRow into oRes. The header fields BranchCode, ClientCode and Category go on
    ''' oRes itself, and the rest go into stMCXBaseData(iRow), which must already exist at that
    ''' index. oRes is ByRef so the caller's variable receives the writes. Columns read directly
    ''' must be present and non-null, or the cast throws. The catch then logs it and returns,
    ''' keeping the fields set before the failure.
    ''' </summary>
    Public Sub ConvertDtSttoStruMCX(ByRef oRes As stMCXClientPosnResponse, ByVal DtRow As DataRow, ByVal iRow As Integer, Optional ByVal isBod As Boolean = False)
        Dim ITokenNo As Integer
        Dim var As Boolean
        Try
            ' BranchID, Category, ScripCodeNSE, SymbolSeries, BOD, Rate, BuyQty, SellQty and
            ' LastRate are read without a column check, so every query feeding this method must
            ' return them.
            oRes.BranchCode = DtRow("BranchID").ToString
            var = Not (DtRow.Table.Columns.IndexOf("ClientCode") = -1)
            If var Then oRes.ClientCode = CStr(DtRow("ClientCode"))
            oRes.Category = CStr(DtRow("Category"))

            ' The token is only parsed when the NSE scrip code is numeric. For example "12345"
            ' gives TokenNo 12345, while a non-numeric code leaves TokenNo at 0 and NSEScripCode
            ' still holds the raw text.
            If IsNumeric(CStr(DtRow("ScripCodeNSE"))) Then ITokenNo = CInt(DtRow("ScripCodeNSE"))
            var = Not (DtRow.Table.Columns.IndexOf("ClientCode") = -1)
            If var Then oRes.stMCXBaseData(iRow).ClientCode = CStr(DtRow("ClientCode"))
            var = Not (DtRow.Table.Columns.IndexOf("Series") = -1)
            If var Then oRes.stMCXBaseData(iRow).Series = CStr(DtRow("Series"))
            var = Not (DtRow.Table.Columns.IndexOf("StrikePrice") = -1)
            If var Then oRes.stMCXBaseData(iRow).StrikePrice = CSng(DtRow("StrikePrice"))
            var = Not (DtRow.Table.Columns.IndexOf("ClientName") = -1)
            If var Then oRes.stMCXBaseData(iRow).ClientName = CStr(DtRow("ClientName"))
            var = Not (DtRow.Table.Columns.IndexOf("BranchID") = -1)
            If var Then oRes.stMCXBaseData(iRow).BranchID = DtRow("BranchID").ToString
            oRes.stMCXBaseData(iRow).Category = CStr(DtRow("Category"))
            oRes.stMCXBaseData(iRow).TokenNo = ITokenNo
            oRes.stMCXBaseData(iRow).NSEScripCode = CStr(DtRow("ScripCodeNSE"))

            ' The getXxxDataIFColExists helpers do their own column lookup, so these lines need no
            ' IndexOf guard.
            oRes.stMCXBaseData(iRow).Exchange = getStrDataIFColExists(DtRow, "Exchange")
            oRes.stMCXBaseData(iRow).SymbolSeries = CStr(DtRow("SymbolSeries"))
            oRes.stMCXBaseData(iRow).BOD = CInt(DtRow("BOD"))
            var = Not (DtRow.Table.Columns.IndexOf("DaysLeft") = -1)
            If var Then oRes.stMCXBaseData(iRow).DaysLeft = CLng(DtRow("DaysLeft"))
            ' Prices pass through Conv2Sng before being widened to Double with CDbl.
            oRes.stMCXBaseData(iRow).Rate = CDbl((Conv2Sng((DtRow("Rate")))))
            oRes.stMCXBaseData(iRow).BuyQty = CLng(DtRow("BuyQty"))
            var = Not (DtRow.Table.Columns.IndexOf("BuyPrice") = -1)
            If var Then oRes.stMCXBaseData(iRow).BuyAvgRate = CDbl((Conv2Sng(DtRow("BuyPrice"))))
            oRes.stMCXBaseData(iRow).SellQty = CLng(DtRow("SellQty"))
            var = Not (DtRow.Table.Columns.IndexOf("SellPrice") = -1)
            If var Then oRes.stMCXBaseData(iRow).SellAvgRate = CDbl((Conv2Sng(DtRow("SellPrice"))))
            oRes.stMCXBaseData(iRow).LastRate = CDbl((Conv2Sng(DtRow("LastRate"))))
            oRes.stMCXBaseData(iRow).Price_Numerator = CSng(getNumDataIFColExists(DtRow, "Price_Numerator"))
            oRes.stMCXBaseData(iRow).Price_Denominator = CSng(getNumDataIFColExists(DtRow, "Price_Denominator"))
            oRes.stMCXBaseData(iRow).General_Numerator = CSng(getNumDataIFColExists(DtRow, "General_Numerator"))
            oRes.stMCXBaseData(iRow).General_Denominator = CSng(getNumDataIFColExists(DtRow, "General_Denominator"))

            oRes.stMCXBaseData(iRow).PriceUnit = CStr(getStrDataIFColExists(DtRow, "PriceUnit"))
            oRes.stMCXBaseData(iRow).Qtyunit = CStr(getStrDataIFColExists(DtRow, "QuantityUnit"))
            oRes.stMCXBaseData(iRow).DelvUnit = CStr(getStrDataIFColExists(DtRow, "DelvUnit"))
            var = Not (DtRow.Table.Columns.IndexOf("Multiplier") = -1)
            ' CLng rounds half to even, so a multiplier of 2.5 becomes 2 and 3.5 becomes 4.
            If var Then oRes.stMCXBaseData(iRow).Multiplier = CLng(Conv2Sng(DtRow("Multiplier")))
            var = Not (DtRow.Table.Columns.IndexOf("SpanMgn") = -1)
            ' The SPAN column gates a whole group. When present, ExposureMgn and Inst are read
            ' directly and must exist too. DBNull in SPANMgn or ExposureMgn becomes 0, and DBNull
            ' in Inst becomes an empty option type.
            If var Then
                If DtRow("SPANMgn") Is DBNull.Value Then oRes.stMCXBaseData(iRow).SPANMgn = 0 Else oRes.stMCXBaseData(iRow).SPANMgn = CSng(DtRow("SPANMgn"))
                If DtRow("ExposureMgn") Is DBNull.Value Then oRes.stMCXBaseData(iRow).ExpMgn = 0 Else oRes.stMCXBaseData(iRow).ExpMgn = Conv2Sng(DtRow("ExposureMgn"))
                ' Expiry is only written when the column exists and its value parses as a date.
                ' Otherwise the field keeps whatever the element already held.
                If Not (DtRow.Table.Columns.IndexOf("Expiry") = -1) AndAlso IsDate(DtRow("Expiry")) Then oRes.stMCXBaseData(iRow).Expiry = D2N(CDate(DtRow("Expiry")))


                ' This runs after the Series-block read above, so when the SPAN column exists this
                ' value replaces the StrikePrice set earlier.
                oRes.stMCXBaseData(iRow).StrikePrice = CSng(getNumDataIFColExists(DtRow, "StrikePrice"))

                If DtRow("Inst") Is DBNull.Value Then oRes.stMCXBaseData(iRow).OptType = "" Else oRes.stMCXBaseData(iRow).OptType = CStr(DtRow("Inst"))

            End If
            ' Value fields are fetched through the decimal helper and then narrowed to Single,
            ' except LiqValue, which is kept as Double.
            oRes.stMCXBaseData(iRow).BODValue = CSng(getDecDataIFColExists(DtRow, "BODValue"))
            oRes.stMCXBaseData(iRow).BuyValue = CSng(getDecDataIFColExists(DtRow, "BuyValue"))
            oRes.stMCXBaseData(iRow).SellValue = CSng(getDecDataIFColExists(DtRow, "SellValue"))
            oRes.stMCXBaseData(iRow).NetValue = CSng(getDecDataIFColExists(DtRow, "NetValue"))
            oRes.stMCXBaseData(iRow).MktLot = getNumDataIFColExists(DtRow, "MktLot")

            var = Not (DtRow.Table.Columns.IndexOf("Booked") = -1)
            If var Then oRes.stMCXBaseData(iRow).Booked = CSng(getDecDataIFColExists(DtRow, "Booked"))
            var = Not (DtRow.Table.Columns.IndexOf("M2M") = -1)
            If var Then oRes.stMCXBaseData(iRow).M2M = CSng(getDecDataIFColExists(DtRow, "M2M"))
            var = Not (DtRow.Table.Columns.IndexOf("LiqValue") = -1)
            If var Then oRes.stMCXBaseData(iRow).LiqValue = CDbl(getDecDataIFColExists(DtRow, "LiqValue"))
            var = Not (DtRow.Table.Columns.IndexOf("Shortage") = -1)
            If var Then oRes.stMCXBaseData(iRow).Shortage = CSng(getDecDataIFColExists(DtRow, "Shortage"))

            var = Not (DtRow.Table.Columns.IndexOf("TenderMGN") = -1)
            ' These margin columns are converted with CLng directly, so a DBNull here throws and
            ' ends the conversion through the catch, after all earlier fields are already set.
            If var Then oRes.stMCXBaseData(iRow).TenderMGN = CLng(DtRow("TenderMGN"))

            var = Not (DtRow.Table.Columns.IndexOf("ADDMGN") = -1)
            If var Then oRes.stMCXBaseData(iRow).ADDMGN = CLng(DtRow("ADDMGN"))

            var = Not (DtRow.Table.Columns.IndexOf("SpecialMGN") = -1)
            If var Then oRes.stMCXBaseData(iRow).SpecialMGN = CLng(DtRow("SpecialMGN"))

        Catch ex As Exception
            ' Exceptions are swallowed after logging, so callers cannot tell a partial row from a
            ' complete one.
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same row-to-structure copy as ConvertDtSttoStruMCX, for queries that return offline order
    ''' counts. Series, DaysLeft and the pre-SPAN StrikePrice are not read here, so those fields
    ''' keep their prior values.
    ''' </summary>
    Public Sub ConvertDtSttoStruMCXoffline(ByRef oRes As stMCXClientPosnResponse, ByVal DtRow As DataRow, ByVal iRow As Integer, Optional ByVal isBod As Boolean = False)
        Dim ITokenNo As Integer
        Dim var As Boolean
        Try

            oRes.BranchCode = DtRow("BranchID").ToString
            var = Not (DtRow.Table.Columns.IndexOf("ClientCode") = -1)
            If var Then oRes.ClientCode = CStr(DtRow("ClientCode"))
            oRes.Category = CStr(DtRow("Category"))
            ' A non-numeric ScripCodeNSE leaves TokenNo at 0, as in the online converter.
            If IsNumeric(CStr(DtRow("ScripCodeNSE"))) Then ITokenNo = CInt(DtRow("ScripCodeNSE"))
            var = Not (DtRow.Table.Columns.IndexOf("ClientCode") = -1)
            If var Then oRes.stMCXBaseData(iRow).ClientCode = CStr(DtRow("ClientCode"))
            var = Not (DtRow.Table.Columns.IndexOf("ClientName") = -1)
            If var Then oRes.stMCXBaseData(iRow).ClientName = CStr(DtRow("ClientName"))
            var = Not (DtRow.Table.Columns.IndexOf("BranchID") = -1)
            If var Then oRes.stMCXBaseData(iRow).BranchID = DtRow("BranchID").ToString
            var = Not (DtRow.Table.Columns.IndexOf("offlineorders") = -1)
            ' The offline order count is only filled when the query returns offlineorders. CInt
            ' throws on DBNull, which ends the conversion through the catch.
            If var Then oRes.stMCXBaseData(iRow).offline = CInt(DtRow("offlineorders"))
            oRes.stMCXBaseData(iRow).Category = CStr(DtRow("Category"))
            oRes.stMCXBaseData(iRow).TokenNo = ITokenNo
            oRes.stMCXBaseData(iRow).NSEScripCode = CStr(DtRow("ScripCodeNSE"))
            oRes.stMCXBaseData(iRow).Exchange = getStrDataIFColExists(DtRow, "Exchange")
            oRes.stMCXBaseData(iRow).SymbolSeries = CStr(DtRow("SymbolSeries"))
            oRes.stMCXBaseData(iRow).BOD = CInt(DtRow("BOD"))
            oRes.stMCXBaseData(iRow).Rate = CDbl((Conv2Sng((DtRow("Rate")))))
            oRes.stMCXBaseData(iRow).BuyQty = CLng(DtRow("BuyQty"))
            var = Not (DtRow.Table.Columns.IndexOf("BuyPrice") = -1)
            If var Then oRes.stMCXBaseData(iRow).BuyAvgRate = CDbl((Conv2Sng(DtRow("BuyPrice"))))
            oRes.stMCXBaseData(iRow).SellQty = CLng(DtRow("SellQty"))
            var = Not (DtRow.Table.Columns.IndexOf("SellPrice") = -1)
            If var Then oRes.stMCXBaseData(iRow).SellAvgRate = CDbl((Conv2Sng(DtRow("SellPrice"))))
            oRes.stMCXBaseData(iRow).LastRate = CDbl((Conv2Sng(DtRow("LastRate"))))
            oRes.stMCXBaseData(iRow).Price_Numerator = CSng(getNumDataIFColExists(DtRow, "Price_Numerator"))
            oRes.stMCXBaseData(iRow).Price_Denominator = CSng(getNumDataIFColExists(DtRow, "Price_Denominator"))
            oRes.stMCXBaseData(iRow).General_Numerator = CSng(getNumDataIFColExists(DtRow, "General_Numerator"))
            oRes.stMCXBaseData(iRow).General_Denominator = CSng(getNumDataIFColExists(DtRow, "General_Denominator"))

            oRes.stMCXBaseData(iRow).PriceUnit = CStr(getStrDataIFColExists(DtRow, "PriceUnit"))
            oRes.stMCXBaseData(iRow).Qtyunit = CStr(getStrDataIFColExists(DtRow, "QuantityUnit"))
            oRes.stMCXBaseData(iRow).DelvUnit = CStr(getStrDataIFColExists(DtRow, "DelvUnit"))
            var = Not (DtRow.Table.Columns.IndexOf("Multiplier") = -1)
            If var Then oRes.stMCXBaseData(iRow).Multiplier = CLng(Conv2Sng(DtRow("Multiplier")))
            ' As above, this column's presence means ExposureMgn and Inst are read directly, with
            ' DBNull mapped to 0 or an empty string.
            var = Not (DtRow.Table.Columns.IndexOf("SpanMgn") = -1)
            If var Then
                If DtRow("SPANMgn") Is DBNull.Value Then oRes.stMCXBaseData(iRow).SPANMgn = 0 Else oRes.stMCXBaseData(iRow).SPANMgn = CSng(DtRow("SPANMgn"))
                If DtRow("ExposureMgn") Is DBNull.Value Then oRes.stMCXBaseData(iRow).ExpMgn = 0 Else oRes.stMCXBaseData(iRow).ExpMgn = Conv2Sng(DtRow("ExposureMgn"))
                If Not (DtRow.Table.Columns.IndexOf("Expiry") = -1) AndAlso IsDate(DtRow("Expiry")) Then oRes.stMCXBaseData(iRow).Expiry = D2N(CDate(DtRow("Expiry")))


                oRes.stMCXBaseData(iRow).StrikePrice = CSng(getNumDataIFColExists(DtRow, "StrikePrice"))
                ' StrikePrice above is the only strike value this method writes, and it is set
                ' only inside this SPAN block.
                If DtRow("Inst") Is DBNull.Value Then oRes.stMCXBaseData(iRow).OptType = "" Else oRes.stMCXBaseData(iRow).OptType = CStr(DtRow("Inst"))

            End If
            oRes.stMCXBaseData(iRow).BODValue = CSng(getDecDataIFColExists(DtRow, "BODValue"))
            oRes.stMCXBaseData(iRow).BuyValue = CSng(getDecDataIFColExists(DtRow, "BuyValue"))
            oRes.stMCXBaseData(iRow).SellValue = CSng(getDecDataIFColExists(DtRow, "SellValue"))
            oRes.stMCXBaseData(iRow).NetValue = CSng(getDecDataIFColExists(DtRow, "NetValue"))
            oRes.stMCXBaseData(iRow).MktLot = getNumDataIFColExists(DtRow, "MktLot")

            var = Not (DtRow.Table.Columns.IndexOf("Booked") = -1)
            If var Then oRes.stMCXBaseData(iRow).Booked = CSng(getDecDataIFColExists(DtRow, "Booked"))
            var = Not (DtRow.Table.Columns.IndexOf("M2M") = -1)
            If var Then oRes.stMCXBaseData(iRow).M2M = CSng(getDecDataIFColExists(DtRow, "M2M"))
            var = Not (DtRow.Table.Columns.IndexOf("LiqValue") = -1)
            If var Then oRes.stMCXBaseData(iRow).LiqValue = CDbl(getDecDataIFColExists(DtRow, "LiqValue"))
            var = Not (DtRow.Table.Columns.IndexOf("Shortage") = -1)
            If var Then oRes.stMCXBaseData(iRow).Shortage = CSng(getDecDataIFColExists(DtRow, "Shortage"))

            var = Not (DtRow.Table.Columns.IndexOf("TenderMGN") = -1)
            ' These margins use CLng on the raw value, so the column must hold a non-null number
            ' whenever it exists.
            If var Then oRes.stMCXBaseData(iRow).TenderMGN = CLng(DtRow("TenderMGN"))

            var = Not (DtRow.Table.Columns.IndexOf("ADDMGN") = -1)
            If var Then oRes.stMCXBaseData(iRow).ADDMGN = CLng(DtRow("ADDMGN"))

            var = Not (DtRow.Table.Columns.IndexOf("SpecialMGN") = -1)
            If var Then oRes.stMCXBaseData(iRow).SpecialMGN = CLng(DtRow("SpecialMGN"))


        Catch ex As Exception
            ' Logged and swallowed, matching the online converter, so the element may be left
            ' partly filled.
            ErrorLog(ex)
        End Try
    End Sub

#End Region


End Module
