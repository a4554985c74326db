' Tests of xHawkeyeClientUtil (the client program's forms, C#): each form is driven as its host drives it,
' through its events (DataReq, DataSave) and replies (PopulateData), and its controls as a user would.
Imports System.Windows.Forms
Imports xHawkeyeClientUtil
Imports xHawkEyeStructures.Custom
Imports xHawkEyeStructures.mdlStructures

<Collection("ClientUtil")>
Public Class ClientUtilTests

    ' The segments a user may view, one bit per ExchSegment: NSE Cash and NSE Derivatives.
    Private Shared Function gblVar() As xHawkEyeStructures.mdlCommon.GlobalVars
        Dim gbl As New xHawkEyeStructures.mdlCommon.GlobalVars
        gbl.Seg4Viewing = (1 << ExchSegment.NSECash) Or (1 << ExchSegment.NSEFO)
        Return gbl
    End Function

    Private Shared Function Find(ByVal frm As Form, ByVal sName As String) As Control
        Return frm.Controls.Find(sName, True)(0)
    End Function

    <Fact>
    Public Sub MasterSaveRaisesDataSaveWithTheFormsFields()
        Using frm As New frmMaster(eMasterData.MemberMaster)
            frm.gblvar = gblVar()
            Dim stSaved As MasterRequest
            Dim iSaved As Integer = 0
            AddHandler frm.DataSave, Sub(stReq)
                                         stSaved = stReq
                                         iSaved += 1
                                     End Sub
            frm.Show()
            Find(frm, "xtbExchMemberID").Text = "TM01"
            Find(frm, "xtbExchMemberName").Text = "First Member"
            CType(Find(frm, "cmbExchMemberSeg"), ComboBox).SelectedIndex = 1
            CType(Find(frm, "cmbExchMemberStatus"), ComboBox).SelectedIndex = 1
            CType(Find(frm, "btnSave"), Button).PerformClick()

            Assert.Equal(1, iSaved)
            Assert.Equal("TM01", stSaved.Code)
            Assert.Equal("First Member", stSaved.Name)
            Assert.Equal(ExchSegment.NSEFO, stSaved.Seg)
            Assert.Equal(CInt(eClientStatus.Active), stSaved.Status)
            Assert.Equal(eAMDFlag.ADD, stSaved.AMDFlag)
        End Using
    End Sub

    <Fact>
    Public Sub TenderSaveCarriesTheMarginRateDaysAndTenderType()
        Using frm As New frmMaster(eMasterData.TenderSymbol)
            frm.gblvar = gblVar()
            Dim stSaved As MasterRequest
            Dim iSaved As Integer = 0
            AddHandler frm.DataSave, Sub(stReq)
                                         stSaved = stReq
                                         iSaved += 1
                                     End Sub
            frm.Show()
            CType(Find(frm, "cmbTenderSeg"), ComboBox).SelectedIndex = 0
            CType(Find(frm, "cmbTenderStatus"), ComboBox).SelectedIndex = 1
            CType(Find(frm, "cmbTenderType"), ComboBox).SelectedIndex = 0
            Find(frm, "xtbTenderSymbol").Text = "GOLD"
            Find(frm, "xtbTenderMgnRatePerc").Text = "12.5"
            Find(frm, "xtbTenderNoOfDays").Text = "3"
            CType(Find(frm, "btnSave"), Button).PerformClick()

            Assert.Equal(1, iSaved)
            Assert.Equal("GOLD", stSaved.Name)
            Assert.Equal(ExchSegment.NSECash, stSaved.Seg)
            Assert.Equal(12.5F, stSaved.MgnRatePerc)
            Assert.Equal(3, stSaved.NoOfDays)
            Assert.Equal(eTenderType.None, stSaved.TenderType)
        End Using
    End Sub

    <Fact>
    Public Sub ClientMasterBrowseShowsTheClientListAndAsksForTheDoubleClickedClient()
        Using frm As New frmClientMaster()
            frm.gblvar = gblVar()
            Dim dtList As New DataTable
            dtList.Columns.Add("ClientCode")
            dtList.Columns.Add("ClientName")
            dtList.Columns.Add("ExchName")
            dtList.Rows.Add("C001", "First Client", "NSE Cash")
            dtList.Rows.Add("C002", "Second Client", "NSE Derivatives")
            Dim lstReq As New List(Of ClientMasterRequest)
            Dim iListed As Integer = -1
            ' The host replies later (from the server); the browse window is modal, so the reply double-clicks a client in it.
            AddHandler frm.DataReq, Sub(stReq)
                                        lstReq.Add(stReq)
                                        If stReq.AMDFlag <> eAMDFlag.FillPart1 Then Return
                                        frm.BeginInvoke(New Action(Sub()
                                                                       Dim oBrowse As Form = Application.OpenForms.OfType(Of frmMasterData)().First()
                                                                       Try
                                                                           frm.PopulateData(dtList)
                                                                           Dim oGrid As DevExpress.XtraGrid.GridControl = CType(Find(oBrowse, "GridControl1"), DevExpress.XtraGrid.GridControl)
                                                                           iListed = CType(oGrid.DataSource, DataTable).Rows.Count
                                                                           CType(oGrid.MainView, DevExpress.XtraGrid.Views.Grid.GridView).FocusedRowHandle = 1
                                                                           GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oGrid.Controls(0), {EventArgs.Empty})
                                                                       Finally
                                                                           oBrowse.Close()
                                                                       End Try
                                                                   End Sub))
                                    End Sub
            frm.Show()
            CType(Find(frm, "btnBrowse"), Button).PerformClick()

            Assert.Equal(2, lstReq.Count)
            Assert.Equal(eAMDFlag.FillPart1, lstReq(0).AMDFlag)
            Assert.Equal(2, iListed)
            Assert.Equal(eAMDFlag.FillPart, lstReq(1).AMDFlag)
            Assert.Equal("C002", lstReq(1).ClientCode)
            Assert.Equal("NSE Derivatives", lstReq(1).ExchName)
        End Using
    End Sub

    <Fact>
    Public Sub ClientSaveCarriesTheLoadedAdvancedSettingsUnderTheSavedCode()
        Using frm As New frmClientMaster()
            frm.gblvar = gblVar()
            Dim stSaved As ClientMasterRequest
            Dim oAdvSaved As AdvClientMasterRequest
            Dim dtSPANSaved As DataTable = Nothing
            Dim iSaved As Integer = 0
            AddHandler frm.DataSave, Sub(stReq, oAdvReq, dtSPAN, dtExposure, dtMTM, dtPositionLimit, dtCMTMLink)
                                         stSaved = stReq
                                         oAdvSaved = oAdvReq
                                         dtSPANSaved = dtSPAN
                                         iSaved += 1
                                     End Sub
            frm.Show()
            ' Save with no exchange or status chosen: the form says so (the box is answered) and sends nothing.
            Using tmrAnswer As New Timer With {.Interval = 200}
                AddHandler tmrAnswer.Tick, AddressOf ServerStartTests.AnswerModalBoxes
                tmrAnswer.Start()
                CType(Find(frm, "btnSave"), Button).PerformClick()
            End Using
            Assert.Equal(0, iSaved)
            ' The host's reply to a client's details: the form's fields and the advanced settings, then the SPAN table.
            Dim dt As New DataTable
            dt.Columns.Add("ClientName")
            dt.Columns.Add("InterestRate", GetType(Single))
            dt.Columns.Add("SPAN", GetType(Short))
            dt.Rows.Add("First Client", 12.5F, 1S)
            frm.PopulateData(dt)
            Dim dtSPANLoaded As New DataTable
            dtSPANLoaded.Columns.Add("Seg")
            dtSPANLoaded.Rows.Add("NSEFO")
            frm.PopulateDataSPAN(dtSPANLoaded)
            Find(frm, "txtClientCd").Text = "C001"
            CType(Find(frm, "cmbExchName"), ComboBox).SelectedIndex = 1
            CType(Find(frm, "cmbStatus"), ComboBox).SelectedIndex = 1
            CType(Find(frm, "btnSave"), Button).PerformClick()

            Assert.Equal(1, iSaved)
            Assert.Equal("C001", stSaved.ClientCode)
            Assert.Equal("First Client", stSaved.ClientName)
            Assert.Equal(ExchSegment.NSEFO, stSaved.Seg)
            Assert.Equal(eClientStatus.Active, stSaved.Status)
            Assert.Equal("C001", oAdvSaved.ClientCode.Trim())
            Assert.Equal(12.5F, oAdvSaved.InterestRate)
            Assert.True(oAdvSaved.SPAN)
            ' The advanced window was never opened: the host's SPAN table is saved as it came.
            Assert.Same(dtSPANLoaded, dtSPANSaved)
        End Using
    End Sub

End Class

' The forms are driven through their message loop (modal windows, BeginInvoke): their tests run alone, not beside
' another collection's windows.
<CollectionDefinition("ClientUtil", DisableParallelization:=True)>
Public Class ClientUtilCollection
End Class
