' Declares part of the MDI parent form: a component container, the menu item fields and three
' private state fields. Because each menu item is declared WithEvents, any method in the class can
' attach to its events with a Handles clause, and assigning a new item to the field moves those
' handlers to it. None of the fields is assigned here, so each starts as Nothing, False or the
' default Date until other code of the class sets it. The imports bring in SQL client, registry,
' DevExpress and other namespaces for use across the partial class.
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Dynamic
Imports xMaalPhodo
Imports xAboutUs
Imports xLicence
Imports DevExpress.XtraEditors
Imports xAutoProcess
Imports DevExpress.Utils
Imports AutoDownload
Imports System.Management.ManagementBaseObject

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MDIRiskPert
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Standard designer container for components that must be disposed with the form; it is only
    ''' declared here, so it is Nothing until assigned.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each item is Friend, so code anywhere in the same assembly can reach it. Renaming one of
    ''' these fields breaks any Handles clause that names it.
    ''' </summary>
    Friend WithEvents mnuautodownloadnseirf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnufileexport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileEXport_McxTrade As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExport_ReCreateFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExport_ReCreateFile_MCXTRADE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_IPSTA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_IPSTA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMast_IPSTALiveRate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_FOSettlement As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_TradesSLBM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_SLBM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_FlushAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Online_Proc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_PledgeSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_AMLImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_RelSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_TradesMCX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTradesMCX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_PledgeSettings2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_ResetAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_MCXOIAlert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_MCXOIAlerts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_MCXMarginAlert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_MCXMarginAlerts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_NSECommTrades As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_NseCommTrades As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_BseCommTradesImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrans_ReloadTrades_BseCommTrades As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMast_SPANImport_NSECOMM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMast_SPANImport_BSECOMM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_AutoUploadSPAN_NSECOMM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_AutoUploadSPAN_BSECOMM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools_AutoUploadSPAN_BSECURR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBulkPortfolio As System.Windows.Forms.ToolStripMenuItem
#End Region

#Region "Variables"
    ''' <summary>
    ''' File input/output helper; it stays Nothing until the class creates one, so a call on it
    ''' before then throws a NullReferenceException.
    ''' </summary>
    Private objFileIO As ClassLibrary.clsFileIO
    ''' <summary>
    ''' Dim at class level makes this Private, and it starts False.
    ''' </summary>
    Dim m_bShowAlter2User As Boolean
    ''' <summary>
    ''' Holds the default Date value until set, so code reading it should not assume it holds a real
    ''' day.
    ''' </summary>
    Dim m_Date As Date
#End Region

End Class
