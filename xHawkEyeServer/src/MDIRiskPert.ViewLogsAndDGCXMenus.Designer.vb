Partial Class MDIRiskPert
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuMast_ScripMaster As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMast_AutoDownload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_OrderMCX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_MCXOrderImports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMast_SpanImports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMaalPhodo_DPMovement As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRep_SearchData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_TradesBF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_BseFNO As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_ViewLogs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_ViewLogs_Server As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_ViewLogs_Error As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_RBIRefRate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_OrderODINBSE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_ODINBSEImports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_ZoneRemarks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_OnlineSMSFileGeneration As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMast_SPANImport_BSEFNO As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRep_ExportData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_TradesTN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_TradesTD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_MCXSXCash As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_MCXSXFNO As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_ReloadMemory As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_BaseCapitalUpdation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMast_SPANImport_MCXSXFNO As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Reindexing As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_SysInfoDasshBoard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_ReadSpanMemory As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_BulkPortfolioFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_CDEquiFundTrfDay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_TradesBX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_BSECurrency As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_AutoSaveUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMast_SPANImport_BSECurr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_TradesDG As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_DGCXTrades As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMast_DGCXLiveRate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMast_SPANImportDGCX As System.Windows.Forms.ToolStripMenuItem
End Class
