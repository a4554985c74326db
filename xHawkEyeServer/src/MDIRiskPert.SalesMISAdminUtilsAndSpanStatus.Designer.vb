Partial Class MDIRiskPert
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuTrans_TradesCU As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_NseCurrency As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_EOD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_MorningSPAN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_DBProc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadCategory As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadCategory_ACatReload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadCategory_ZCatReload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMaalPhodo_Offline As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDER_FileDlyImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSalesMIS As ToolStripMenuItem
    Friend WithEvents mnuSalesMIS_Import As ToolStripMenuItem
    Friend WithEvents mnuFile_ConnectDB As ToolStripMenuItem
    Friend WithEvents tlsplblSpanStatus As ToolStripStatusLabel
    Friend WithEvents tlsplblInitialSpanStatus As ToolStripStatusLabel
    Friend WithEvents mnuFile_Sep1 As ToolStripSeparator
    Friend WithEvents mnuDER_GenerateFiles As ToolStripMenuItem
    Friend WithEvents mnuTools_UpdateClient As ToolStripMenuItem
    Friend WithEvents mnuTrans_TradesNDProc As ToolStripMenuItem
    Friend WithEvents mnuTools_FileUploadStatus As ToolStripMenuItem
    Friend WithEvents mnuTrans_OrderImports As ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_OrderImports As ToolStripMenuItem
    Friend WithEvents mnuHelp_ServerDetail As ToolStripMenuItem
    Friend WithEvents mnuTools_BaseCapital As ToolStripMenuItem
    Friend WithEvents mnuHelp_WhtsNew As ToolStripMenuItem
    Friend WithEvents mnuFile_DataBaseBackup As ToolStripMenuItem
    Friend WithEvents mnuTools_DetailTableupdate As ToolStripMenuItem
    Friend WithEvents mnuHelp_ServerStatus As ToolStripMenuItem
    Friend WithEvents mnuTools_CorporateAction As ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_MCX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_ServerMenus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_Sep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTools_RMMaster As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_SalesMIS_KitSeries As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_TradesTX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_AdminUtils As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_AdminUtils_RefreshDatabaseConnection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_Sep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTools_AdminUtil_RefreshMenus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_MasterDataImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_LogoutUser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_MCXCurrency As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_AdminUtils_DeleteKit As System.Windows.Forms.ToolStripMenuItem

End Class
