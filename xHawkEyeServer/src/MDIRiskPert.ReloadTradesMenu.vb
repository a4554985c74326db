' Menu handlers on the main MDI form that rerun trade and order imports per market segment,
' rebuild the A and B category rows of ClientPositionDaily, and open report child forms. Most
' reload items pass a segment code to StartReloadTrades. It asks for confirmation, calls
' ReloadTrades for that code, and on success zeroes that segment's global lines-read and records
' counters. It then clicks the segment's import menu item so the user can upload the file again.
' GetSegmentText turns the code into the market name shown in the prompts.
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGauges.Core.Model
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports ClientServer
Imports DevExpress.XtraGauges.Core.Base
Imports xHawkEyeDataLayer
Imports xHawkEyeStructures
Imports System.IO
Imports ClassLibrary
Imports xAboutUs
Imports xLicence
Imports C1.C1Zip
Imports xAutoProcess
Imports System.ComponentModel
Imports DevExpress.XtraGauges.Win.Base
Imports DevExpress.XtraGauges.Core.Drawing
Imports DevExpress.XtraEditors.Filtering

Partial Public Class MDIRiskPert
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the BSE commodity import form. The import menu item and the BSE commodity reload item
    ''' are passed in and then both disabled, so neither can start a second import while this one is
    ''' open. If DispTradesImportForm throws, the Catch skips the disabling and the counter reset,
    ''' and both items stay enabled.
    ''' </summary>
    Private Sub mnuTrans_BseCommTradesImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_BseCommTradesImport.Click
        Try
            DispTradesImportForm(mnuTrans_BseCommTradesImport, eUploadType.BseCommodityImport, "Bse Commodity Import", "Bse Commodity File", mnuTrans_ReloadTrades_BseCommTrades)
            mnuTrans_BseCommTradesImport.Enabled = False
            mnuTrans_ReloadTrades_BseCommTrades.Enabled = False
            ' The read count starts at zero for each import opened from this menu item.
            g_iBseCommReadCount = 0
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a segment code to a market name used in StartReloadTrades' messages. Codes with no Case
    ''' here come back unchanged: "BM" yields the prompt "Now Upload BM Trade File". This holds for
    ''' DG, MTN, MTD, IP, MN, MOA, MAA, MMA and NG as well.
    ''' </summary>
    Public Function GetSegmentText(ByVal sSegment As String) As String
        ' Assigning the function name first makes the input string the fallback. That fallback is
        ' also what is returned if an exception is logged.
        GetSegmentText = sSegment
        Try
            Select Case sSegment
                Case Is = "TB"
                    GetSegmentText = "BSE Cash"
                Case Is = "TN"
                    GetSegmentText = "NSE Cash"
                Case Is = "TD"
                    GetSegmentText = "NSE FNO"
                Case Is = "TU"
                    GetSegmentText = "NSE Currency"
                Case Is = "TM"
                    GetSegmentText = "MCX"
                Case Is = "TE"
                    GetSegmentText = "NCDEX"
                Case Is = "TX"
                    GetSegmentText = "MCX Currency"
                Case Is = "TI"
                    GetSegmentText = "ICEX"
                Case Is = "TS"
                    GetSegmentText = "NSEL SPOT"
                Case Is = "TNCME"
                    GetSegmentText = "NCME"
                Case Is = "BD"
                    GetSegmentText = "BSE FNO"
                Case Is = "BU"
                    GetSegmentText = "BSE Currency"
                Case Is = "TL"
                    GetSegmentText = "SLBM"
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Shared reload flow for one segment. Nothing runs unless the user answers Yes. The wait
    ''' cursor is set before the reload and restored on every path that follows it, including the
    ''' Catch.
    ''' </summary>
    Public Sub StartReloadTrades(ByVal sSegment As String)
        Dim iCount As Integer
        Dim sSegmentText As String
        Try
            sSegmentText = GetSegmentText(sSegment)
            ' MsgBox returns a MsgBoxResult, stored as an Integer and compared with vbYes. Any
            ' other answer leaves the method with no changes.
            iCount = MsgBox("This Process will take some time..Want To Continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
            If iCount = vbYes Then
                Cursor = Cursors.WaitCursor
                ' Only a True result resets counters and opens an import. The upload prompt is
                ' shown first, so the import screen appears only after the user dismisses it.
                If ReloadTrades(sSegment) = True Then
                    Cursor = Cursors.Default
                    MsgBox("Now Upload " & sSegmentText & " Trade File")
                    ' Each branch zeroes that segment's two counters before PerformClick, so the
                    ' import starts from zero. A code with no branch still gets the upload prompt,
                    ' but nothing is reset and no import opens. Menu names don't follow the codes:
                    ' "TN" opens mnuTrans_TradesNC, while "MTN" opens mnuTrans_TradesTN.
                    Select Case sSegment
                        Case Is = "TB"
                            g_iBCLinesRead = 0
                            g_iBCRecds = 0
                            mnuTrans_TradesBC.PerformClick()
                        Case Is = "DG"
                            g_iDGCXLinesReads = 0
                            g_iDGCXRecds = 0
                            mnuTrans_TradesDG.PerformClick()
                        Case Is = "TN"
                            g_iNCLinesRead = 0
                            g_iNCRecds = 0
                            mnuTrans_TradesNC.PerformClick()
                        Case Is = "TD"
                            g_iNDLinesRead = 0
                            g_iNDRecds = 0
                            mnuTrans_TradesND.PerformClick()
                        Case Is = "TU"
                            g_iCULinesRead = 0
                            g_iCURecds = 0
                            mnuTrans_TradesCU.PerformClick()
                        Case Is = "TM"
                            g_iMXLinesRead = 0
                            g_iMXRecds = 0
                            mnuTrans_TradesMX.PerformClick()
                        Case Is = "TE"
                            g_iDXLinesRead = 0
                            g_iDXRecds = 0
                            mnuTrans_TradesDX.PerformClick()
                        Case Is = "TX"
                            g_iTXlinesRead = 0
                            g_iTXRecds = 0
                            mnuTrans_TradesTX.PerformClick()
                        Case Is = "TI"
                            g_iICEXlinesRead = 0
                            g_iICEXRecds = 0
                            mnuTrans_TradesICEX.PerformClick()
                        Case Is = "TS"
                            g_iNSLinesRead = 0
                            g_iNSRecds = 0
                            mnuTrans_TradesTS.PerformClick()
                        Case Is = "TNCME"
                            g_iNCMELinesRead = 0
                            g_iNCMERecds = 0
                            mnuTrans_TradesTNCME.PerformClick()
                        Case Is = "MTN"
                            g_iMCXSXTNLinesRead = 0
                            g_iMCXSXTNRecds = 0
                            mnuTrans_TradesTN.PerformClick()
                        Case Is = "MTD"
                            g_iMCXSXTDLinesRead = 0
                            g_iMCXSXTDRecds = 0
                            mnuTrans_TradesTD.PerformClick()
                        Case Is = "BD"
                            g_iBFLinesRead = 0
                            g_iBFRecds = 0
                            mnuTrans_TradesBF.PerformClick()
                        Case Is = "BU"
                            g_iBXLinesRead = 0
                            g_iBXRecds = 0
                            mnuTrans_TradesBX.PerformClick()
                        Case Is = "IP"
                            g_iIPSTALinesReads = 0
                            g_iIPSTARecds = 0
                            mnuTrans_IPSTA.PerformClick()
                        Case Is = "TL"
                            g_iSLBMLinesReads = 0
                            g_iSLBMRecds = 0
                            mnuTrans_TradesSLBM.PerformClick()
                        Case Is = "MN"
                            g_iMXGULinesRead = 0
                            g_iMXGURecds = 0
                            ' "MN" opens mnuTrans_TradesMCX. The MCX segment code "TM" above opens
                            ' mnuTrans_TradesMX instead.
                            mnuTrans_TradesMCX.PerformClick()
                        Case Is = "MOA"
                            g_iMCXOIAlertLinesRead = 0
                            g_iMXCXOIAlertsRecds = 0
                            mnuTrans_MCXOIAlert.PerformClick()
                        ' Both MCX alert reload codes share this branch. "MMA" comes from the
                        ' margin alerts menu item, so it lands here.
                        Case Is = "MAA", Is = "MMA"
                            g_iMCXMAAlertLinesRead = 0
                            g_iMXCXMAAlertsRecds = 0
                            mnuTrans_MCXMarginAlert.PerformClick()
                        Case Is = "NG"
                            g_iNseCommLinesRead = 0
                            g_iNseCommRecds = 0
                            mnuTrans_NSECommTrades.PerformClick()
                        Case Is = "BM"
                            g_iBseCommLinesRead = 0
                            g_iBseCommRecds = 0
                            ' "BM" clicks the BSE commodity import item. Its handler disables that
                            ' item and the BSE commodity reload item.
                            mnuTrans_BseCommTradesImport.PerformClick()
                    End Select
                Else
                    ' If the first call returns False, ReloadTrades is called again with the same
                    ' code. A True result here only shows the upload prompt: no counters are reset
                    ' and no import opens. A False result shows the error message.
                    If ReloadTrades(sSegment) = True Then
                        Cursor = Cursors.Default
                        MsgBox("Now Upload " & sSegmentText & " Trade")
                    Else
                        Cursor = Cursors.Default
                        MsgBox("Error occured while reloading " & sSegmentText & " Trade")
                    End If
                End If
            End If
        Catch ex As Exception
            ' Puts the cursor back, since an exception after the wait cursor is set would
            ' otherwise leave it showing.
            Cursor = Cursors.Default
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' BSE Cash reload, code "TB", which opens mnuTrans_TradesBC.
    ''' </summary>
    Private Sub mnuReloadBseCash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_BseCash.Click
        Try
            StartReloadTrades("TB")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' BSE FNO reload, code "BD", which opens mnuTrans_TradesBF.
    ''' </summary>
    Private Sub mnuReloadBseFNO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_BseFNO.Click
        Try
            StartReloadTrades("BD")
            Exit Sub

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' BSE Currency reload, code "BU", which opens mnuTrans_TradesBX.
    ''' </summary>
    Private Sub mnuReloadBSECurrency_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_BSECurrency.Click
        Try
            StartReloadTrades("BU")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' NSE Cash reload, code "TN". StartReloadTrades catches its own exceptions and restores the
    ''' cursor itself.
    ''' </summary>
    Private Sub mnuReloadNseCash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_NseCash.Click
        Try
            StartReloadTrades("TN")
        Catch ex As Exception
            Cursor = Cursors.Default
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' NSE FNO reload, code "TD", which opens mnuTrans_TradesND.
    ''' </summary>
    Private Sub mnuReloadNseFNO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_NseFNO.Click
        Try
            StartReloadTrades("TD")
        Catch ex As Exception
            Cursor = Cursors.Default
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' MCX reload, code "MN". This is a different path from mnuReloadMCX_Click, which uses "TM".
    ''' </summary>
    Private Sub mnuTrans_ReloadTradesMCX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTradesMCX.Click
        Try
            StartReloadTrades("MN")
        Catch ex As Exception
            Cursor = Cursors.Default
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' NSE Currency reload, code "TU", which resets the g_iCU counters.
    ''' </summary>
    Private Sub mnuReloadNseCurrency_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_NseCurrency.Click
        Try
            StartReloadTrades("TU")
        Catch ex As Exception
            Cursor = Cursors.Default
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' MCX reload through code "TM", which opens mnuTrans_TradesMX.
    ''' </summary>
    Private Sub mnuReloadMCX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_MCX.Click
        Try
            StartReloadTrades("TM")
        Catch ex As Exception
            Cursor = Cursors.Default
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' MCX Currency reload, code "TX".
    ''' </summary>
    Private Sub mnuReloadMCXCurrency_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_MCXCurrency.Click
        Try
            StartReloadTrades("TX")
        Catch ex As Exception
            Cursor = Cursors.Default
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' NCDEX reload, code "TE", which opens mnuTrans_TradesDX.
    ''' </summary>
    Private Sub mnuReloadNCDEX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_NCDEX.Click
        Try
            StartReloadTrades("TE")
        Catch ex As Exception
            Cursor = Cursors.Default
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' ICEX reload, code "TI".
    ''' </summary>
    Private Sub mnuReloadICEX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_ICEX.Click
        Try
            StartReloadTrades("TI")

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' NSEL SPOT reload, code "TS".
    ''' </summary>
    Private Sub mnuReloadNSELSpot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_NSELSpot.Click
        Try
            StartReloadTrades("TS")

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' NCME reload, code "TNCME". Matching is on the whole string, so this code does not overlap
    ''' with "TN".
    ''' </summary>
    Private Sub mnuReloadNCME_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_NCME.Click
        Try
            StartReloadTrades("TNCME")

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuReloadOrderImports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_OrderImports.Click
        Dim iCount As Integer
        Try
            iCount = MsgBox("This Process will take some time..Want To Continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
            If iCount = vbYes Then
                Cursor = Cursors.WaitCursor

                ' The order reload clears the "OD" data and then opens the NSE FNO order import.
                ' The import is opened only when ReloadTrades returns True; otherwise an error
                ' message is shown.
                If ReloadTrades("OD") = True Then
                    Cursor = Cursors.Default
                    ' These are the same g_iCU counters that the "TU" branch of StartReloadTrades
                    ' resets.
                    g_iCULinesRead = 0
                    g_iCURecds = 0
                    MsgBox("Now Upload NSE FNO Order File")
                    mnuTrans_OrderImports.PerformClick()
                Else
                    Cursor = Cursors.Default
                    MsgBox("Error occured while reloading NSE FNO Order")
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' MCX order reload. Unlike the segment reloads, it calls no ReloadTrades and sets no wait
    ''' cursor. It only zeroes the MCX order counters and opens the MCX order import after the
    ''' prompt.
    ''' </summary>
    Private Sub mnuReloadMCXOrderImports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_MCXOrderImports.Click
        Dim iCount As Integer
        Try
            iCount = MsgBox("This Process will take some time..Want To Continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
            If iCount = vbYes Then
                g_iMCXOrderLinesRead = 0
                g_iMCXOrderRecds = 0
                MsgBox("Now Upload MCX Order File")
                mnuTrans_OrderMCX.PerformClick()
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' ODIN BSE reload. It follows the same pattern as the MCX order reload: confirm, zero the two
    ''' counters, prompt, then click the import item. No ReloadTrades call is made.
    ''' </summary>
    Private Sub mnuReloadODINBSEImports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_ODINBSEImports.Click
        Dim iCount As Integer
        Try
            iCount = MsgBox("This Process will take some time..Want To Continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
            If iCount = vbYes Then
                g_iODINBSELinesRead = 0
                g_iODINBSERecds = 0
                MsgBox("Now Upload ODIN BSE Trade File")
                mnuTrans_OrderODINBSE.PerformClick()
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' SLBM reload, code "TL".
    ''' </summary>
    Private Sub mnuTrans_ReloadTradesSLBM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_SLBM.Click
        Try
            StartReloadTrades("TL")
        Catch ex As Exception
            Cursor = Cursors.Default
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' NSE commodity reload, code "NG". GetSegmentText has no name for "NG", so the prompt shows
    ''' the raw code.
    ''' </summary>
    Private Sub mnu_reload_NseCommTrades_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_NseCommTrades.Click
        Try
            StartReloadTrades("NG")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' BSE commodity reload, code "BM". The import it opens disables this same menu item.
    ''' </summary>
    Private Sub mnuReload_BseCommTrades_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_BseCommTrades.Click
        Try
            StartReloadTrades("BM")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' MCX OI alert reload, code "MOA", which resets the OI alert counters and opens
    ''' mnuTrans_MCXOIAlert.
    ''' </summary>
    Private Sub mnu_ReloadMCXOIAlerts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_MCXOIAlerts.Click
        Try
            StartReloadTrades("MOA")
        Catch ex As Exception
            Cursor = Cursors.Default
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' MCX margin alert reload. It passes "MMA", which shares StartReloadTrades' branch with "MAA".
    ''' </summary>
    Private Sub mnuTrans_ReloadMCXMarginAlerts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadTrades_MCXMarginAlerts.Click
        Try
            StartReloadTrades("MMA")
        Catch ex As Exception
            Cursor = Cursors.Default
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the A category. On Yes, it deletes every ClientPositionDaily row with TYPE 'A' and
    ''' then runs Proc_Der_AfterMargin. Both use g_sConnStr.
    ''' </summary>
    Private Sub mnuACatReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadCategory_ACatReload.Click
        Dim iCount As Integer
        Dim objClsAdo As clsADO
        Dim sSQLDelete As String
        Try
            ' The clsADO object is created before the question, so it also exists when the user
            ' answers No.
            objClsAdo = New clsADO
            sSQLDelete = "DELETE FROM ClientPositionDaily WHERE TYPE='A'"
            iCount = MsgBox("This Process will take some time..Want To Continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
            If iCount = vbYes Then
                Cursor = Cursors.WaitCursor
                ' The delete runs first. If it throws, the Catch skips the stored procedure and
                ' the completion message, and only restores the cursor and logs.
                objClsAdo.ExecuteNonQuery(sSQLDelete, g_sConnStr)
                objClsAdo.BuildNewSQLCommand("Proc_Der_AfterMargin")
                ' Nothing is passed for the procedure's parameters.
                objClsAdo.ExecuteStoredProcedure(g_sConnStr, Nothing)
                Cursor = Cursors.Default
                MsgBox("A Category Reload Done")
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Although bound to the Z category menu item, this handler works on TYPE 'B' rows. It runs
    ''' Proc_Der_BeforeMargin and reports "B Category Reload Done". The steps mirror the A category
    ''' handler: delete, then stored procedure, on the same connection string.
    ''' </summary>
    Private Sub mnuZCatReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrans_ReloadCategory_ZCatReload.Click
        Dim iCount As Integer
        Dim objClsAdo As clsADO
        Dim sSQLDelete As String
        Try
            objClsAdo = New clsADO
            sSQLDelete = "DELETE FROM ClientPositionDaily WHERE TYPE='B'"
            iCount = MsgBox("This Process will take some time..Want To Continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
            If iCount = vbYes Then
                Cursor = Cursors.WaitCursor
                ' As in the A category handler, a failed delete stops the stored procedure from
                ' running.
                objClsAdo.ExecuteNonQuery(sSQLDelete, g_sConnStr)
                objClsAdo.BuildNewSQLCommand("Proc_Der_BeforeMargin")
                objClsAdo.ExecuteStoredProcedure(g_sConnStr, Nothing)
                Cursor = Cursors.Default
                MsgBox("B Category Reload Done")
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the display data form as a child window of this MDI form. The menu item is disabled
    ''' before Show, so another click cannot open a second copy from here.
    ''' </summary>
    Public Sub mnuRepDispData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRep_DispData.Click
        Try
            Dim frmDispData As New frmDisplayData
            frmDispData.MdiParent = Me
            mnuRep_DispData.Enabled = False
            frmDispData.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the mapped entity ID form as an MDI child and disables its menu item, in the same
    ''' order as the display data handler.
    ''' </summary>
    Private Sub mnuMappedEntityID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRep_MappedEntityID.Click
        Try
            Dim frmMappedEntity As New frmMappedEntityID
            frmMappedEntity.MdiParent = Me
            mnuRep_MappedEntityID.Enabled = False
            frmMappedEntity.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the login form for the query screen as an MDI child. Its menu item is disabled so that
    ''' only one copy is opened from this menu.
    ''' </summary>
    Private Sub mnuQuerySol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRep_QuerySol.Click
        Try
            Dim frmLoginQuerySol As New frmLoginForQuerySol
            frmLoginQuerySol.MdiParent = Me
            mnuRep_QuerySol.Enabled = False
            frmLoginQuerySol.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
