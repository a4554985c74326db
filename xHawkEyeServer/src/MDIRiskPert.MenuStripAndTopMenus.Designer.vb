Partial Class MDIRiskPert
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents mnuFile_Exit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWindows As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewWindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CascadeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TileVerticalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TileHorizontalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArrangeIconsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolBarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusBarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelectAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_MornProc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_DailyImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_TradesNC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_TradesND As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_Sep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTrans_TradesBC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMaalPhodo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDER As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRep_DispData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMaalPhodo_Online As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDER_Sep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDER_MgnPro As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_Pref As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDER_ImportFiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDER_Sep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDER_MgnRep As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMaalPhodo_sep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTrans_ReloadTrades As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_NseCash As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_NseFNO As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_BseCash As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_MonthlyImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_AboutUs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_SendMsgAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Holding As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_TradesMX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_TradesDX As System.Windows.Forms.ToolStripMenuItem

End Class
