Partial Class MDIRiskPert
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuTools_AutoUploadSPAN_NSEFNO As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_RegisterLicence As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMaalPhodo_EvlaLia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_ChequeUpload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_NCDEX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMaalPhodo_CreateMaalFodoFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_ServerUploadHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_AutoUploadSPAN_MCX_COMM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_AllTrades As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDER_ZeroBalProcess As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_BODProcess As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_AgeingReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_MornProcComm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRep_QuerySol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_Settings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_TradesICEX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_ICEX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_ReloadEntiyID As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_TradesTS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_NSELSpot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_AutoUploadSPAN_NSECURR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_AutoUploadSPAN_MCXCURR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_AutoUploadSPAN_NCDEX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_TradesTNCME As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_NCME As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_Licence As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMaalPhodo_Normal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_UpdSym As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRep_MappedEntityID As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMast As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMast_LDFileImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMast_SPANImport_NSEFNO As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMast_SPANImport_NSECurr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMast_SPANImport_MCXComm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMast_SPANImport_MCXCurr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMast_SPANImport_NCDEX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMast_Sep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuMast_AdDelModClBnk As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMast_NBMapping As System.Windows.Forms.ToolStripMenuItem

End Class
