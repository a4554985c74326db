Imports ClassLibrary.mdlCommon

''' <summary>
''' The in-memory SPAN tables. The server's SPAN readers fill them (xHawkEyeServer SPAN.vb, SPANNEW.vb,
''' SpanFile.vb) and the margin calculation in mdlSPAN reads them. RMS.mdlFNORMS hands out the same
''' tables under its own names (htRiskArrays, htContractDetails, htStrikePrices), so both readers
''' fill one set and both calculations read it; xHawkEyeServer MDIRiskPert.HelpMenuAndMenuRights reads the entries of these tables
''' as RMS.mdlFNORMS types, which shows the two names are one set.
''' </summary>
Public Module mdlCommon

    ''' <summary>
    ''' Risk array of one contract, keyed by underlying + expiry + suffix (futures) or underlying +
    ''' expiry + [type] + call/put + strike (options); see xHawkEyeServer SPAN.vb ReadFuturesInfo/ReadOptionsInfo.
    ''' RA holds the scenario losses of one long unit (the reader's &lt;a&gt; values). Futures carry
    ''' ANOV 0, Delta = &lt;d&gt; and Price = settlement; options carry ANOV = premium × cvf,
    ''' Delta = &lt;d&gt; and Price 0 (xHawkEyeServer SPAN.vb UpdateRiskArrays). The Double rates are fractions of
    ''' the contract value set from the exchange margin tables (xHawkEyeServer SpanFile.vb UpdateExposureMarginMCX*).
    ''' </summary>
    Public Structure RAD
        Public ContDesc As String
        Public RA() As Single
        Public ANOV As Single
        Public Delta As Single
        Public Price As Single
        Public NCDEXExpMgn As Double
        Public AddLong As Double
        Public AddShort As Double
        Public AddPreExpiryMargin As Double
        Public SpCashMarginLong As Double
        Public SpCashMarginShort As Double
        Public ELMMarginLong As Double
        Public ELMMarginShort As Double
        Public DeliveryLongMgn As Double
        Public DeliveryShortMgn As Double
        Public Unidirectionalmgn As Double
        Public TenderMgn As Double
    End Structure

    ''' <summary>
    ''' Per underlying (and per underlying + leg expiries for spread rates): the expiries seen, the
    ''' inter-month spread charge (IntraSpreads), short option minimum (SOM), IM multiplier, the
    ''' underlying price (phyPf) and the exposure rates as fractions (xHawkEyeServer SPAN.vb ReadCCDefInfo,
    ''' ReadPhyPfInfo, UpdateExpiry; SpanFile.vb UpdateExposureMargin).
    ''' </summary>
    Public Structure ContractDetails
        Public Contract As String
        Public Expiries() As String
        Public IntraSpreads As Single
        Public SOM As Single
        Public IMSpread As Single
        Public Price As Single
        Public ExpMgn As Double
        Public AddExpMgn As Double
        Public AddLong As Double
        Public AddShort As Double
        Public SpCashMarginLong As Double
        Public SpCashMarginShort As Double
        Public TenderMgn As Double
        Public Seg As Integer
    End Structure

    ''' <summary>Strikes listed for underlying + expiry + call/put (xHawkEyeServer SPAN.vb UpdateStrikePrices, SortData).</summary>
    Public Structure StrikePrices
        Public ContDesc As String
        Public StrikePrice() As Single
    End Structure

    Public Structure UnderlyingDetails
        Public GND As Double
        Public PDE As Double
    End Structure

    ''' <summary>RBI reference rate and option exposure rate (percent) of a currency underlying, from table RBIRefRate.</summary>
    Public Structure RBIRefRate
        Public RefRate As Double
        Public OptExpMgn As Double
    End Structure

    Public g_htRiskArrays As New Hashtable
    Public g_htContractDetails As New Hashtable
    Public g_htStrikePrices As New Hashtable
    Public g_htUnderlyingDetails As New Hashtable
    ''' <summary>Contract name → token number, used by the readers to find scrip codes (xHawkEyeServer SPAN.vb, SPANNEW.vb).</summary>
    Public g_htNMTokens As New Hashtable
    ''' <summary>Underlying → RBIRefRate, loaded by LoadRBIRefRate2Memory.</summary>
    Public g_htRBIRefRate As New Hashtable
    ''' <summary>Set by the server at start (xHawkEyeServer MDIRiskPert.FileMenu/.ToolsMenu) before any calculation reads or writes the database.</summary>
    Public g_sSpanConnStr As String = ""

    ''' <summary>
    ''' Loads table RBIRefRate (UnderLying, RBIRefRate, OptExpMgn: the columns xHawkEyeServer frmRBIRefRate
    ''' edits) into g_htRBIRefRate. Currency options take their notional from the RBI rate.
    ''' </summary>
    Public Sub LoadRBIRefRate2Memory()
        Try
            Dim oADO As New ClassLibrary.clsADO
            Dim dt As DataTable = oADO.GetDataTable("SELECT UnderLying, RBIRefRate, OptExpMgn FROM RBIRefRate WITH(NOLOCK)", g_sSpanConnStr)
            If dt Is Nothing Then Exit Sub
            Dim ht As New Hashtable
            For Each dr As DataRow In dt.Rows
                Dim stRate As New RBIRefRate
                stRate.RefRate = Conv2Dbl(dr("RBIRefRate"))
                stRate.OptExpMgn = Conv2Dbl(dr("OptExpMgn"))
                ht(dr("UnderLying").ToString.Trim.ToUpper) = stRate
            Next
            g_htRBIRefRate = ht
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Module
