' Wires the main MDI form's import menus to their import screens, and runs the NSE/BSE scrip
' (ISIN) mapping stored procedure with a revert if it fails. Each trade, order or alert handler
' opens a form through DispTradesImportForm, passing an upload type, two captions and a reload
' menu item. It then disables the clicked item and usually that reload item too, and zeroes a
' global lines-read counter kept for that feed. The SPAN handlers open the master-update screen
' through DispFileImpScripMast instead. ExecuteNseBseMapping reports every outcome as a message
' string, and calls SP_Exists before each procedure it runs.
Imports System.IO
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports ClassLibrary.mdlCommon
Imports C1.Win.C1Input
Imports xHawkEyeStructures

Partial Public Class MDIRiskPert
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gives the caller a message to show in place of raising an error. On success that message is
    ''' the RetMsg text from the procedure. The revert procedure runs only when the mapping call
    ''' itself throws, not when it returns no rows.
    ''' </summary>
    Private Function ExecuteNseBseMapping() As String
        Try

            Dim objSPADO As New ClassLibrary.clsADO
            ' The mapping runs only when a procedure of exactly this name exists, so a database
            ' without it gets a plain message rather than a SQL error.
            If SP_Exists("Proc_MapNseBse") = True Then

                Try
                    objSPADO.BuildNewSQLCommand("Proc_MapNseBse")
                    ' The procedure reports its outcome as a result set, and only the first row is
                    ' read.
                    Dim m_DT = objSPADO.GetDataTableFromSP(g_sConnStr)

                    ' A Nothing table and a table with zero rows both take the generic failure
                    ' message, and the revert step is skipped.
                    If Not IsNothing(m_DT) AndAlso m_DT.Rows.Count > 0 Then
                        ' The RetMsg column is trimmed, so padded text from the database reaches
                        ' the caller without trailing spaces.
                        Return m_DT.Rows(0)("RetMsg").ToString().Trim()
                    Else
                        Return "Unable to process Scrip(ISIN) Mapping"
                    End If

                Catch ex1 As Exception

                    ' Reached when the mapping call or reading its result throws. The same clsADO
                    ' object is reused by building a new command on it.
                    Try
                        ' Checking that the revert procedure exists keeps a missing procedure from
                        ' turning the failure into a second exception.
                        If SP_Exists("Proc_Revert_MapNseBse") = True Then
                            objSPADO.BuildNewSQLCommand("Proc_Revert_MapNseBse")
                            ' Nothing is passed as the second argument, and only the fact that the
                            ' call completes is used. Any return value is ignored.
                            objSPADO.ExecuteStoredProcedure(g_sConnStr, Nothing)
                            Return "Unable to process Scrip(ISIN) Mapping.Scrip(ISIN) Mapping Reverted"
                        Else
                            Return "Cannot find stored procedure to revert Scrip(ISIN) Mapping"
                        End If

                    Catch ex2 As Exception
                        ' Only this inner exception is logged, and its message says both the
                        ' mapping and the revert failed.
                        ErrorLog(ex2)
                        Return "Unable to process Scrip(ISIN) Mapping.Unable to revert Scrip(ISIN) Mapping"

                    End Try

                End Try
            Else
                Return "Cannot find stored procedure for Scrip(ISIN) Mapping"
            End If
        Catch ex As Exception
            ' Catches failures outside the inner block, such as the SP_Exists lookup for the
            ' mapping procedure throwing. The result is the same generic message.
            ErrorLog(ex)
            Return "Unable to process Scrip(ISIN) Mapping"

        End Try

    End Function

    ''' <summary>
    ''' Returns True only when sys.objects holds exactly one row of type 'P' with the given name.
    ''' For example, "Proc_MapNseBse " is trimmed to "Proc_MapNseBse" before it is compared.
    ''' </summary>
    Private Function SP_Exists(ByVal sProcName As String) As Boolean
        Try
            Dim objSPADO As New ClassLibrary.clsADO
            Dim sSQL As String
            ' Doubling each single quote keeps a name such as O'Brien from ending the SQL string
            ' early. The name is trimmed before the quotes are doubled.
            sSQL = "SELECT NAME FROM SYS.OBJECTS WHERE NAME ='" & sProcName.Trim().Replace("'", "''") & "' AND TYPE ='P'"
            Dim m_DT = objSPADO.GetDataTable(sSQL, g_sConnStr)

            ' A Nothing table or a zero-row table counts as not found.
            If Not IsNothing(m_DT) AndAlso m_DT.Rows.Count = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' After logging, execution falls through to End Function without a Return, so the
            ' function returns the Boolean default, False.
            ErrorLog(ex)
        End Try
    End Function

    Private Sub mnuMast_SPANImport_NSECOMM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMast_SPANImport_NSECOMM.Click
        Try
            ' The NSE commodity SPAN import opens the master-update screen directly, with no
            ' exposure-margin step before it.
            DispFileImpScripMast(mnuMast_SPANImport_NSECOMM, "NG", "SPAN NSE COMMODITY", "MASTERUPDATE", "SPANNM", False)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuMast_SPANImport_BSECOMM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMast_SPANImport_BSECOMM.Click
        Try
            ' The BSE commodity exposure margin is updated before the SPAN import screen opens, so
            ' the margin call finishes before the form appears. If it throws, the screen is not
            ' opened.
            SpanFile.UpdateExposureMarginNew(Custom.ExchSegment.BSECOMM)
            DispFileImpScripMast(mnuMast_SPANImport_BSECOMM, "BM", "SPAN BSE COMMODITY", "MASTERUPDATE", "SPANBM", False)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Private Sub mnuTransTradesBC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_TradesBC.Click
        Try
            ' The last argument is the matching reload menu item, which is disabled below together
            ' with the import item.
            DispTradesImportForm(mnuTrans_TradesBC, eUploadType.BSECashTradeImport, _
                                 "BSE Cash Trades Import", "BSE Cash Trade File", _
                                 mnuTrans_ReloadTrades_BseCash)
            ' With both items disabled, this feed's import cannot be started again from either
            ' menu while they stay disabled.
            mnuTrans_TradesBC.Enabled = False
            mnuTrans_ReloadTrades_BseCash.Enabled = False
            ' This counter is zeroed only after DispTradesImportForm returns without throwing. If
            ' that call fails, the counter and both menu items keep their old state.
            g_iBCLinesReadCount = 0

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTransTradesBF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_TradesBF.Click
        Try
            ' Same pattern as the BSE cash handler, using the BSE FNO upload type, reload item and
            ' counter.
            DispTradesImportForm(mnuTrans_TradesBF, eUploadType.BSEFNOTradeImport, _
                                 "BSE FNO Trades Import", "BSE FNO Trade File", _
                                 mnuTrans_ReloadTrades_BseFNO)
            mnuTrans_TradesBF.Enabled = False
            mnuTrans_ReloadTrades_BseFNO.Enabled = False
            g_iBFLinesReadCount = 0

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTransTradesBX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_TradesBX.Click
        Try
            ' The upload type is BSESXTradeImport and the reload item is the BSE currency one, so
            ' that item is disabled together with this one.
            DispTradesImportForm(mnuTrans_TradesBX, eUploadType.BSESXTradeImport, _
                                 "BSE SX Trades Import", "BSE SX Trade File", _
                                 mnuTrans_ReloadTrades_BSECurrency)
            mnuTrans_TradesBX.Enabled = False
            mnuTrans_ReloadTrades_BSECurrency.Enabled = False
            g_iBXLinesReadCount = 0

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTransTradesNC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_TradesNC.Click
        Try
            ' NSE cash trades follow the same sequence: open the form, disable both menu items,
            ' then zero this feed's counter.
            DispTradesImportForm(mnuTrans_TradesNC, eUploadType.NSECashTradeImport, _
                                 "NSE Cash Trades Import", "NSE Cash Trade File", _
                                 mnuTrans_ReloadTrades_NseCash)
            mnuTrans_TradesNC.Enabled = False
            mnuTrans_ReloadTrades_NseCash.Enabled = False
            g_iNCLinesReadCount = 0

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTransTradesND_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_TradesND.Click
        Try
            ' The NSE FNO reload item passed here is also passed by the NSE FNO Pro handler.
            DispTradesImportForm(mnuTrans_TradesND, eUploadType.NSEFNOTradeImport, _
                                 "NSE FNO Trades Import", "NSE FNO Trade File", _
                                 mnuTrans_ReloadTrades_NseFNO)
            mnuTrans_TradesND.Enabled = False
            mnuTrans_ReloadTrades_NseFNO.Enabled = False
            g_iNDLinesReadCount = 0

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTrans_TradesMCX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_TradesMCX.Click
        Try
            ' MCX give-up trades use the same reload item as the plain MCX trade import, and each
            ' of the two handlers disables it.
            DispTradesImportForm(mnuTrans_TradesMCX, eUploadType.MCXGiveUpTradeImport, _
                                 "MCX GiveUP Trades Import", "MCX GiveUP Trade File", _
                                 mnuTrans_ReloadTrades_MCX)
            mnuTrans_TradesMCX.Enabled = False
            mnuTrans_ReloadTrades_MCX.Enabled = False
            ' The give-up feed keeps its own counter, separate from the one the plain MCX trade
            ' import zeroes.
            g_iMXGULinesReadCount = 0

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTransTradesNDProc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_TradesNDProc.Click
        Try
            ' The reload item passed is the shared NSE FNO one, but this handler disables only its
            ' own menu item.
            DispTradesImportForm(mnuTrans_TradesNDProc, eUploadType.NSEFNOProTradeImport, _
                                 "NSE FNO Pro Trades Import", "NSE FNO Pro Trade File", _
                                 mnuTrans_ReloadTrades_NseFNO)
            mnuTrans_TradesNDProc.Enabled = False
            g_iNDPLinesReadCount = 0

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTransTradesCU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_TradesCU.Click
        Try
            ' The currency import gets its own upload type, captions, reload item and counter.
            DispTradesImportForm(mnuTrans_TradesCU, eUploadType.NSECurencyTradeImport, _
                                 "Currency Trades Import", "Currency Trade File", _
                                 mnuTrans_ReloadTrades_NseCurrency)
            mnuTrans_TradesCU.Enabled = False
            mnuTrans_ReloadTrades_NseCurrency.Enabled = False
            g_iCULinesReadCount = 0

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTransTradesMX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_TradesMX.Click
        Try
            ' Shares its reload menu item with the MCX give-up import, so either handler disables
            ' it.
            DispTradesImportForm(mnuTrans_TradesMX, eUploadType.MCXTradeImport, _
                                 "MCX Trades Import", "MCX Trade File", _
                                 mnuTrans_ReloadTrades_MCX)
            mnuTrans_TradesMX.Enabled = False
            mnuTrans_ReloadTrades_MCX.Enabled = False
            g_iMXLinesReadCount = 0

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTransTradesDX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_TradesDX.Click
        Try
            ' NCDEX trades use the same open-disable-reset sequence with their own counter.
            DispTradesImportForm(mnuTrans_TradesDX, eUploadType.NCDEXTradeImport, _
                                 "NCDEX Trades Import", "NCDEX Trade File", _
                                 mnuTrans_ReloadTrades_NCDEX)
            mnuTrans_TradesDX.Enabled = False
            mnuTrans_ReloadTrades_NCDEX.Enabled = False
            g_iDXLinesReadCount = 0

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTransTradesTX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_TradesTX.Click
        Try
            ' The upload type is MCXCurrencyTradeImport, and the counter it zeroes is
            ' g_iTXlinesReadCount.
            DispTradesImportForm(mnuTrans_TradesTX, eUploadType.MCXCurrencyTradeImport, _
                                 "MCX-SX  Trades Import", "MCX Curr Trade File", _
                                 mnuTrans_ReloadTrades_MCXCurrency)
            mnuTrans_TradesTX.Enabled = False
            mnuTrans_ReloadTrades_MCXCurrency.Enabled = False
            g_iTXlinesReadCount = 0

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTransTradesICEX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_TradesICEX.Click
        Try
            ' ICEX trades follow the same sequence with their own reload item and counter.
            DispTradesImportForm(mnuTrans_TradesICEX, eUploadType.ICEXTradeImport, _
                                 "ICEX Trades Import", "ICEX Trade File", _
                                 mnuTrans_ReloadTrades_ICEX)
            mnuTrans_TradesICEX.Enabled = False
            mnuTrans_ReloadTrades_ICEX.Enabled = False
            g_iICEXlinesReadCount = 0

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTransTradesTS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_TradesTS.Click
        Try
            ' The upload type is NSELSpotTradeImport, paired with the NSEL spot reload item, and
            ' the counter zeroed is g_iNSLinesReadCount.
            DispTradesImportForm(mnuTrans_TradesTS, eUploadType.NSELSpotTradeImport, _
                                "NSEL SPOT Trades Import", "SPOT Trade File", _
                                mnuTrans_ReloadTrades_NSELSpot)
            mnuTrans_TradesTS.Enabled = False
            mnuTrans_ReloadTrades_NSELSpot.Enabled = False
            g_iNSLinesReadCount = 0

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTransTradesTNCME_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_TradesTNCME.Click
        Try
            ' NCME trades follow the same sequence with their own reload item and counter.
            DispTradesImportForm(mnuTrans_TradesTNCME, eUploadType.NCMETradeImport, _
                                 "NCME Trades Import", "NCME Trade File", _
                                 mnuTrans_ReloadTrades_NCME)
            mnuTrans_TradesTNCME.Enabled = False
            mnuTrans_ReloadTrades_NCME.Enabled = False
            g_iNCMELinesReadCount = 0

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTrans_OrderImports_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTrans_OrderImports.Click
        Try
            ' The clicked item is also passed as the reload item, so only this one menu item is
            ' disabled below.
            DispTradesImportForm(mnuTrans_OrderImports, eUploadType.NSEFNOOrderImport, _
                                 "NSE FNO Order Import", "NSE FNO Order File", _
                                 mnuTrans_OrderImports)
            mnuTrans_OrderImports.Enabled = False
            ' The order import zeroes a record counter rather than a lines-read counter.
            g_iOrderRecdsCount = 0

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTransOrderMCX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_OrderMCX.Click
        Try
            ' MCX order import pairs with its own reload item and g_iMCXOrderLinesReadCount.
            DispTradesImportForm(mnuTrans_OrderMCX, eUploadType.MCXOrderImport, _
                                 "MCX Order Import", "MCX Order File", _
                                 mnuTrans_ReloadTrades_MCXOrderImports)
            mnuTrans_OrderMCX.Enabled = False
            mnuTrans_ReloadTrades_MCXOrderImports.Enabled = False
            g_iMCXOrderLinesReadCount = 0
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTransOrderODINBSE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_OrderODINBSE.Click

        Try
            ' Uses the ODIN BSE upload type and its own reload menu item.
            DispTradesImportForm(mnuTrans_OrderODINBSE, eUploadType.ODIN_BSE_TradeImport, _
                                 "ODIN BSE Trades Import", "ODIN BSE Trade File", _
                                 mnuTrans_ReloadTrades_ODINBSEImports)
            mnuTrans_OrderODINBSE.Enabled = False
            mnuTrans_ReloadTrades_ODINBSEImports.Enabled = False
            ' This handler zeroes the same counter that the MCX order handler zeroes.
            g_iMCXOrderLinesReadCount = 0
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Private Sub mnuAllTrades_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_AllTrades.Click
        Try
            ' A new form instance is created on each click. Disabling the menu item stops a second
            ' instance from being opened from it while it stays disabled.
            Dim frmAllTrades As New frmAllTrades()
            mnuTrans_AllTrades.Enabled = False
            ' Setting MdiParent before Show opens the form inside this MDI window instead of as a
            ' separate top-level window.
            frmAllTrades.MdiParent = Me
            frmAllTrades.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTransTradesTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_TradesTN.Click
        Try
            ' MCX-SX cash trades use their own upload type, reload item and counter.
            DispTradesImportForm(mnuTrans_TradesTN, eUploadType.MCXSXCashTradeImport, _
                                 "MCX-SX CASH Trades Import", "MCX-SX Trade File", _
                                 mnuTrans_ReloadTrades_MCXSXCash)
            mnuTrans_TradesTN.Enabled = False
            mnuTrans_ReloadTrades_MCXSXCash.Enabled = False
            g_iMCXSXTNLinesReadCount = 0

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuTransTradesTD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_TradesTD.Click
        Try
            ' MCX-SX FNO trades follow the same sequence, with a separate counter from MCX-SX
            ' cash.
            DispTradesImportForm(mnuTrans_TradesTD, eUploadType.MCXSXFNOTradeImport, _
                                 "MCX-SX FNO Trades Import", "MCX-SX FNO Trade File", _
                                 mnuTrans_ReloadTrades_MCXSXFNO)
            mnuTrans_TradesTD.Enabled = False
            mnuTrans_ReloadTrades_MCXSXFNO.Enabled = False
            g_iMCXSXTDLinesReadCount = 0

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuMCXOIAlert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_MCXOIAlert.Click
        Try
            ' This handler loads MCX open-interest alerts rather than trades, but uses the same
            ' import form and disable-and-reset sequence.
            DispTradesImportForm(mnuTrans_MCXOIAlert, eUploadType.MCXOIAlertImport, _
                                 "MCX OI Alerts Import", "MCX OI Alerts File", _
                                 mnuTrans_ReloadTrades_MCXOIAlerts)
            mnuTrans_MCXOIAlert.Enabled = False
            mnuTrans_ReloadTrades_MCXOIAlerts.Enabled = False
            g_iMCXOIAlertReadCount = 0
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnu_Trans_MCXMarginAlert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_MCXMarginAlert.Click
        Try
            ' MCX margin alerts use the same import form with their own upload type, reload item
            ' and read counter.
            DispTradesImportForm(mnuTrans_MCXMarginAlert, eUploadType.MCXMarginAlertsImport, _
                                 "MCX Margin Alerts Import", "MCX Margin Alerts File", _
                                 mnuTrans_ReloadTrades_MCXMarginAlerts)
            mnuTrans_MCXMarginAlert.Enabled = False
            mnuTrans_ReloadTrades_MCXMarginAlerts.Enabled = False
            g_iMCXMAAlertReadCount = 0
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Private Sub mnuTrans_NSECommTrades_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_NSECommTrades.Click

        Try
            ' NSE commodity trades follow the same sequence, zeroing g_iNseCommReadCount after
            ' both menu items are disabled.
            DispTradesImportForm(mnuTrans_NSECommTrades, eUploadType.NSECommodityTradeImport, _
                                 "Nse Commodity Import", "Nse Commodity File", _
                                 mnuTrans_ReloadTrades_NseCommTrades)
            mnuTrans_NSECommTrades.Enabled = False
            mnuTrans_ReloadTrades_NseCommTrades.Enabled = False
            g_iNseCommReadCount = 0
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


End Class
