' Dumps risk data held in memory to text files and exports the menu tree as SQL insert lines, on
' the main MDI form. The ReadSpanMemory handler writes four global tables under the Logs folder: a
' header line, then one comma-separated row per entry. GetMenusBasedOnRights deletes
' FormMaster.csv and walks the MenuStrip through GetSubMenus1, which calls WriteMenuDetails for
' each menu item. WriteMenuDetails reads the numeric Tag values that AssignMenuTags sets, so tags
' must be assigned before an export. AssignMenusBasedOnRights fetches a user's assigned ids and
' passes them to SetMenusBasedOnRights.
Imports System.IO
Imports ClassLibrary.mdlCommon
Imports C1.C1Zip
Imports System.Data.OleDb
Imports C1.Win.C1FlexGrid

Partial Public Class MDIRiskPert
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes four files in a fixed order: risk arrays, strike prices, contract details, underlying
    ''' details. Each file is deleted first, so no earlier dump stays in it. An exception at any
    ''' point skips the remaining files and the "Done" box, and is passed to ErrorLog.
    ''' </summary>
    Private Sub mnuHelp_ReadSpanMemory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelp_ReadSpanMemory.Click
        Try
            Dim sFilePath As String

            sFilePath = Application.StartupPath & "\Logs\RiskArray.txt"
            If System.IO.File.Exists(sFilePath) = True Then
                System.IO.File.Delete(sFilePath)
            End If
            Dim oWtr_RAD As New ClassLibrary.clsWriteLog(sFilePath)

            ' Header names must follow the field order built for each row below. RA values are
            ' appended as extra unnamed columns, so rows are wider than the header. For example,
            ' RA of length 3 gives 1 key + 11 fields + 3 values = 15 columns against 13 header
            ' names.
            oWtr_RAD.Add("Key,AddLong,AddPreExpiryMargin,AddShort,ANOV,ContDesc,Delta,NCDEXExpMgn,Price,SpCashMarginLong,SpCashMarginShort,TenderMgn,RA")
            Dim oRAD As xSPAN.mdlCommon.RAD
            Dim oEnum As IDictionaryEnumerator
            Dim sLine As String = ""
            ' The enumerator gives no sorted order, so rows appear in whatever order the table
            ' yields them.
            oEnum = xSPAN.mdlCommon.g_htRiskArrays.GetEnumerator
            Dim oDE As DictionaryEntry
            While oEnum.MoveNext
                oDE = oEnum.Current
                oRAD = oDE.Value
                sLine = oDE.Key.ToString & "," & oRAD.AddLong & "," & oRAD.AddPreExpiryMargin & "," & oRAD.AddShort & "," & _
                        oRAD.ANOV & "," & oRAD.ContDesc & "," & oRAD.Delta & "," & oRAD.NCDEXExpMgn & "," & oRAD.Price & "," & _
                        oRAD.SpCashMarginLong & "," & oRAD.SpCashMarginShort & "," & oRAD.TenderMgn
                ' An entry whose RA is Nothing throws on Length here, and the catch ends the whole
                ' dump.
                For iArr As Integer = 0 To oRAD.RA.Length - 1
                    sLine = sLine & "," & (oRAD.RA(iArr))
                Next
                oWtr_RAD.Add(sLine)
            End While

            sFilePath = Application.StartupPath & "\Logs\StrikePrices.txt"
            If System.IO.File.Exists(sFilePath) = True Then
                System.IO.File.Delete(sFilePath)
            End If
            Dim oWtr_StrikePrices As New ClassLibrary.clsWriteLog(sFilePath)

            ' Each row is the key and ContDesc, followed by one column per strike price, so row
            ' widths vary with array length.
            oWtr_StrikePrices.Add("Key, ContDesc, StrikePrice")
            sLine = ""
            Dim oStrikePrices As xSPAN.mdlCommon.StrikePrices
            oEnum = xSPAN.mdlCommon.g_htStrikePrices.GetEnumerator
            While oEnum.MoveNext
                oDE = oEnum.Current
                oStrikePrices = oDE.Value
                sLine = oDE.Key.ToString & "," & oStrikePrices.ContDesc
                For iArr As Integer = 0 To oStrikePrices.StrikePrice.Length - 1
                    sLine = sLine & "," & (oStrikePrices.StrikePrice(iArr))
                Next
                oWtr_StrikePrices.Add(sLine)
            End While

            sFilePath = Application.StartupPath & "\Logs\ContractDetails.txt"
            If System.IO.File.Exists(sFilePath) = True Then
                System.IO.File.Delete(sFilePath)
            End If
            Dim oWtr_ContractDetails As New ClassLibrary.clsWriteLog(sFilePath)

            ' Expiries are appended after TenderMgn with no header name, in the same way as RA in
            ' the risk-array file.
            oWtr_ContractDetails.Add("Key,AddLong,AddShort,Contract,ExpMgn,IMSpread,IntraSpreads,Price,Seg,SOM,SpCashMarginLong,SpCashMarginShort,TenderMgn")
            sLine = ""
            Dim oContractDetails As xSPAN.mdlCommon.ContractDetails
            oEnum = xSPAN.mdlCommon.g_htContractDetails.GetEnumerator
            While oEnum.MoveNext
                oDE = oEnum.Current
                oContractDetails = oDE.Value
                sLine = oDE.Key.ToString & "," & oContractDetails.AddLong & "," & oContractDetails.AddShort & "," & _
                    oContractDetails.Contract & "," & oContractDetails.ExpMgn & "," & oContractDetails.IMSpread & "," & _
                    oContractDetails.IntraSpreads & "," & oContractDetails.Price & "," & oContractDetails.Seg & "," & _
                    oContractDetails.SOM & "," & oContractDetails.SpCashMarginLong & "," & oContractDetails.SpCashMarginShort & "," & _
                    oContractDetails.TenderMgn
                For iArr As Integer = 0 To oContractDetails.Expiries.Length - 1
                    sLine = sLine & "," & (oContractDetails.Expiries(iArr))
                Next
                oWtr_ContractDetails.Add(sLine)
            End While

            sFilePath = Application.StartupPath & "\Logs\UnderlyingDetails.txt"
            If System.IO.File.Exists(sFilePath) = True Then
                System.IO.File.Delete(sFilePath)
            End If
            Dim oWtr_UnderlyingDetails As New ClassLibrary.clsWriteLog(sFilePath)

            ' Underlying rows have a fixed three columns, with no trailing array.
            oWtr_UnderlyingDetails.Add("Key,GND,PDE")
            sLine = ""
            Dim oUnderlyingDetails As xSPAN.mdlCommon.UnderlyingDetails
            oEnum = xSPAN.mdlCommon.g_htUnderlyingDetails.GetEnumerator
            While oEnum.MoveNext
                oDE = oEnum.Current
                oUnderlyingDetails = oDE.Value
                oWtr_UnderlyingDetails.Add(oDE.Key.ToString & "," & oUnderlyingDetails.GND & "," & oUnderlyingDetails.PDE)
            End While

            ' Reached only when all four files were written without an exception.
            MsgBox(" Done ")

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuHelp_AboutUs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelp_AboutUs.Click
        Try
            mdlAboutUs.ShowAboutUs()

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuHelp_ServerDetail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelp_ServerDetail.Click
        Try
            Dim sServerDetail As New frmServerDetail
            sServerDetail.MdiParent = Me
            sServerDetail.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuHelp_WhtsNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelp_WhtsNew.Click
        Try
            Dim sAbtFeeds As New frmWhtsNew
            sAbtFeeds.MdiParent = Me
            sAbtFeeds.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Re-enters itself through Invoke when called off the UI thread, so the delete and the menu
    ''' walk always run on the thread that owns the MenuStrip. iAppID is carried unchanged into the
    ''' last column of every generated row.
    ''' </summary>
    Public Sub GetMenusBasedOnRights(ByVal iAppID As Integer)
        Try
            If Me.InvokeRequired = True Then
                Dim d As New dgGetMenusBasedOnRights(AddressOf GetMenusBasedOnRights)
                Me.Invoke(d, New Object() {iAppID})
            Else
                Dim iCnt As Integer
                ' Deleting first means the export holds only the rows from this walk, not rows
                ' from an earlier run.
                If File.Exists(Application.StartupPath & "\FormMaster.csv") Then
                    File.Delete(Application.StartupPath & "\FormMaster.csv")
                End If
                ' Each top-level item starts its own depth-first walk, so rows come out in menu
                ' order, with each parent before its children.
                For iCnt = 0 To MenuStrip.Items.Count - 1
                    GetSubMenus1(MenuStrip.Items.Item(iCnt), iAppID)
                Next

                MsgBox(" Done ")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same Invoke pattern as GetMenusBasedOnRights. `Is GetType(ToolStripMenuItem)`
    ''' compares the exact type. Separators, other item kinds and any subclass of ToolStripMenuItem
    ''' are therefore skipped, along with everything beneath them.
    ''' </summary>
    Public Sub GetSubMenus1(ByVal oMenu As ToolStripItem, ByVal iAppID As Integer)
        Try
            If Me.InvokeRequired = True Then
                Dim d As New dggetSubMenus1(AddressOf GetSubMenus1)
                Me.Invoke(d, New Object() {oMenu, iAppID})
            Else
                If oMenu.GetType Is GetType(ToolStripMenuItem) Then
                    Dim oTlStrpMenuItem As ToolStripMenuItem = CType(oMenu, ToolStripMenuItem)
                    Dim sTagID As String = oTlStrpMenuItem.Tag
                    ' Writing the item before recursing puts its row ahead of its children's rows
                    ' in the file.
                    WriteMenuDetails(oTlStrpMenuItem, iAppID)
                    Dim iCnt As Integer
                    For iCnt = 0 To oTlStrpMenuItem.DropDownItems.Count - 1
                        If oTlStrpMenuItem.DropDownItems(iCnt).GetType Is GetType(ToolStripMenuItem) Then
                            GetSubMenus1(oTlStrpMenuItem.DropDownItems(iCnt), iAppID)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one insert statement for an item and writes it to FormMaster.csv. The current id
    ''' comes from the item's own Tag, and the parent id comes from the Tag of its OwnerItem. A
    ''' top-level item has no owner, so its parent id stays 0. A Tag of Nothing becomes 0. A Tag
    ''' that cannot convert to Integer throws, and ErrorLog records it, so no row is written for
    ''' that item.
    ''' </summary>
    Private Sub WriteMenuDetails(ByVal oTlStrpMenuItem As ToolStripMenuItem, ByVal iAppID As Integer)
        Try
            Dim oOwnerItem As ToolStripItem = oTlStrpMenuItem.OwnerItem
            Dim iParentFormId As Integer = 0
            If IsNothing(oOwnerItem) = False Then
                iParentFormId = oOwnerItem.Tag
            End If
            Dim iCurrFormId As Integer = 0
            If IsNothing(oTlStrpMenuItem.Tag) = False Then
                iCurrFormId = oTlStrpMenuItem.Tag
            End If
            Dim sOutString As String = "Insert into formmaster values(" & iCurrFormId

            ' Single quotes are doubled to keep the SQL string literal valid, and "&" is dropped
            ' because it marks a menu access key. For example, "Client's &List" becomes "Client''s
            ' List".
            sOutString = sOutString & ",'" & Replace(Replace(oTlStrpMenuItem.Name, "'", "''"), "&", "") & "'" 'Form Click Name
            sOutString = sOutString & ",'" & Replace(Replace(oTlStrpMenuItem.Text, "'", "''"), "&", "") & "'" 'Form Caption

            sOutString = sOutString & "," & iParentFormId 'Parent Id
            sOutString = sOutString & ",0" 'Module Id 

            ' CInt of a Boolean in VB gives -1 for True and 0 for False. An item tagged 45 or -1
            ' therefore gets -1 here, and an untagged item gets 0.
            sOutString = sOutString & "," & CInt(iCurrFormId <> 0) 'Module Group
            sOutString = sOutString & ",0" 'Form Group Id

            ' For example, a top-level item with Tag 45, Name "mnuA", Text "&A" and app id 2
            ' produces: Insert into formmaster values(45,'mnuA','A',0,0,-1,0,2).
            sOutString = sOutString & "," & iAppID & ")" 'Application Id

            ' The newline puts each menu item on its own line in the output file.
            sOutString = sOutString & vbNewLine

            Dim oFileIO As New ClassLibrary.clsFileIO
            With oFileIO
                .WriteToFile(Application.StartupPath & "\FormMaster.csv", sOutString, False)
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuHelp_ServerMenus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelp_ServerMenus.Click
        Try
            ' Passes the fixed application id 2, which appears as the last value of every
            ' generated row.
            GetMenusBasedOnRights(2)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuMcxTradeFileExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileEXport_McxTrade.Click
        Try
            ' Passes this menu item and fixed MCX export arguments to DispFileExport. Failures are
            ' logged, not raised.
            DispFileExport(mnuFileEXport_McxTrade, "MCX", "MCX", "Export", "ExportMCX", False)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the numeric ids that WriteMenuDetails reads as the current id and the parent id. Run
    ''' this before exporting menus, or the rows carry whatever Tag the designer left (0 if none).
    ''' Many items share -1, so their rows all carry id -1 and their children record parent -1. An
    ''' exception partway through leaves the later items with their previous Tag.
    ''' </summary>
    Private Sub AssignMenuTags()

        Try
            mnuFile_MornProc.Tag = 2
            mnuFile_Holding.Tag = 3
            mnuFile_DailyImport.Tag = 4
            mnuFile_MonthlyImport.Tag = 5
            mnuFile_EOD.Tag = 6
            mnuFile_ConnectDB.Tag = 7
            mnuFile_MorningSPAN.Tag = 8
            mnuFile_DBProc.Tag = 9

            mnuMast.Tag = 11
            mnuMast_LDFileImport.Tag = 19
            mnuMast_SPANImport_NSEFNO.Tag = 20
            mnuMast_SPANImport_NSECurr.Tag = 21
            mnuMast_AdDelModClBnk.Tag = 25

            mnuTrans.Tag = 27
            mnuTrans_TradesBC.Tag = 28
            mnuTrans_TradesNC.Tag = 29
            mnuTrans_TradesND.Tag = 30
            mnuTrans_TradesNDProc.Tag = 31
            mnuTrans_TradesCU.Tag = 32
            mnuTrans_OrderImports.Tag = 33

            mnuTrans_ReloadTrades.Tag = 34
            mnuTrans_ReloadTrades_NseCash.Tag = 36
            mnuTrans_ReloadTrades_NseFNO.Tag = 37
            mnuTrans_ReloadTrades_NseCurrency.Tag = 38
            mnuTrans_ReloadTrades_OrderImports.Tag = 39

            mnuTrans_ReloadCategory.Tag = 40
            mnuTrans_ReloadCategory_ACatReload.Tag = 41
            mnuTrans_ReloadCategory_ZCatReload.Tag = 42


            mnuTrans_TradesMX.Tag = 43
            mnuTrans_TradesDX.Tag = 44
            mnuReports.Tag = 45
            mnuRep_DispData.Tag = 47
            mnuRep_ExportData.Tag = 144
            mnuTools.Tag = 49
            mnuTools_Pref.Tag = 50
            mnuTools_SendMsgAll.Tag = 52
            mnuTools_UpdateClient.Tag = 53
            ' -1 is given to several unrelated items in this method. -1 is nonzero, so these still
            ' get -1 in the Module Group column of the export.
            mnuTools_FileUploadStatus.Tag = -1
            mnuTools_BaseCapital.Tag = 56
            mnuMaalPhodo.Tag = 57
            mnuMaalPhodo_Online.Tag = 58
            mnuMaalPhodo_Offline.Tag = 59
            mnuMaalPhodo_CreateMaalFodoFile.Tag = 61
            mnuMaalPhodo_DPMovement.Tag = 62
            mnuDER.Tag = 63
            mnuDER_FileDlyImport.Tag = 64
            mnuDER_ImportFiles.Tag = 65
            mnuDER_GenerateFiles.Tag = 68
            mnuMaalPhodo_Normal.Tag = 70
            mnuDER_MgnPro.Tag = 80
            mnuDER_MgnRep.Tag = 81
            mnuSalesMIS.Tag = 82
            mnuSalesMIS_Import.Tag = 83
            mnuTools_DetailTableupdate.Tag = -1
            mnuFile_DataBaseBackup.Tag = 90
            mnuHelp_ServerStatus.Tag = -1
            mnuTools_CorporateAction.Tag = -1
            mnuMast_SPANImport_MCXComm.Tag = 95
            mnuTools_RMMaster.Tag = 96
            mnuTools_SalesMIS_KitSeries.Tag = 97
            mnuMast_SPANImport_MCXCurr.Tag = 100
            mnuMast_NBMapping.Tag = 101
            mnuFile_MasterDataImport.Tag = 102
            mnuTrans_TradesTX.Tag = 104
            mnuTrans_ReloadTrades_MCX.Tag = 105
            mnuTrans_ReloadTrades_MCXCurrency.Tag = 106
            mnuMast_ScripMaster.Tag = 108

            mnuMast_SPANImport_NCDEX.Tag = 109

            mnuMaalPhodo_EvlaLia.Tag = 110
            mnuTools_AutoUploadSPAN_NSEFNO.Tag = 111
            mnuTools_AutoUploadSPAN_NSECURR.Tag = 124
            mnuTools_AutoUploadSPAN_MCX_COMM.Tag = 125
            mnuTools_AutoUploadSPAN_MCXCURR.Tag = 126
            mnuTools_AutoUploadSPAN_NCDEX.Tag = 127
            mnuRep_MappedEntityID.Tag = 128
            mnuFile_ChequeUpload.Tag = 112
            mnuTrans_ReloadTrades_NCDEX.Tag = 113
            mnuTrans_AllTrades.Tag = 114
            mnuDER_ZeroBalProcess.Tag = 115
            mnuFile_MornProcComm.Tag = 116
            mnuTrans_TradesICEX.Tag = 117
            mnuTrans_ReloadTrades_ICEX.Tag = 118
            mnuFile_ReloadEntiyID.Tag = 119
            mnuTrans_TradesTS.Tag = 120
            mnuTrans_ReloadTrades_NSELSpot.Tag = 121
            mnuTrans_TradesTNCME.Tag = 122
            mnuTrans_ReloadTrades_NCME.Tag = 123
            mnuMast_AutoDownload.Tag = 131

            mnuTrans_OrderMCX.Tag = 132
            mnuTrans_ReloadTrades_MCXOrderImports.Tag = 133


            mnuHelp_Licence.Tag = -1
            mnuFile.Tag = -1
            mnuFile_Exit.Tag = -1
            mnuRep_QuerySol.Tag = -1
            mnuTools_Settings.Tag = -1
            mnuWindows.Tag = -1
            mnuHelp.Tag = -1
            mnuHelp_AboutUs.Tag = -1
            mnuHelp_ServerDetail.Tag = -1
            mnuHelp_WhtsNew.Tag = -1
            mnuHelp_ServerUploadHelp.Tag = -1
            mnuTools_UpdSym.Tag = 150
            mnuMast_SpanImports.Tag = 134
            mnuRep_SearchData.Tag = -1
            mnuTrans_TradesBF.Tag = 136
            mnuTrans_ReloadTrades_BseCash.Tag = 137
            mnuTools_RBIRefRate.Tag = 138
            mnuTrans_OrderODINBSE.Tag = 139
            mnuTrans_ReloadTrades_ODINBSEImports.Tag = 140
            mnuTools_ZoneRemarks.Tag = 141
            mnuMast_SPANImport_BSEFNO.Tag = 142
            mnuTools_OnlineSMSFileGeneration.Tag = 143
            mnuTools_BaseCapitalUpdation.Tag = 145
            mnuHelp_ViewLogs.Tag = -1
            mnuHelp_ViewLogs_Server.Tag = -1
            mnuHelp_ViewLogs_Error.Tag = -1
            mnuTrans_TradesTN.Tag = 146
            mnuTrans_TradesTD.Tag = 147
            mnuTrans_ReloadTrades_MCXSXCash.Tag = 148
            mnuTrans_ReloadTrades_MCXSXFNO.Tag = 149
            mnuFile_Reindexing.Tag = 151
            mnuHelp_SysInfoDasshBoard.Tag = 152
            mnuFile_BulkPortfolioFile.Tag = 154
            mnuTools_CDEquiFundTrfDay.Tag = 155
            mnuTrans_TradesBX.Tag = 156
            mnuTrans_ReloadTrades_BseFNO.Tag = 157
            mnuTrans_ReloadTrades_BSECurrency.Tag = 158
            mnuTools_AutoSaveUpdate.Tag = 159
            mnuMast_SPANImport_BSECurr.Tag = 160
            mnuTrans_TradesDG.Tag = 161
            mnuTrans_ReloadTrades_DGCXTrades.Tag = 162
            mnuMast_DGCXLiveRate.Tag = 163
            mnuMast_SPANImportDGCX.Tag = 164
            mnuautodownloadnseirf.Tag = 165
            mnuFileExport_ReCreateFile_MCXTRADE.Tag = 166
            mnuFileEXport_McxTrade.Tag = 167
            mnuTrans_IPSTA.Tag = 168
            mnuTrans_ReloadTrades_IPSTA.Tag = 169
            mnuMast_IPSTALiveRate.Tag = 170
            mnuTools_FOSettlement.Tag = 171
            mnuTrans_TradesSLBM.Tag = 172
            mnuTrans_ReloadTrades_SLBM.Tag = 173
            mnuFile_FlushAll.Tag = -1
            mnuFile_Online_Proc.Tag = 174

            mnuTools_PledgeSettings.Tag = 175
            mnuFile_AMLImport.Tag = 176
            mnuTools_RelSettings.Tag = 177
            mnuTrans_TradesMCX.Tag = 178
            mnuTrans_ReloadTradesMCX.Tag = 179
            mnuTools_PledgeSettings2.Tag = 181
            mnuFile_ResetAll.Tag = 182

            mnuTrans_MCXOIAlert.Tag = 183
            mnuTrans_ReloadTrades_MCXOIAlerts.Tag = 184
            mnuTrans_MCXMarginAlert.Tag = 185
            mnuTrans_ReloadTrades_MCXMarginAlerts.Tag = 186

            mnuTrans_NSECommTrades.Tag = 187
            mnuTrans_ReloadTrades_NseCommTrades.Tag = 188
            mnuTrans_BseCommTradesImport.Tag = 189
            mnuTrans_ReloadTrades_BseCommTrades.Tag = 190


            ' These four commodity SPAN items and the BSE currency upload item below all end up
            ' with -1, like the Help and Windows items.
            mnuMast_SPANImport_NSECOMM.Tag = -1
            mnuMast_SPANImport_BSECOMM.Tag = -1
            mnuTools_AutoUploadSPAN_NSECOMM.Tag = -1
            mnuTools_AutoUploadSPAN_BSECOMM.Tag = -1

            mnuTools_AutoUploadSPAN_BSECURR.Tag = -1

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gets the user's assigned rights from g_oDAL and hands them to SetMenusBasedOnRights. If the
    ''' lookup throws, SetMenusBasedOnRights is not called, the menus keep their current state and
    ''' the error is logged.
    ''' </summary>
    Private Sub AssignMenusBasedOnRights(ByVal sUserId As String)
        Try
            'Get assign rights from database.
            Dim sFormMstIdsAssgn As String
            sFormMstIdsAssgn = g_oDAL.getServerUsrRights(sUserId)
            SetMenusBasedOnRights(sFormMstIdsAssgn)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Changes only the morning-process item, and does so through the global g_oMDIRiskPert rather
    ''' than Me. Unlike the menu-export methods, it does not check InvokeRequired, so callers need
    ''' to be on the UI thread.
    ''' </summary>
    Public Sub ChangeMenuState(ByVal NewState As Boolean)
        Try
            g_oMDIRiskPert.mnuFile_MornProc.Enabled = NewState

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Class
