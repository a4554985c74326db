Imports System.ComponentModel

Partial Class MDIRiskPert
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MDIRiskPert))
        Me.MenuStrip = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_MornProc = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_MornProcComm = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_MasterDataImport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_DailyImport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_AMLImport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_Holding = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_Online_Proc = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_MonthlyImport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_ReloadEntiyID = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_EOD = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_ConnectDB = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_MorningSPAN = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_DBProc = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_DataBaseBackup = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_ChequeUpload = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_Reindexing = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_FlushAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_BulkPortfolioFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_BODProcess = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_AgeingReport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_ReloadMemory = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_ResetAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_Sep1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFile_Exit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast_LDFileImport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast_SPANImport_NSEFNO = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast_SPANImport_NSECurr = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast_SPANImport_MCXComm = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast_SPANImport_MCXCurr = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast_SPANImport_NCDEX = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast_SPANImport_BSEFNO = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast_SPANImport_BSECurr = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast_SPANImport_MCXSXFNO = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast_SPANImportDGCX = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast_SPANImport_NSECOMM = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast_SPANImport_BSECOMM = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast_Sep1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuMast_AdDelModClBnk = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast_NBMapping = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast_ScripMaster = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast_AutoDownload = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast_SpanImports = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast_DGCXLiveRate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMast_IPSTALiveRate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_TradesBC = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_TradesBF = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_TradesBX = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_TradesNC = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_TradesND = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_TradesNDProc = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_TradesCU = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_TradesDX = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_TradesMX = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_TradesTX = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_TradesICEX = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_TradesTS = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_TradesTNCME = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_TradesTN = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_TradesTD = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_OrderImports = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_OrderMCX = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_TradesDG = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_IPSTA = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_TradesSLBM = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_OrderODINBSE = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_TradesMCX = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_MCXOIAlert = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_MCXMarginAlert = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_NSECommTrades = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_BseCommTradesImport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_Sep1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuTrans_AllTrades = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_BseCash = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_BseFNO = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_BSECurrency = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_NseCash = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_NseFNO = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_NseCurrency = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_MCX = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_NCDEX = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_MCXCurrency = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_ICEX = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_OrderImports = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_MCXOrderImports = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTradesMCX = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_NSELSpot = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_DGCXTrades = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_NCME = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_ODINBSEImports = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_MCXSXCash = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_MCXSXFNO = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_IPSTA = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_SLBM = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_MCXOIAlerts = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_MCXMarginAlerts = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_NseCommTrades = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadTrades_BseCommTrades = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadCategory = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadCategory_ACatReload = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTrans_ReloadCategory_ZCatReload = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuReports = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRep_DispData = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRep_QuerySol = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRep_MappedEntityID = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRep_SearchData = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRep_ExportData = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMaalPhodo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMaalPhodo_Online = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMaalPhodo_Offline = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMaalPhodo_sep1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuMaalPhodo_CreateMaalFodoFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMaalPhodo_EvlaLia = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMaalPhodo_Normal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMaalPhodo_DPMovement = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDER = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDER_FileDlyImport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDER_ImportFiles = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDER_Sep1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuDER_GenerateFiles = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDER_Sep2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuDER_MgnPro = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDER_MgnRep = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDER_ZeroBalProcess = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSalesMIS = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSalesMIS_Import = New System.Windows.Forms.ToolStripMenuItem
        Me.mnufileexport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileEXport_McxTrade = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileExport_ReCreateFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileExport_ReCreateFile_MCXTRADE = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_Pref = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_BaseCapital = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_CorporateAction = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_RBIRefRate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_Sep1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuTools_RMMaster = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_SalesMIS_KitSeries = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_Sep2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuTools_UpdateClient = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_SendMsgAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_DetailTableupdate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_FileUploadStatus = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_AdminUtils = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_AdminUtils_RefreshDatabaseConnection = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_AdminUtil_RefreshMenus = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_AdminUtils_DeleteKit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_LogoutUser = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_RegisterLicence = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_Settings = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuautodownloadnseirf = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_AutoUploadSPAN_NSEFNO = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_AutoUploadSPAN_NSECURR = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_AutoUploadSPAN_MCXCURR = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_AutoUploadSPAN_MCX_COMM = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_AutoUploadSPAN_NCDEX = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_AutoUploadSPAN_NSECOMM = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_AutoUploadSPAN_BSECOMM = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_AutoUploadSPAN_BSECURR = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_UpdSym = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_ZoneRemarks = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_OnlineSMSFileGeneration = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_BaseCapitalUpdation = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_CDEquiFundTrfDay = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_AutoSaveUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_FOSettlement = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_PledgeSettings = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_PledgeSettings2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools_RelSettings = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBulkPortfolio = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWindows = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp_AboutUs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp_ServerDetail = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp_WhtsNew = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp_ServerStatus = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp_ServerMenus = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp_ServerUploadHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp_Licence = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp_ViewLogs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp_ViewLogs_Server = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp_ViewLogs_Error = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp_SysInfoDasshBoard = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp_ReadSpanMemory = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.tlsplblSpanStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.tlsplblInitialSpanStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewWindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CascadeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TileVerticalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TileHorizontalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CloseAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ArrangeIconsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolBarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusBarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStrip.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuMast, Me.mnuTrans, Me.mnuReports, Me.mnuMaalPhodo, Me.mnuDER, Me.mnuSalesMIS, Me.mnufileexport, Me.mnuTools, Me.mnuWindows, Me.mnuHelp})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.MdiWindowListItem = Me.mnuWindows
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(906, 24)
        Me.MenuStrip.TabIndex = 0
        Me.MenuStrip.Text = "MenuStrip"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile_MornProc, Me.mnuFile_MornProcComm, Me.mnuFile_MasterDataImport, Me.mnuFile_DailyImport, Me.mnuFile_AMLImport, Me.mnuFile_Holding, Me.mnuFile_Online_Proc, Me.mnuFile_MonthlyImport, Me.mnuFile_ReloadEntiyID, Me.mnuFile_EOD, Me.mnuFile_ConnectDB, Me.mnuFile_MorningSPAN, Me.mnuFile_DBProc, Me.mnuFile_DataBaseBackup, Me.mnuFile_ChequeUpload, Me.mnuFile_Reindexing, Me.mnuFile_FlushAll, Me.mnuFile_BulkPortfolioFile, Me.mnuFile_BODProcess, Me.mnuFile_AgeingReport, Me.mnuFile_ReloadMemory, Me.mnuFile_ResetAll, Me.mnuFile_Sep1, Me.mnuFile_Exit})
        Me.mnuFile.ImageTransparentColor = System.Drawing.SystemColors.ActiveBorder
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Text = "&File"
        '
        'mnuFile_MornProc
        '
        Me.mnuFile_MornProc.Name = "mnuFile_MornProc"
        Me.mnuFile_MornProc.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_MornProc.Text = "&Morning Process"
        '
        'mnuFile_MornProcComm
        '
        Me.mnuFile_MornProcComm.Name = "mnuFile_MornProcComm"
        Me.mnuFile_MornProcComm.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_MornProcComm.Text = "Morning Process Commodity"
        '
        'mnuFile_MasterDataImport
        '
        Me.mnuFile_MasterDataImport.Name = "mnuFile_MasterDataImport"
        Me.mnuFile_MasterDataImport.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_MasterDataImport.Text = "Master Data Import"
        '
        'mnuFile_DailyImport
        '
        Me.mnuFile_DailyImport.Name = "mnuFile_DailyImport"
        Me.mnuFile_DailyImport.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_DailyImport.Text = "&Daily Import"
        '
        'mnuFile_AMLImport
        '
        Me.mnuFile_AMLImport.Name = "mnuFile_AMLImport"
        Me.mnuFile_AMLImport.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_AMLImport.Text = "PMLA Import"
        '
        'mnuFile_Holding
        '
        Me.mnuFile_Holding.Name = "mnuFile_Holding"
        Me.mnuFile_Holding.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_Holding.Text = "Holding Import"
        Me.mnuFile_Holding.Visible = False
        '
        'mnuFile_Online_Proc
        '
        Me.mnuFile_Online_Proc.Name = "mnuFile_Online_Proc"
        Me.mnuFile_Online_Proc.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_Online_Proc.Text = "Online Process"
        '
        'mnuFile_MonthlyImport
        '
        Me.mnuFile_MonthlyImport.Name = "mnuFile_MonthlyImport"
        Me.mnuFile_MonthlyImport.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_MonthlyImport.Text = "Monthly &Import"
        '
        'mnuFile_ReloadEntiyID
        '
        Me.mnuFile_ReloadEntiyID.Name = "mnuFile_ReloadEntiyID"
        Me.mnuFile_ReloadEntiyID.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_ReloadEntiyID.Text = "Reload EntityID"
        '
        'mnuFile_EOD
        '
        Me.mnuFile_EOD.Name = "mnuFile_EOD"
        Me.mnuFile_EOD.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_EOD.Text = "END of Day Process"
        Me.mnuFile_EOD.Visible = False
        '
        'mnuFile_ConnectDB
        '
        Me.mnuFile_ConnectDB.Name = "mnuFile_ConnectDB"
        Me.mnuFile_ConnectDB.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_ConnectDB.Text = "Connect DB"
        Me.mnuFile_ConnectDB.Visible = False
        '
        'mnuFile_MorningSPAN
        '
        Me.mnuFile_MorningSPAN.Name = "mnuFile_MorningSPAN"
        Me.mnuFile_MorningSPAN.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_MorningSPAN.Text = "Initial Margin"
        Me.mnuFile_MorningSPAN.Visible = False
        '
        'mnuFile_DBProc
        '
        Me.mnuFile_DBProc.Name = "mnuFile_DBProc"
        Me.mnuFile_DBProc.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_DBProc.Text = "Database Process"
        Me.mnuFile_DBProc.Visible = False
        '
        'mnuFile_DataBaseBackup
        '
        Me.mnuFile_DataBaseBackup.Name = "mnuFile_DataBaseBackup"
        Me.mnuFile_DataBaseBackup.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_DataBaseBackup.Text = "DataBase BackUp"
        '
        'mnuFile_ChequeUpload
        '
        Me.mnuFile_ChequeUpload.Name = "mnuFile_ChequeUpload"
        Me.mnuFile_ChequeUpload.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_ChequeUpload.Text = "Cheque Upload"
        '
        'mnuFile_Reindexing
        '
        Me.mnuFile_Reindexing.Name = "mnuFile_Reindexing"
        Me.mnuFile_Reindexing.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_Reindexing.Text = "Reindexing"
        '
        'mnuFile_FlushAll
        '
        Me.mnuFile_FlushAll.Name = "mnuFile_FlushAll"
        Me.mnuFile_FlushAll.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_FlushAll.Text = "Flush All"
        '
        'mnuFile_BulkPortfolioFile
        '
        Me.mnuFile_BulkPortfolioFile.Name = "mnuFile_BulkPortfolioFile"
        Me.mnuFile_BulkPortfolioFile.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_BulkPortfolioFile.Text = "Bulk PortFolio File"
        '
        'mnuFile_BODProcess
        '
        Me.mnuFile_BODProcess.Name = "mnuFile_BODProcess"
        Me.mnuFile_BODProcess.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_BODProcess.Text = "BOD Process"
        '
        'mnuFile_AgeingReport
        '
        Me.mnuFile_AgeingReport.Name = "mnuFile_AgeingReport"
        Me.mnuFile_AgeingReport.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_AgeingReport.Text = "Ageing Report"
        '
        'mnuFile_ReloadMemory
        '
        Me.mnuFile_ReloadMemory.Name = "mnuFile_ReloadMemory"
        Me.mnuFile_ReloadMemory.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.M), System.Windows.Forms.Keys)
        Me.mnuFile_ReloadMemory.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_ReloadMemory.Text = "Reload Memory"
        Me.mnuFile_ReloadMemory.Visible = False
        '
        'mnuFile_ResetAll
        '
        Me.mnuFile_ResetAll.Name = "mnuFile_ResetAll"
        Me.mnuFile_ResetAll.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_ResetAll.Text = "Reset"
        '
        'mnuFile_Sep1
        '
        Me.mnuFile_Sep1.Name = "mnuFile_Sep1"
        Me.mnuFile_Sep1.Size = New System.Drawing.Size(227, 6)
        '
        'mnuFile_Exit
        '
        Me.mnuFile_Exit.Name = "mnuFile_Exit"
        Me.mnuFile_Exit.Size = New System.Drawing.Size(230, 22)
        Me.mnuFile_Exit.Text = "E&xit"
        '
        'mnuMast
        '
        Me.mnuMast.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMast_LDFileImport, Me.mnuMast_SPANImport_NSEFNO, Me.mnuMast_SPANImport_NSECurr, Me.mnuMast_SPANImport_MCXComm, Me.mnuMast_SPANImport_MCXCurr, Me.mnuMast_SPANImport_NCDEX, Me.mnuMast_SPANImport_BSEFNO, Me.mnuMast_SPANImport_BSECurr, Me.mnuMast_SPANImport_MCXSXFNO, Me.mnuMast_SPANImportDGCX, Me.mnuMast_SPANImport_NSECOMM, Me.mnuMast_SPANImport_BSECOMM, Me.mnuMast_Sep1, Me.mnuMast_AdDelModClBnk, Me.mnuMast_NBMapping, Me.mnuMast_ScripMaster, Me.mnuMast_AutoDownload, Me.mnuMast_SpanImports, Me.mnuMast_DGCXLiveRate, Me.mnuMast_IPSTALiveRate})
        Me.mnuMast.Name = "mnuMast"
        Me.mnuMast.Size = New System.Drawing.Size(60, 20)
        Me.mnuMast.Text = "&Masters"
        '
        'mnuMast_LDFileImport
        '
        Me.mnuMast_LDFileImport.Name = "mnuMast_LDFileImport"
        Me.mnuMast_LDFileImport.Size = New System.Drawing.Size(217, 22)
        Me.mnuMast_LDFileImport.Text = "LDFile Import"
        Me.mnuMast_LDFileImport.Visible = False
        '
        'mnuMast_SPANImport_NSEFNO
        '
        Me.mnuMast_SPANImport_NSEFNO.Name = "mnuMast_SPANImport_NSEFNO"
        Me.mnuMast_SPANImport_NSEFNO.Size = New System.Drawing.Size(217, 22)
        Me.mnuMast_SPANImport_NSEFNO.Text = "NSE FNO &SPAN Import"
        '
        'mnuMast_SPANImport_NSECurr
        '
        Me.mnuMast_SPANImport_NSECurr.Name = "mnuMast_SPANImport_NSECurr"
        Me.mnuMast_SPANImport_NSECurr.Size = New System.Drawing.Size(217, 22)
        Me.mnuMast_SPANImport_NSECurr.Text = "NSE-SX SPAN Import"
        '
        'mnuMast_SPANImport_MCXComm
        '
        Me.mnuMast_SPANImport_MCXComm.Name = "mnuMast_SPANImport_MCXComm"
        Me.mnuMast_SPANImport_MCXComm.Size = New System.Drawing.Size(217, 22)
        Me.mnuMast_SPANImport_MCXComm.Text = "MCX SPAN Import"
        '
        'mnuMast_SPANImport_MCXCurr
        '
        Me.mnuMast_SPANImport_MCXCurr.Name = "mnuMast_SPANImport_MCXCurr"
        Me.mnuMast_SPANImport_MCXCurr.Size = New System.Drawing.Size(217, 22)
        Me.mnuMast_SPANImport_MCXCurr.Text = "MCX-SX SPAN Import"
        '
        'mnuMast_SPANImport_NCDEX
        '
        Me.mnuMast_SPANImport_NCDEX.Name = "mnuMast_SPANImport_NCDEX"
        Me.mnuMast_SPANImport_NCDEX.Size = New System.Drawing.Size(217, 22)
        Me.mnuMast_SPANImport_NCDEX.Text = "NCDEX SPAN Import"
        '
        'mnuMast_SPANImport_BSEFNO
        '
        Me.mnuMast_SPANImport_BSEFNO.Name = "mnuMast_SPANImport_BSEFNO"
        Me.mnuMast_SPANImport_BSEFNO.Size = New System.Drawing.Size(217, 22)
        Me.mnuMast_SPANImport_BSEFNO.Text = "BSE FNO SPAN Import"
        '
        'mnuMast_SPANImport_BSECurr
        '
        Me.mnuMast_SPANImport_BSECurr.Name = "mnuMast_SPANImport_BSECurr"
        Me.mnuMast_SPANImport_BSECurr.Size = New System.Drawing.Size(217, 22)
        Me.mnuMast_SPANImport_BSECurr.Text = "BSE-SX SPAN Import"
        '
        'mnuMast_SPANImport_MCXSXFNO
        '
        Me.mnuMast_SPANImport_MCXSXFNO.Name = "mnuMast_SPANImport_MCXSXFNO"
        Me.mnuMast_SPANImport_MCXSXFNO.Size = New System.Drawing.Size(217, 22)
        Me.mnuMast_SPANImport_MCXSXFNO.Text = "MCX-SX FNO SPAN Import"
        '
        'mnuMast_SPANImportDGCX
        '
        Me.mnuMast_SPANImportDGCX.Name = "mnuMast_SPANImportDGCX"
        Me.mnuMast_SPANImportDGCX.Size = New System.Drawing.Size(217, 22)
        Me.mnuMast_SPANImportDGCX.Text = "DGCX SPAN Import"
        '
        'mnuMast_SPANImport_NSECOMM
        '
        Me.mnuMast_SPANImport_NSECOMM.Name = "mnuMast_SPANImport_NSECOMM"
        Me.mnuMast_SPANImport_NSECOMM.Size = New System.Drawing.Size(217, 22)
        Me.mnuMast_SPANImport_NSECOMM.Text = "NSE COMM SPAN Import"
        '
        'mnuMast_SPANImport_BSECOMM
        '
        Me.mnuMast_SPANImport_BSECOMM.Name = "mnuMast_SPANImport_BSECOMM"
        Me.mnuMast_SPANImport_BSECOMM.Size = New System.Drawing.Size(217, 22)
        Me.mnuMast_SPANImport_BSECOMM.Text = "BSE COMM SPAN Import"
        '
        'mnuMast_Sep1
        '
        Me.mnuMast_Sep1.Name = "mnuMast_Sep1"
        Me.mnuMast_Sep1.Size = New System.Drawing.Size(214, 6)
        '
        'mnuMast_AdDelModClBnk
        '
        Me.mnuMast_AdDelModClBnk.Name = "mnuMast_AdDelModClBnk"
        Me.mnuMast_AdDelModClBnk.Size = New System.Drawing.Size(217, 22)
        Me.mnuMast_AdDelModClBnk.Text = "Client bank Master"
        Me.mnuMast_AdDelModClBnk.Visible = False
        '
        'mnuMast_NBMapping
        '
        Me.mnuMast_NBMapping.Name = "mnuMast_NBMapping"
        Me.mnuMast_NBMapping.Size = New System.Drawing.Size(217, 22)
        Me.mnuMast_NBMapping.Text = "NSE BSE Mapping"
        '
        'mnuMast_ScripMaster
        '
        Me.mnuMast_ScripMaster.Name = "mnuMast_ScripMaster"
        Me.mnuMast_ScripMaster.Size = New System.Drawing.Size(217, 22)
        Me.mnuMast_ScripMaster.Text = "All Scrip Master"
        '
        'mnuMast_AutoDownload
        '
        Me.mnuMast_AutoDownload.Name = "mnuMast_AutoDownload"
        Me.mnuMast_AutoDownload.Size = New System.Drawing.Size(217, 22)
        Me.mnuMast_AutoDownload.Text = "Auto Download"
        '
        'mnuMast_SpanImports
        '
        Me.mnuMast_SpanImports.Name = "mnuMast_SpanImports"
        Me.mnuMast_SpanImports.Size = New System.Drawing.Size(217, 22)
        Me.mnuMast_SpanImports.Text = "Span Imports"
        '
        'mnuMast_DGCXLiveRate
        '
        Me.mnuMast_DGCXLiveRate.Name = "mnuMast_DGCXLiveRate"
        Me.mnuMast_DGCXLiveRate.Size = New System.Drawing.Size(217, 22)
        Me.mnuMast_DGCXLiveRate.Text = "DGCX Live Rate"
        '
        'mnuMast_IPSTALiveRate
        '
        Me.mnuMast_IPSTALiveRate.Name = "mnuMast_IPSTALiveRate"
        Me.mnuMast_IPSTALiveRate.Size = New System.Drawing.Size(217, 22)
        Me.mnuMast_IPSTALiveRate.Text = "IPSTA Live Rate"
        '
        'mnuTrans
        '
        Me.mnuTrans.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTrans_TradesBC, Me.mnuTrans_TradesBF, Me.mnuTrans_TradesBX, Me.mnuTrans_TradesNC, Me.mnuTrans_TradesND, Me.mnuTrans_TradesNDProc, Me.mnuTrans_TradesCU, Me.mnuTrans_TradesDX, Me.mnuTrans_TradesMX, Me.mnuTrans_TradesTX, Me.mnuTrans_TradesICEX, Me.mnuTrans_TradesTS, Me.mnuTrans_TradesTNCME, Me.mnuTrans_TradesTN, Me.mnuTrans_TradesTD, Me.mnuTrans_OrderImports, Me.mnuTrans_OrderMCX, Me.mnuTrans_TradesDG, Me.mnuTrans_IPSTA, Me.mnuTrans_TradesSLBM, Me.mnuTrans_OrderODINBSE, Me.mnuTrans_TradesMCX, Me.mnuTrans_MCXOIAlert, Me.mnuTrans_MCXMarginAlert, Me.mnuTrans_NSECommTrades, Me.mnuTrans_BseCommTradesImport, Me.mnuTrans_Sep1, Me.mnuTrans_AllTrades, Me.mnuTrans_ReloadTrades, Me.mnuTrans_ReloadCategory})
        Me.mnuTrans.Name = "mnuTrans"
        Me.mnuTrans.Size = New System.Drawing.Size(81, 20)
        Me.mnuTrans.Text = "&Transaction"
        '
        'mnuTrans_TradesBC
        '
        Me.mnuTrans_TradesBC.Name = "mnuTrans_TradesBC"
        Me.mnuTrans_TradesBC.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_TradesBC.Text = "&BSE Cash Trades Import"
        '
        'mnuTrans_TradesBF
        '
        Me.mnuTrans_TradesBF.Name = "mnuTrans_TradesBF"
        Me.mnuTrans_TradesBF.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_TradesBF.Text = "BSE FNO Trades Import"
        '
        'mnuTrans_TradesBX
        '
        Me.mnuTrans_TradesBX.Name = "mnuTrans_TradesBX"
        Me.mnuTrans_TradesBX.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_TradesBX.Text = "BSE-SX Trades Import"
        '
        'mnuTrans_TradesNC
        '
        Me.mnuTrans_TradesNC.Name = "mnuTrans_TradesNC"
        Me.mnuTrans_TradesNC.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_TradesNC.Text = "&NSE Cash Trades Import"
        '
        'mnuTrans_TradesND
        '
        Me.mnuTrans_TradesND.Name = "mnuTrans_TradesND"
        Me.mnuTrans_TradesND.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_TradesND.Text = "NSE &FNO Trades Import"
        '
        'mnuTrans_TradesNDProc
        '
        Me.mnuTrans_TradesNDProc.Name = "mnuTrans_TradesNDProc"
        Me.mnuTrans_TradesNDProc.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_TradesNDProc.Text = "NSE FNO Pro Trades Import"
        '
        'mnuTrans_TradesCU
        '
        Me.mnuTrans_TradesCU.Name = "mnuTrans_TradesCU"
        Me.mnuTrans_TradesCU.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_TradesCU.Text = "NSE-SX Trades Import"
        '
        'mnuTrans_TradesDX
        '
        Me.mnuTrans_TradesDX.Name = "mnuTrans_TradesDX"
        Me.mnuTrans_TradesDX.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_TradesDX.Text = "NCDEX Trades Import"
        '
        'mnuTrans_TradesMX
        '
        Me.mnuTrans_TradesMX.Name = "mnuTrans_TradesMX"
        Me.mnuTrans_TradesMX.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_TradesMX.Text = "MCX Comm Trades Import"
        '
        'mnuTrans_TradesTX
        '
        Me.mnuTrans_TradesTX.Name = "mnuTrans_TradesTX"
        Me.mnuTrans_TradesTX.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_TradesTX.Text = "MCX-SX Trades Import"
        '
        'mnuTrans_TradesICEX
        '
        Me.mnuTrans_TradesICEX.Name = "mnuTrans_TradesICEX"
        Me.mnuTrans_TradesICEX.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_TradesICEX.Text = "ICEX Trades Import"
        '
        'mnuTrans_TradesTS
        '
        Me.mnuTrans_TradesTS.Name = "mnuTrans_TradesTS"
        Me.mnuTrans_TradesTS.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_TradesTS.Text = "NSEL Spot Trades Import"
        '
        'mnuTrans_TradesTNCME
        '
        Me.mnuTrans_TradesTNCME.Name = "mnuTrans_TradesTNCME"
        Me.mnuTrans_TradesTNCME.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_TradesTNCME.Text = "NCME Trades Import"
        '
        'mnuTrans_TradesTN
        '
        Me.mnuTrans_TradesTN.Name = "mnuTrans_TradesTN"
        Me.mnuTrans_TradesTN.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_TradesTN.Text = "MCX SX CASH Trades Import"
        '
        'mnuTrans_TradesTD
        '
        Me.mnuTrans_TradesTD.Name = "mnuTrans_TradesTD"
        Me.mnuTrans_TradesTD.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_TradesTD.Text = "MCX SX FNO Trades Import"
        '
        'mnuTrans_OrderImports
        '
        Me.mnuTrans_OrderImports.Name = "mnuTrans_OrderImports"
        Me.mnuTrans_OrderImports.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_OrderImports.Text = "FNO Order Imports"
        '
        'mnuTrans_OrderMCX
        '
        Me.mnuTrans_OrderMCX.Name = "mnuTrans_OrderMCX"
        Me.mnuTrans_OrderMCX.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_OrderMCX.Text = "MCX Order Imports"
        '
        'mnuTrans_TradesDG
        '
        Me.mnuTrans_TradesDG.Name = "mnuTrans_TradesDG"
        Me.mnuTrans_TradesDG.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_TradesDG.Text = "DGCX Trades Import"
        '
        'mnuTrans_IPSTA
        '
        Me.mnuTrans_IPSTA.Name = "mnuTrans_IPSTA"
        Me.mnuTrans_IPSTA.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_IPSTA.Text = "IPSTA Trades Import"
        '
        'mnuTrans_TradesSLBM
        '
        Me.mnuTrans_TradesSLBM.Name = "mnuTrans_TradesSLBM"
        Me.mnuTrans_TradesSLBM.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_TradesSLBM.Text = "SLBM Trades Import"
        '
        'mnuTrans_OrderODINBSE
        '
        Me.mnuTrans_OrderODINBSE.Name = "mnuTrans_OrderODINBSE"
        Me.mnuTrans_OrderODINBSE.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_OrderODINBSE.Text = "ODIN BSE Trades Import"
        '
        'mnuTrans_TradesMCX
        '
        Me.mnuTrans_TradesMCX.Name = "mnuTrans_TradesMCX"
        Me.mnuTrans_TradesMCX.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_TradesMCX.Text = "MCX GiveUp Trades Import"
        '
        'mnuTrans_MCXOIAlert
        '
        Me.mnuTrans_MCXOIAlert.Name = "mnuTrans_MCXOIAlert"
        Me.mnuTrans_MCXOIAlert.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_MCXOIAlert.Text = "MCX OI Alert"
        '
        'mnuTrans_MCXMarginAlert
        '
        Me.mnuTrans_MCXMarginAlert.Checked = True
        Me.mnuTrans_MCXMarginAlert.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuTrans_MCXMarginAlert.Name = "mnuTrans_MCXMarginAlert"
        Me.mnuTrans_MCXMarginAlert.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_MCXMarginAlert.Text = "MCX Margin Alert"
        '
        'mnuTrans_NSECommTrades
        '
        Me.mnuTrans_NSECommTrades.Name = "mnuTrans_NSECommTrades"
        Me.mnuTrans_NSECommTrades.ShowShortcutKeys = False
        Me.mnuTrans_NSECommTrades.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_NSECommTrades.Text = "NSE Commodity Trades Import"
        '
        'mnuTrans_BseCommTradesImport
        '
        Me.mnuTrans_BseCommTradesImport.Name = "mnuTrans_BseCommTradesImport"
        Me.mnuTrans_BseCommTradesImport.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_BseCommTradesImport.Text = "BSE Commodity Trades Import"
        '
        'mnuTrans_Sep1
        '
        Me.mnuTrans_Sep1.Name = "mnuTrans_Sep1"
        Me.mnuTrans_Sep1.Size = New System.Drawing.Size(234, 6)
        '
        'mnuTrans_AllTrades
        '
        Me.mnuTrans_AllTrades.Name = "mnuTrans_AllTrades"
        Me.mnuTrans_AllTrades.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_AllTrades.Text = "All Trades"
        '
        'mnuTrans_ReloadTrades
        '
        Me.mnuTrans_ReloadTrades.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTrans_ReloadTrades_BseCash, Me.mnuTrans_ReloadTrades_BseFNO, Me.mnuTrans_ReloadTrades_BSECurrency, Me.mnuTrans_ReloadTrades_NseCash, Me.mnuTrans_ReloadTrades_NseFNO, Me.mnuTrans_ReloadTrades_NseCurrency, Me.mnuTrans_ReloadTrades_MCX, Me.mnuTrans_ReloadTrades_NCDEX, Me.mnuTrans_ReloadTrades_MCXCurrency, Me.mnuTrans_ReloadTrades_ICEX, Me.mnuTrans_ReloadTrades_OrderImports, Me.mnuTrans_ReloadTrades_MCXOrderImports, Me.mnuTrans_ReloadTradesMCX, Me.mnuTrans_ReloadTrades_NSELSpot, Me.mnuTrans_ReloadTrades_DGCXTrades, Me.mnuTrans_ReloadTrades_NCME, Me.mnuTrans_ReloadTrades_ODINBSEImports, Me.mnuTrans_ReloadTrades_MCXSXCash, Me.mnuTrans_ReloadTrades_MCXSXFNO, Me.mnuTrans_ReloadTrades_IPSTA, Me.mnuTrans_ReloadTrades_SLBM, Me.mnuTrans_ReloadTrades_MCXOIAlerts, Me.mnuTrans_ReloadTrades_MCXMarginAlerts, Me.mnuTrans_ReloadTrades_NseCommTrades, Me.mnuTrans_ReloadTrades_BseCommTrades})
        Me.mnuTrans_ReloadTrades.Name = "mnuTrans_ReloadTrades"
        Me.mnuTrans_ReloadTrades.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_ReloadTrades.Text = "&Reload Trades"
        '
        'mnuTrans_ReloadTrades_BseCash
        '
        Me.mnuTrans_ReloadTrades_BseCash.Name = "mnuTrans_ReloadTrades_BseCash"
        Me.mnuTrans_ReloadTrades_BseCash.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_BseCash.Text = "B&SE Cash Trades"
        '
        'mnuTrans_ReloadTrades_BseFNO
        '
        Me.mnuTrans_ReloadTrades_BseFNO.Name = "mnuTrans_ReloadTrades_BseFNO"
        Me.mnuTrans_ReloadTrades_BseFNO.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_BseFNO.Text = "BSE FNO Trades"
        '
        'mnuTrans_ReloadTrades_BSECurrency
        '
        Me.mnuTrans_ReloadTrades_BSECurrency.Name = "mnuTrans_ReloadTrades_BSECurrency"
        Me.mnuTrans_ReloadTrades_BSECurrency.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_BSECurrency.Text = "BSE-SX Trades"
        '
        'mnuTrans_ReloadTrades_NseCash
        '
        Me.mnuTrans_ReloadTrades_NseCash.Name = "mnuTrans_ReloadTrades_NseCash"
        Me.mnuTrans_ReloadTrades_NseCash.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_NseCash.Text = "NSE Cash T&rades"
        '
        'mnuTrans_ReloadTrades_NseFNO
        '
        Me.mnuTrans_ReloadTrades_NseFNO.Name = "mnuTrans_ReloadTrades_NseFNO"
        Me.mnuTrans_ReloadTrades_NseFNO.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_NseFNO.Text = "NSE FN&O Trades"
        '
        'mnuTrans_ReloadTrades_NseCurrency
        '
        Me.mnuTrans_ReloadTrades_NseCurrency.Name = "mnuTrans_ReloadTrades_NseCurrency"
        Me.mnuTrans_ReloadTrades_NseCurrency.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_NseCurrency.Text = "NSE-SX Trades"
        '
        'mnuTrans_ReloadTrades_MCX
        '
        Me.mnuTrans_ReloadTrades_MCX.Name = "mnuTrans_ReloadTrades_MCX"
        Me.mnuTrans_ReloadTrades_MCX.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_MCX.Text = "MCX Comm Trades"
        '
        'mnuTrans_ReloadTrades_NCDEX
        '
        Me.mnuTrans_ReloadTrades_NCDEX.Name = "mnuTrans_ReloadTrades_NCDEX"
        Me.mnuTrans_ReloadTrades_NCDEX.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_NCDEX.Text = "NCDEX Trades"
        '
        'mnuTrans_ReloadTrades_MCXCurrency
        '
        Me.mnuTrans_ReloadTrades_MCXCurrency.Name = "mnuTrans_ReloadTrades_MCXCurrency"
        Me.mnuTrans_ReloadTrades_MCXCurrency.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_MCXCurrency.Text = "MCX-SX Trades"
        '
        'mnuTrans_ReloadTrades_ICEX
        '
        Me.mnuTrans_ReloadTrades_ICEX.Name = "mnuTrans_ReloadTrades_ICEX"
        Me.mnuTrans_ReloadTrades_ICEX.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_ICEX.Text = "ICEX Trades"
        '
        'mnuTrans_ReloadTrades_OrderImports
        '
        Me.mnuTrans_ReloadTrades_OrderImports.Name = "mnuTrans_ReloadTrades_OrderImports"
        Me.mnuTrans_ReloadTrades_OrderImports.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_OrderImports.Text = "FNO Order Imports"
        '
        'mnuTrans_ReloadTrades_MCXOrderImports
        '
        Me.mnuTrans_ReloadTrades_MCXOrderImports.Name = "mnuTrans_ReloadTrades_MCXOrderImports"
        Me.mnuTrans_ReloadTrades_MCXOrderImports.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_MCXOrderImports.Text = "MCX Order Imports"
        '
        'mnuTrans_ReloadTradesMCX
        '
        Me.mnuTrans_ReloadTradesMCX.Name = "mnuTrans_ReloadTradesMCX"
        Me.mnuTrans_ReloadTradesMCX.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTradesMCX.Text = "MCX GiveUp Trades"
        '
        'mnuTrans_ReloadTrades_NSELSpot
        '
        Me.mnuTrans_ReloadTrades_NSELSpot.Name = "mnuTrans_ReloadTrades_NSELSpot"
        Me.mnuTrans_ReloadTrades_NSELSpot.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_NSELSpot.Text = "NSEL Spot Trades"
        '
        'mnuTrans_ReloadTrades_DGCXTrades
        '
        Me.mnuTrans_ReloadTrades_DGCXTrades.Name = "mnuTrans_ReloadTrades_DGCXTrades"
        Me.mnuTrans_ReloadTrades_DGCXTrades.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_DGCXTrades.Text = "DGCX Trades"
        '
        'mnuTrans_ReloadTrades_NCME
        '
        Me.mnuTrans_ReloadTrades_NCME.Name = "mnuTrans_ReloadTrades_NCME"
        Me.mnuTrans_ReloadTrades_NCME.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_NCME.Text = "NCME Trades"
        '
        'mnuTrans_ReloadTrades_ODINBSEImports
        '
        Me.mnuTrans_ReloadTrades_ODINBSEImports.Name = "mnuTrans_ReloadTrades_ODINBSEImports"
        Me.mnuTrans_ReloadTrades_ODINBSEImports.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_ODINBSEImports.Text = "ODIN BSE Trades"
        '
        'mnuTrans_ReloadTrades_MCXSXCash
        '
        Me.mnuTrans_ReloadTrades_MCXSXCash.Name = "mnuTrans_ReloadTrades_MCXSXCash"
        Me.mnuTrans_ReloadTrades_MCXSXCash.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_MCXSXCash.Text = "MCX-SX CASH"
        '
        'mnuTrans_ReloadTrades_MCXSXFNO
        '
        Me.mnuTrans_ReloadTrades_MCXSXFNO.Name = "mnuTrans_ReloadTrades_MCXSXFNO"
        Me.mnuTrans_ReloadTrades_MCXSXFNO.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_MCXSXFNO.Text = "MCX-SX FNO"
        '
        'mnuTrans_ReloadTrades_IPSTA
        '
        Me.mnuTrans_ReloadTrades_IPSTA.Name = "mnuTrans_ReloadTrades_IPSTA"
        Me.mnuTrans_ReloadTrades_IPSTA.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_IPSTA.Text = "IPSTA Trades"
        '
        'mnuTrans_ReloadTrades_SLBM
        '
        Me.mnuTrans_ReloadTrades_SLBM.Name = "mnuTrans_ReloadTrades_SLBM"
        Me.mnuTrans_ReloadTrades_SLBM.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_SLBM.Text = " SLBM Trades"
        '
        'mnuTrans_ReloadTrades_MCXOIAlerts
        '
        Me.mnuTrans_ReloadTrades_MCXOIAlerts.Name = "mnuTrans_ReloadTrades_MCXOIAlerts"
        Me.mnuTrans_ReloadTrades_MCXOIAlerts.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_MCXOIAlerts.Text = "MCX OI Alerts"
        '
        'mnuTrans_ReloadTrades_MCXMarginAlerts
        '
        Me.mnuTrans_ReloadTrades_MCXMarginAlerts.Name = "mnuTrans_ReloadTrades_MCXMarginAlerts"
        Me.mnuTrans_ReloadTrades_MCXMarginAlerts.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_MCXMarginAlerts.Text = "MCX Margin Alerts"
        '
        'mnuTrans_ReloadTrades_NseCommTrades
        '
        Me.mnuTrans_ReloadTrades_NseCommTrades.Name = "mnuTrans_ReloadTrades_NseCommTrades"
        Me.mnuTrans_ReloadTrades_NseCommTrades.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_NseCommTrades.Text = "NSE Commodity Trades"
        '
        'mnuTrans_ReloadTrades_BseCommTrades
        '
        Me.mnuTrans_ReloadTrades_BseCommTrades.Name = "mnuTrans_ReloadTrades_BseCommTrades"
        Me.mnuTrans_ReloadTrades_BseCommTrades.Size = New System.Drawing.Size(200, 22)
        Me.mnuTrans_ReloadTrades_BseCommTrades.Text = "BSE Commodity Trades"
        '
        'mnuTrans_ReloadCategory
        '
        Me.mnuTrans_ReloadCategory.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTrans_ReloadCategory_ACatReload, Me.mnuTrans_ReloadCategory_ZCatReload})
        Me.mnuTrans_ReloadCategory.Name = "mnuTrans_ReloadCategory"
        Me.mnuTrans_ReloadCategory.Size = New System.Drawing.Size(237, 22)
        Me.mnuTrans_ReloadCategory.Text = "Reload Category"
        Me.mnuTrans_ReloadCategory.Visible = False
        '
        'mnuTrans_ReloadCategory_ACatReload
        '
        Me.mnuTrans_ReloadCategory_ACatReload.Name = "mnuTrans_ReloadCategory_ACatReload"
        Me.mnuTrans_ReloadCategory_ACatReload.Size = New System.Drawing.Size(133, 22)
        Me.mnuTrans_ReloadCategory_ACatReload.Text = "A Category"
        '
        'mnuTrans_ReloadCategory_ZCatReload
        '
        Me.mnuTrans_ReloadCategory_ZCatReload.Name = "mnuTrans_ReloadCategory_ZCatReload"
        Me.mnuTrans_ReloadCategory_ZCatReload.Size = New System.Drawing.Size(133, 22)
        Me.mnuTrans_ReloadCategory_ZCatReload.Text = "Z Category"
        '
        'mnuReports
        '
        Me.mnuReports.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRep_DispData, Me.mnuRep_QuerySol, Me.mnuRep_MappedEntityID, Me.mnuRep_SearchData, Me.mnuRep_ExportData})
        Me.mnuReports.Name = "mnuReports"
        Me.mnuReports.Size = New System.Drawing.Size(59, 20)
        Me.mnuReports.Text = "&Reports"
        '
        'mnuRep_DispData
        '
        Me.mnuRep_DispData.Name = "mnuRep_DispData"
        Me.mnuRep_DispData.Size = New System.Drawing.Size(162, 22)
        Me.mnuRep_DispData.Text = "&Display Data"
        '
        'mnuRep_QuerySol
        '
        Me.mnuRep_QuerySol.Name = "mnuRep_QuerySol"
        Me.mnuRep_QuerySol.Size = New System.Drawing.Size(162, 22)
        Me.mnuRep_QuerySol.Text = "Query Solution"
        '
        'mnuRep_MappedEntityID
        '
        Me.mnuRep_MappedEntityID.Name = "mnuRep_MappedEntityID"
        Me.mnuRep_MappedEntityID.Size = New System.Drawing.Size(162, 22)
        Me.mnuRep_MappedEntityID.Text = "Mapped EntityID"
        '
        'mnuRep_SearchData
        '
        Me.mnuRep_SearchData.Name = "mnuRep_SearchData"
        Me.mnuRep_SearchData.Size = New System.Drawing.Size(162, 22)
        Me.mnuRep_SearchData.Text = "Search Data"
        '
        'mnuRep_ExportData
        '
        Me.mnuRep_ExportData.Name = "mnuRep_ExportData"
        Me.mnuRep_ExportData.Size = New System.Drawing.Size(162, 22)
        Me.mnuRep_ExportData.Text = "Export Data"
        '
        'mnuMaalPhodo
        '
        Me.mnuMaalPhodo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMaalPhodo_Online, Me.mnuMaalPhodo_Offline, Me.mnuMaalPhodo_sep1, Me.mnuMaalPhodo_CreateMaalFodoFile, Me.mnuMaalPhodo_EvlaLia, Me.mnuMaalPhodo_Normal, Me.mnuMaalPhodo_DPMovement})
        Me.mnuMaalPhodo.Name = "mnuMaalPhodo"
        Me.mnuMaalPhodo.Size = New System.Drawing.Size(83, 20)
        Me.mnuMaalPhodo.Text = "Maal &Phodo"
        '
        'mnuMaalPhodo_Online
        '
        Me.mnuMaalPhodo_Online.Name = "mnuMaalPhodo_Online"
        Me.mnuMaalPhodo_Online.Size = New System.Drawing.Size(185, 22)
        Me.mnuMaalPhodo_Online.Text = "&Online Clients"
        '
        'mnuMaalPhodo_Offline
        '
        Me.mnuMaalPhodo_Offline.Name = "mnuMaalPhodo_Offline"
        Me.mnuMaalPhodo_Offline.Size = New System.Drawing.Size(185, 22)
        Me.mnuMaalPhodo_Offline.Text = "O&ffline Clients"
        '
        'mnuMaalPhodo_sep1
        '
        Me.mnuMaalPhodo_sep1.Name = "mnuMaalPhodo_sep1"
        Me.mnuMaalPhodo_sep1.Size = New System.Drawing.Size(182, 6)
        Me.mnuMaalPhodo_sep1.Visible = False
        '
        'mnuMaalPhodo_CreateMaalFodoFile
        '
        Me.mnuMaalPhodo_CreateMaalFodoFile.Name = "mnuMaalPhodo_CreateMaalFodoFile"
        Me.mnuMaalPhodo_CreateMaalFodoFile.Size = New System.Drawing.Size(185, 22)
        Me.mnuMaalPhodo_CreateMaalFodoFile.Text = "Create MaalFodo File"
        '
        'mnuMaalPhodo_EvlaLia
        '
        Me.mnuMaalPhodo_EvlaLia.Name = "mnuMaalPhodo_EvlaLia"
        Me.mnuMaalPhodo_EvlaLia.Size = New System.Drawing.Size(185, 22)
        Me.mnuMaalPhodo_EvlaLia.Text = "Valtavo MaalFodo"
        '
        'mnuMaalPhodo_Normal
        '
        Me.mnuMaalPhodo_Normal.Name = "mnuMaalPhodo_Normal"
        Me.mnuMaalPhodo_Normal.Size = New System.Drawing.Size(185, 22)
        Me.mnuMaalPhodo_Normal.Text = "Maal Phodo Normal"
        '
        'mnuMaalPhodo_DPMovement
        '
        Me.mnuMaalPhodo_DPMovement.Name = "mnuMaalPhodo_DPMovement"
        Me.mnuMaalPhodo_DPMovement.Size = New System.Drawing.Size(185, 22)
        Me.mnuMaalPhodo_DPMovement.Text = "DP Movement"
        '
        'mnuDER
        '
        Me.mnuDER.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDER_FileDlyImport, Me.mnuDER_ImportFiles, Me.mnuDER_Sep1, Me.mnuDER_GenerateFiles, Me.mnuDER_Sep2, Me.mnuDER_MgnPro, Me.mnuDER_MgnRep, Me.mnuDER_ZeroBalProcess})
        Me.mnuDER.Name = "mnuDER"
        Me.mnuDER.Size = New System.Drawing.Size(89, 20)
        Me.mnuDER.Text = "&Day End RMS"
        '
        'mnuDER_FileDlyImport
        '
        Me.mnuDER_FileDlyImport.Name = "mnuDER_FileDlyImport"
        Me.mnuDER_FileDlyImport.Size = New System.Drawing.Size(201, 22)
        Me.mnuDER_FileDlyImport.Text = "Daily Import"
        '
        'mnuDER_ImportFiles
        '
        Me.mnuDER_ImportFiles.Name = "mnuDER_ImportFiles"
        Me.mnuDER_ImportFiles.Size = New System.Drawing.Size(201, 22)
        Me.mnuDER_ImportFiles.Text = "&Import Files"
        '
        'mnuDER_Sep1
        '
        Me.mnuDER_Sep1.Name = "mnuDER_Sep1"
        Me.mnuDER_Sep1.Size = New System.Drawing.Size(198, 6)
        '
        'mnuDER_GenerateFiles
        '
        Me.mnuDER_GenerateFiles.Name = "mnuDER_GenerateFiles"
        Me.mnuDER_GenerateFiles.Size = New System.Drawing.Size(201, 22)
        Me.mnuDER_GenerateFiles.Text = "Generate Files"
        '
        'mnuDER_Sep2
        '
        Me.mnuDER_Sep2.Name = "mnuDER_Sep2"
        Me.mnuDER_Sep2.Size = New System.Drawing.Size(198, 6)
        Me.mnuDER_Sep2.Visible = False
        '
        'mnuDER_MgnPro
        '
        Me.mnuDER_MgnPro.Name = "mnuDER_MgnPro"
        Me.mnuDER_MgnPro.Size = New System.Drawing.Size(201, 22)
        Me.mnuDER_MgnPro.Text = "Day &End Margin Process"
        '
        'mnuDER_MgnRep
        '
        Me.mnuDER_MgnRep.Name = "mnuDER_MgnRep"
        Me.mnuDER_MgnRep.Size = New System.Drawing.Size(201, 22)
        Me.mnuDER_MgnRep.Text = "Day End Margin &Report"
        '
        'mnuDER_ZeroBalProcess
        '
        Me.mnuDER_ZeroBalProcess.Name = "mnuDER_ZeroBalProcess"
        Me.mnuDER_ZeroBalProcess.Size = New System.Drawing.Size(201, 22)
        Me.mnuDER_ZeroBalProcess.Text = "Zero Balance Process"
        '
        'mnuSalesMIS
        '
        Me.mnuSalesMIS.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSalesMIS_Import})
        Me.mnuSalesMIS.Name = "mnuSalesMIS"
        Me.mnuSalesMIS.Size = New System.Drawing.Size(74, 20)
        Me.mnuSalesMIS.Text = "SALES MIS"
        '
        'mnuSalesMIS_Import
        '
        Me.mnuSalesMIS_Import.Name = "mnuSalesMIS_Import"
        Me.mnuSalesMIS_Import.Size = New System.Drawing.Size(136, 22)
        Me.mnuSalesMIS_Import.Text = "Import Files"
        '
        'mnufileexport
        '
        Me.mnufileexport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileEXport_McxTrade, Me.mnuFileExport_ReCreateFile})
        Me.mnufileexport.Name = "mnufileexport"
        Me.mnufileexport.Size = New System.Drawing.Size(73, 20)
        Me.mnufileexport.Text = "File Export"
        '
        'mnuFileEXport_McxTrade
        '
        Me.mnuFileEXport_McxTrade.Name = "mnuFileEXport_McxTrade"
        Me.mnuFileEXport_McxTrade.Size = New System.Drawing.Size(186, 22)
        Me.mnuFileEXport_McxTrade.Text = "Mcx Trade File Export"
        '
        'mnuFileExport_ReCreateFile
        '
        Me.mnuFileExport_ReCreateFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileExport_ReCreateFile_MCXTRADE})
        Me.mnuFileExport_ReCreateFile.Name = "mnuFileExport_ReCreateFile"
        Me.mnuFileExport_ReCreateFile.Size = New System.Drawing.Size(186, 22)
        Me.mnuFileExport_ReCreateFile.Text = "ReCreate File"
        '
        'mnuFileExport_ReCreateFile_MCXTRADE
        '
        Me.mnuFileExport_ReCreateFile_MCXTRADE.Name = "mnuFileExport_ReCreateFile_MCXTRADE"
        Me.mnuFileExport_ReCreateFile_MCXTRADE.Size = New System.Drawing.Size(186, 22)
        Me.mnuFileExport_ReCreateFile_MCXTRADE.Text = "Mcx Trade File Export"
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTools_Pref, Me.mnuTools_BaseCapital, Me.mnuTools_CorporateAction, Me.mnuTools_RBIRefRate, Me.mnuTools_Sep1, Me.mnuTools_RMMaster, Me.mnuTools_SalesMIS_KitSeries, Me.mnuTools_Sep2, Me.mnuTools_UpdateClient, Me.mnuTools_SendMsgAll, Me.mnuTools_DetailTableupdate, Me.mnuTools_FileUploadStatus, Me.mnuTools_AdminUtils, Me.mnuTools_LogoutUser, Me.mnuTools_RegisterLicence, Me.mnuTools_Settings, Me.mnuautodownloadnseirf, Me.mnuTools_AutoUploadSPAN_NSEFNO, Me.mnuTools_AutoUploadSPAN_NSECURR, Me.mnuTools_AutoUploadSPAN_MCXCURR, Me.mnuTools_AutoUploadSPAN_MCX_COMM, Me.mnuTools_AutoUploadSPAN_NCDEX, Me.mnuTools_AutoUploadSPAN_NSECOMM, Me.mnuTools_AutoUploadSPAN_BSECOMM, Me.mnuTools_AutoUploadSPAN_BSECURR, Me.mnuTools_UpdSym, Me.mnuTools_ZoneRemarks, Me.mnuTools_OnlineSMSFileGeneration, Me.mnuTools_BaseCapitalUpdation, Me.mnuTools_CDEquiFundTrfDay, Me.mnuTools_AutoSaveUpdate, Me.mnuTools_FOSettlement, Me.mnuTools_PledgeSettings, Me.mnuTools_PledgeSettings2, Me.mnuTools_RelSettings, Me.mnuBulkPortfolio})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(48, 20)
        Me.mnuTools.Text = "T&ools"
        '
        'mnuTools_Pref
        '
        Me.mnuTools_Pref.Name = "mnuTools_Pref"
        Me.mnuTools_Pref.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_Pref.Text = "&Preferences"
        Me.mnuTools_Pref.Visible = False
        '
        'mnuTools_BaseCapital
        '
        Me.mnuTools_BaseCapital.Name = "mnuTools_BaseCapital"
        Me.mnuTools_BaseCapital.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_BaseCapital.Text = "Base Capital"
        '
        'mnuTools_CorporateAction
        '
        Me.mnuTools_CorporateAction.Name = "mnuTools_CorporateAction"
        Me.mnuTools_CorporateAction.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_CorporateAction.Text = "Corporate Action"
        '
        'mnuTools_RBIRefRate
        '
        Me.mnuTools_RBIRefRate.Name = "mnuTools_RBIRefRate"
        Me.mnuTools_RBIRefRate.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_RBIRefRate.Text = "RBI Ref Rate Update"
        '
        'mnuTools_Sep1
        '
        Me.mnuTools_Sep1.Name = "mnuTools_Sep1"
        Me.mnuTools_Sep1.Size = New System.Drawing.Size(308, 6)
        '
        'mnuTools_RMMaster
        '
        Me.mnuTools_RMMaster.Name = "mnuTools_RMMaster"
        Me.mnuTools_RMMaster.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_RMMaster.Text = "Sales MIS - RM Master Kit"
        '
        'mnuTools_SalesMIS_KitSeries
        '
        Me.mnuTools_SalesMIS_KitSeries.Name = "mnuTools_SalesMIS_KitSeries"
        Me.mnuTools_SalesMIS_KitSeries.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_SalesMIS_KitSeries.Text = "Sales MIS - Kit Series"
        '
        'mnuTools_Sep2
        '
        Me.mnuTools_Sep2.Name = "mnuTools_Sep2"
        Me.mnuTools_Sep2.Size = New System.Drawing.Size(308, 6)
        '
        'mnuTools_UpdateClient
        '
        Me.mnuTools_UpdateClient.Name = "mnuTools_UpdateClient"
        Me.mnuTools_UpdateClient.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_UpdateClient.Text = "Update Client"
        '
        'mnuTools_SendMsgAll
        '
        Me.mnuTools_SendMsgAll.Name = "mnuTools_SendMsgAll"
        Me.mnuTools_SendMsgAll.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_SendMsgAll.Text = "&Send Msg To All Clients"
        '
        'mnuTools_DetailTableupdate
        '
        Me.mnuTools_DetailTableupdate.Name = "mnuTools_DetailTableupdate"
        Me.mnuTools_DetailTableupdate.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_DetailTableupdate.Text = "Detalils Table Update"
        '
        'mnuTools_FileUploadStatus
        '
        Me.mnuTools_FileUploadStatus.Name = "mnuTools_FileUploadStatus"
        Me.mnuTools_FileUploadStatus.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_FileUploadStatus.Text = "File Upload Status"
        '
        'mnuTools_AdminUtils
        '
        Me.mnuTools_AdminUtils.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTools_AdminUtils_RefreshDatabaseConnection, Me.mnuTools_AdminUtil_RefreshMenus, Me.mnuTools_AdminUtils_DeleteKit})
        Me.mnuTools_AdminUtils.Name = "mnuTools_AdminUtils"
        Me.mnuTools_AdminUtils.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_AdminUtils.Text = "Admin Utils"
        '
        'mnuTools_AdminUtils_RefreshDatabaseConnection
        '
        Me.mnuTools_AdminUtils_RefreshDatabaseConnection.Name = "mnuTools_AdminUtils_RefreshDatabaseConnection"
        Me.mnuTools_AdminUtils_RefreshDatabaseConnection.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.mnuTools_AdminUtils_RefreshDatabaseConnection.Size = New System.Drawing.Size(271, 22)
        Me.mnuTools_AdminUtils_RefreshDatabaseConnection.Text = "Refresh Database Connection"
        '
        'mnuTools_AdminUtil_RefreshMenus
        '
        Me.mnuTools_AdminUtil_RefreshMenus.Name = "mnuTools_AdminUtil_RefreshMenus"
        Me.mnuTools_AdminUtil_RefreshMenus.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.mnuTools_AdminUtil_RefreshMenus.Size = New System.Drawing.Size(271, 22)
        Me.mnuTools_AdminUtil_RefreshMenus.Text = "Refresh Menus"
        '
        'mnuTools_AdminUtils_DeleteKit
        '
        Me.mnuTools_AdminUtils_DeleteKit.Name = "mnuTools_AdminUtils_DeleteKit"
        Me.mnuTools_AdminUtils_DeleteKit.Size = New System.Drawing.Size(271, 22)
        Me.mnuTools_AdminUtils_DeleteKit.Text = "Delete Kit"
        '
        'mnuTools_LogoutUser
        '
        Me.mnuTools_LogoutUser.Name = "mnuTools_LogoutUser"
        Me.mnuTools_LogoutUser.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_LogoutUser.Text = "Logout User"
        '
        'mnuTools_RegisterLicence
        '
        Me.mnuTools_RegisterLicence.Name = "mnuTools_RegisterLicence"
        Me.mnuTools_RegisterLicence.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_RegisterLicence.Text = "Register Licence"
        '
        'mnuTools_Settings
        '
        Me.mnuTools_Settings.Name = "mnuTools_Settings"
        Me.mnuTools_Settings.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_Settings.Text = "Settings"
        '
        'mnuautodownloadnseirf
        '
        Me.mnuautodownloadnseirf.Name = "mnuautodownloadnseirf"
        Me.mnuautodownloadnseirf.Size = New System.Drawing.Size(311, 22)
        Me.mnuautodownloadnseirf.Text = "Auto Download-Upload SPAN(NSE IRF)"
        '
        'mnuTools_AutoUploadSPAN_NSEFNO
        '
        Me.mnuTools_AutoUploadSPAN_NSEFNO.Name = "mnuTools_AutoUploadSPAN_NSEFNO"
        Me.mnuTools_AutoUploadSPAN_NSEFNO.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_AutoUploadSPAN_NSEFNO.Text = "Auto Download-Upload SPAN(NSE FNO)"
        '
        'mnuTools_AutoUploadSPAN_NSECURR
        '
        Me.mnuTools_AutoUploadSPAN_NSECURR.Name = "mnuTools_AutoUploadSPAN_NSECURR"
        Me.mnuTools_AutoUploadSPAN_NSECURR.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_AutoUploadSPAN_NSECURR.Text = "Auto Download-Upload SPAN(NSE-Curr)"
        '
        'mnuTools_AutoUploadSPAN_MCXCURR
        '
        Me.mnuTools_AutoUploadSPAN_MCXCURR.Name = "mnuTools_AutoUploadSPAN_MCXCURR"
        Me.mnuTools_AutoUploadSPAN_MCXCURR.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_AutoUploadSPAN_MCXCURR.Text = "Auto Download-Upload SPAN(MCX-Curr)"
        '
        'mnuTools_AutoUploadSPAN_MCX_COMM
        '
        Me.mnuTools_AutoUploadSPAN_MCX_COMM.Name = "mnuTools_AutoUploadSPAN_MCX_COMM"
        Me.mnuTools_AutoUploadSPAN_MCX_COMM.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_AutoUploadSPAN_MCX_COMM.Text = "Auto Download-Upload SPAN(MCX-COMM)"
        '
        'mnuTools_AutoUploadSPAN_NCDEX
        '
        Me.mnuTools_AutoUploadSPAN_NCDEX.Name = "mnuTools_AutoUploadSPAN_NCDEX"
        Me.mnuTools_AutoUploadSPAN_NCDEX.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_AutoUploadSPAN_NCDEX.Text = "Auto Download-Upload SPAN(NCDEX)"
        '
        'mnuTools_AutoUploadSPAN_NSECOMM
        '
        Me.mnuTools_AutoUploadSPAN_NSECOMM.Name = "mnuTools_AutoUploadSPAN_NSECOMM"
        Me.mnuTools_AutoUploadSPAN_NSECOMM.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_AutoUploadSPAN_NSECOMM.Text = "Auto Download-Upload SPAN(NSE COMM)"
        '
        'mnuTools_AutoUploadSPAN_BSECOMM
        '
        Me.mnuTools_AutoUploadSPAN_BSECOMM.Name = "mnuTools_AutoUploadSPAN_BSECOMM"
        Me.mnuTools_AutoUploadSPAN_BSECOMM.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_AutoUploadSPAN_BSECOMM.Text = "Auto Download-Upload SPAN(BSE COMM)"
        '
        'mnuTools_AutoUploadSPAN_BSECURR
        '
        Me.mnuTools_AutoUploadSPAN_BSECURR.Name = "mnuTools_AutoUploadSPAN_BSECURR"
        Me.mnuTools_AutoUploadSPAN_BSECURR.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_AutoUploadSPAN_BSECURR.Text = "Auto Download-Upload SPAN(BSE CURR)"
        '
        'mnuTools_UpdSym
        '
        Me.mnuTools_UpdSym.Name = "mnuTools_UpdSym"
        Me.mnuTools_UpdSym.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_UpdSym.Text = "Update Symbol"
        '
        'mnuTools_ZoneRemarks
        '
        Me.mnuTools_ZoneRemarks.Name = "mnuTools_ZoneRemarks"
        Me.mnuTools_ZoneRemarks.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_ZoneRemarks.Text = "Zone Remarks"
        '
        'mnuTools_OnlineSMSFileGeneration
        '
        Me.mnuTools_OnlineSMSFileGeneration.Name = "mnuTools_OnlineSMSFileGeneration"
        Me.mnuTools_OnlineSMSFileGeneration.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_OnlineSMSFileGeneration.Text = "ONLINE SMS FILE GENERATION"
        '
        'mnuTools_BaseCapitalUpdation
        '
        Me.mnuTools_BaseCapitalUpdation.Name = "mnuTools_BaseCapitalUpdation"
        Me.mnuTools_BaseCapitalUpdation.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_BaseCapitalUpdation.Text = "Base Capital Update"
        '
        'mnuTools_CDEquiFundTrfDay
        '
        Me.mnuTools_CDEquiFundTrfDay.Name = "mnuTools_CDEquiFundTrfDay"
        Me.mnuTools_CDEquiFundTrfDay.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_CDEquiFundTrfDay.Text = "Fund Transfer Day Update"
        '
        'mnuTools_AutoSaveUpdate
        '
        Me.mnuTools_AutoSaveUpdate.Name = "mnuTools_AutoSaveUpdate"
        Me.mnuTools_AutoSaveUpdate.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_AutoSaveUpdate.Text = "Auto Save Update"
        '
        'mnuTools_FOSettlement
        '
        Me.mnuTools_FOSettlement.Name = "mnuTools_FOSettlement"
        Me.mnuTools_FOSettlement.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_FOSettlement.Text = "FNO Settlement Rate"
        '
        'mnuTools_PledgeSettings
        '
        Me.mnuTools_PledgeSettings.Name = "mnuTools_PledgeSettings"
        Me.mnuTools_PledgeSettings.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_PledgeSettings.Text = "Pledge Settings"
        '
        'mnuTools_PledgeSettings2
        '
        Me.mnuTools_PledgeSettings2.Name = "mnuTools_PledgeSettings2"
        Me.mnuTools_PledgeSettings2.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_PledgeSettings2.Text = "Pledge Settings 2"
        '
        'mnuTools_RelSettings
        '
        Me.mnuTools_RelSettings.Name = "mnuTools_RelSettings"
        Me.mnuTools_RelSettings.Size = New System.Drawing.Size(311, 22)
        Me.mnuTools_RelSettings.Text = "Welvinor Settings"
        '
        'mnuBulkPortfolio
        '
        Me.mnuBulkPortfolio.Name = "mnuBulkPortfolio"
        Me.mnuBulkPortfolio.Size = New System.Drawing.Size(311, 22)
        Me.mnuBulkPortfolio.Text = "BulkPortfolio"
        '
        'mnuWindows
        '
        Me.mnuWindows.Name = "mnuWindows"
        Me.mnuWindows.Size = New System.Drawing.Size(68, 20)
        Me.mnuWindows.Text = "&Windows"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelp_AboutUs, Me.mnuHelp_ServerDetail, Me.mnuHelp_WhtsNew, Me.mnuHelp_ServerStatus, Me.mnuHelp_ServerMenus, Me.mnuHelp_ServerUploadHelp, Me.mnuHelp_Licence, Me.mnuHelp_ViewLogs, Me.mnuHelp_SysInfoDasshBoard, Me.mnuHelp_ReadSpanMemory})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(44, 20)
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelp_AboutUs
        '
        Me.mnuHelp_AboutUs.Name = "mnuHelp_AboutUs"
        Me.mnuHelp_AboutUs.Size = New System.Drawing.Size(231, 22)
        Me.mnuHelp_AboutUs.Text = "&About us"
        '
        'mnuHelp_ServerDetail
        '
        Me.mnuHelp_ServerDetail.Name = "mnuHelp_ServerDetail"
        Me.mnuHelp_ServerDetail.Size = New System.Drawing.Size(231, 22)
        Me.mnuHelp_ServerDetail.Text = "Server Detail"
        '
        'mnuHelp_WhtsNew
        '
        Me.mnuHelp_WhtsNew.Name = "mnuHelp_WhtsNew"
        Me.mnuHelp_WhtsNew.Size = New System.Drawing.Size(231, 22)
        Me.mnuHelp_WhtsNew.Text = "What's new!!!"
        '
        'mnuHelp_ServerStatus
        '
        Me.mnuHelp_ServerStatus.Name = "mnuHelp_ServerStatus"
        Me.mnuHelp_ServerStatus.Size = New System.Drawing.Size(231, 22)
        Me.mnuHelp_ServerStatus.Text = "Server Status"
        Me.mnuHelp_ServerStatus.Visible = False
        '
        'mnuHelp_ServerMenus
        '
        Me.mnuHelp_ServerMenus.Name = "mnuHelp_ServerMenus"
        Me.mnuHelp_ServerMenus.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D0), System.Windows.Forms.Keys)
        Me.mnuHelp_ServerMenus.Size = New System.Drawing.Size(231, 22)
        Me.mnuHelp_ServerMenus.Text = "Server Menus"
        Me.mnuHelp_ServerMenus.Visible = False
        '
        'mnuHelp_ServerUploadHelp
        '
        Me.mnuHelp_ServerUploadHelp.Name = "mnuHelp_ServerUploadHelp"
        Me.mnuHelp_ServerUploadHelp.Size = New System.Drawing.Size(231, 22)
        Me.mnuHelp_ServerUploadHelp.Text = "xHawkEye Server Upload Help"
        '
        'mnuHelp_Licence
        '
        Me.mnuHelp_Licence.Name = "mnuHelp_Licence"
        Me.mnuHelp_Licence.Size = New System.Drawing.Size(231, 22)
        Me.mnuHelp_Licence.Text = "Licence"
        '
        'mnuHelp_ViewLogs
        '
        Me.mnuHelp_ViewLogs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelp_ViewLogs_Server, Me.mnuHelp_ViewLogs_Error})
        Me.mnuHelp_ViewLogs.Name = "mnuHelp_ViewLogs"
        Me.mnuHelp_ViewLogs.Size = New System.Drawing.Size(231, 22)
        Me.mnuHelp_ViewLogs.Text = "View Log"
        '
        'mnuHelp_ViewLogs_Server
        '
        Me.mnuHelp_ViewLogs_Server.Name = "mnuHelp_ViewLogs_Server"
        Me.mnuHelp_ViewLogs_Server.Size = New System.Drawing.Size(129, 22)
        Me.mnuHelp_ViewLogs_Server.Text = "Server Log"
        '
        'mnuHelp_ViewLogs_Error
        '
        Me.mnuHelp_ViewLogs_Error.Name = "mnuHelp_ViewLogs_Error"
        Me.mnuHelp_ViewLogs_Error.Size = New System.Drawing.Size(129, 22)
        Me.mnuHelp_ViewLogs_Error.Text = "Error Log"
        '
        'mnuHelp_SysInfoDasshBoard
        '
        Me.mnuHelp_SysInfoDasshBoard.Name = "mnuHelp_SysInfoDasshBoard"
        Me.mnuHelp_SysInfoDasshBoard.Size = New System.Drawing.Size(231, 22)
        Me.mnuHelp_SysInfoDasshBoard.Text = "Sytem Info DashBoard"
        '
        'mnuHelp_ReadSpanMemory
        '
        Me.mnuHelp_ReadSpanMemory.Name = "mnuHelp_ReadSpanMemory"
        Me.mnuHelp_ReadSpanMemory.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D1), System.Windows.Forms.Keys)
        Me.mnuHelp_ReadSpanMemory.Size = New System.Drawing.Size(231, 22)
        Me.mnuHelp_ReadSpanMemory.Text = "ReadSpanMemory"
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel, Me.tlsplblSpanStatus, Me.tlsplblInitialSpanStatus})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 522)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(906, 22)
        Me.StatusStrip.TabIndex = 1
        Me.StatusStrip.Text = "StatusStrip"
        '
        'ToolStripStatusLabel
        '
        Me.ToolStripStatusLabel.Name = "ToolStripStatusLabel"
        Me.ToolStripStatusLabel.Size = New System.Drawing.Size(39, 17)
        Me.ToolStripStatusLabel.Text = "Status"
        '
        'tlsplblSpanStatus
        '
        Me.tlsplblSpanStatus.Name = "tlsplblSpanStatus"
        Me.tlsplblSpanStatus.Size = New System.Drawing.Size(108, 17)
        Me.tlsplblSpanStatus.Text = "Span not Uploaded"
        Me.tlsplblSpanStatus.Visible = False
        '
        'tlsplblInitialSpanStatus
        '
        Me.tlsplblInitialSpanStatus.Name = "tlsplblInitialSpanStatus"
        Me.tlsplblInitialSpanStatus.Size = New System.Drawing.Size(118, 17)
        Me.tlsplblInitialSpanStatus.Text = "Initial Span Not done"
        Me.tlsplblInitialSpanStatus.Visible = False
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        Me.ContentsToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F1), System.Windows.Forms.Keys)
        Me.ContentsToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.ContentsToolStripMenuItem.Text = "&Contents"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(170, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.AboutToolStripMenuItem.Text = "&About ..."
        '
        'NewWindowToolStripMenuItem
        '
        Me.NewWindowToolStripMenuItem.Name = "NewWindowToolStripMenuItem"
        Me.NewWindowToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.NewWindowToolStripMenuItem.Text = "&New Window"
        '
        'CascadeToolStripMenuItem
        '
        Me.CascadeToolStripMenuItem.Name = "CascadeToolStripMenuItem"
        Me.CascadeToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.CascadeToolStripMenuItem.Text = "&Cascade"
        '
        'TileVerticalToolStripMenuItem
        '
        Me.TileVerticalToolStripMenuItem.Name = "TileVerticalToolStripMenuItem"
        Me.TileVerticalToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.TileVerticalToolStripMenuItem.Text = "Tile &Vertical"
        '
        'TileHorizontalToolStripMenuItem
        '
        Me.TileHorizontalToolStripMenuItem.Name = "TileHorizontalToolStripMenuItem"
        Me.TileHorizontalToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.TileHorizontalToolStripMenuItem.Text = "Tile &Horizontal"
        '
        'CloseAllToolStripMenuItem
        '
        Me.CloseAllToolStripMenuItem.Name = "CloseAllToolStripMenuItem"
        Me.CloseAllToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.CloseAllToolStripMenuItem.Text = "C&lose All"
        '
        'ArrangeIconsToolStripMenuItem
        '
        Me.ArrangeIconsToolStripMenuItem.Name = "ArrangeIconsToolStripMenuItem"
        Me.ArrangeIconsToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.ArrangeIconsToolStripMenuItem.Text = "&Arrange Icons"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.OptionsToolStripMenuItem.Text = "&Options"
        '
        'ToolBarToolStripMenuItem
        '
        Me.ToolBarToolStripMenuItem.Checked = True
        Me.ToolBarToolStripMenuItem.CheckOnClick = True
        Me.ToolBarToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolBarToolStripMenuItem.Name = "ToolBarToolStripMenuItem"
        Me.ToolBarToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.ToolBarToolStripMenuItem.Text = "&Toolbar"
        '
        'StatusBarToolStripMenuItem
        '
        Me.StatusBarToolStripMenuItem.Checked = True
        Me.StatusBarToolStripMenuItem.CheckOnClick = True
        Me.StatusBarToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.StatusBarToolStripMenuItem.Name = "StatusBarToolStripMenuItem"
        Me.StatusBarToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.StatusBarToolStripMenuItem.Text = "&Status Bar"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(164, 6)
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(164, 6)
        '
        'SelectAllToolStripMenuItem
        '
        Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        Me.SelectAllToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.SelectAllToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.SelectAllToolStripMenuItem.Text = "Select &All"
        '
        'MDIRiskPert
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(906, 544)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.StatusStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip
        Me.Name = "MDIRiskPert"
        Me.Text = "xHawkEye SERVER"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
