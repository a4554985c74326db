' Shows server health indicators: a grid of span files with their data dates, and labels for
' client version, detail status, last backup, morning process, FO settlement and scrip master. On
' load the settlement label is always filled, and every indicator is filled when the global
' g_status string is non-empty. Outside code sets SRVStatus and then calls ServerStatusUpdate,
' which refreshes only the matching indicator. ServerStatusUpdate, showClientVersion and
' PopulateSpanstatus re-run themselves on the UI thread through the private delegates when called
' from another thread. Each handler logs exceptions through ErrorLog instead of letting them
' escape.
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Public Class frmServerStatus

#Region "VERIABLE DECLERATION "

    ''' <summary>
    ''' Chooses which indicator ServerStatusUpdate refreshes. clientversion has no case there, so it
    ''' refreshes nothing.
    ''' </summary>
    Enum UpdateSRVStatus
        clientversion
        Span
        scripmaster
        DetailsStatus
        LastBackup
        MornProcess
    End Enum

    ''' <summary>
    ''' Read only by ServerStatusUpdate, so it must be set before each call. It starts as
    ''' clientversion, the first member, which refreshes nothing.
    ''' </summary>
    Private m_SRVStatus As UpdateSRVStatus
    Private m_sSMSUPDTDTME As String
#End Region
    
#Region " PROPERTY "

    Public Property SRVStatus() As UpdateSRVStatus
        Get
            Return m_SRVStatus
        End Get
        Set(ByVal value As UpdateSRVStatus)
            m_SRVStatus = value
        End Set
    End Property

    Public Property SMSUPDATDTME() As String
        Get
            Return m_sSMSUPDTDTME
        End Get
        Set(ByVal value As String)
            m_sSMSUPDTDTME = value
        End Set
    End Property

#End Region

#Region " FORM EVENT "

    Private Sub frmServerStatus_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Turns the Server Status menu entry back on once this form closes.
            g_oMDIRiskPert.mnuHelp_ServerStatus.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmServerStatus_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Chr(27) is the Escape key.
            If e.KeyChar = Chr(27) Then Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmServerStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.GridView1.OptionsView.ShowGroupPanel = False
            ' Color.Empty removes any focus colour override, so focused rows keep the colours set
            ' in GridView1_RowStyle.
            Me.GridView1.Appearance.FocusedRow.ForeColor = Color.Empty
            Me.GridView1.Appearance.FocusedCell.ForeColor = Color.Empty
            populateFOSettlementStatus()
            ' g_status holds the text that showClientVersion last produced. Passing it back shows
            ' it again, and the date it contains is parsed and formatted once more.
            If g_status <> "" Then
                showClientVersion(g_status)
                PopulateSpanstatus()
                PopulateScripMasterStatus()
                PopulateDetailstatus()
                PopulateLastBackUpStatus()
                PopulateMornProcStatus()
                ' The settlement status was already filled above, so on this path it is queried
                ' twice.
                populateFOSettlementStatus()
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


#End Region

#Region " FORM CALL functions  "

    Public Sub ServerStatusUpdate()
        Try
            ' Off the UI thread, Invoke blocks while the UI thread runs this same method, where
            ' InvokeRequired is False and the Select runs.
            If Me.InvokeRequired Then
                Dim dg As New dg_ServerStatusUpdate(AddressOf ServerStatusUpdate)
                Me.Invoke(dg)
            Else
                Select Case Me.SRVStatus
                    Case UpdateSRVStatus.DetailsStatus
                        PopulateDetailstatus()
                    Case UpdateSRVStatus.Span
                        PopulateSpanstatus()
                    Case UpdateSRVStatus.LastBackup
                        PopulateLastBackUpStatus()
                    Case UpdateSRVStatus.MornProcess
                        PopulateMornProcStatus()
                    Case UpdateSRVStatus.scripmaster
                        PopulateScripMasterStatus()
                End Select
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub showClientVersion(ByVal sVersionDetails As String)
        Try
            Dim dThird As Date
            If Me.InvokeRequired Then
                Dim dshowclient As New dgshowClientVersion(AddressOf Me.showClientVersion)
                Me.Invoke(dshowclient, New Object() {sVersionDetails})
            Else
                ' The placeholder text "Client Version" is skipped. "on" may be found inside a
                ' word, and it must not be at index 0. All text after its last occurrence must
                ' parse with CDate. If it does not, the exception is logged and the label and
                ' g_status stay unchanged.
                If sVersionDetails <> "Client Version" AndAlso sVersionDetails.LastIndexOf("on") > 0 Then
                    dThird = CDate(sVersionDetails.Substring(sVersionDetails.LastIndexOf("on") + 2))
                    ' Replace swaps every copy of the raw date text for the dd-MMM-yyyy hh:mm:ss
                    ' tt form.
                    lblClientVersion.Text = sVersionDetails.Replace(sVersionDetails.Substring(sVersionDetails.LastIndexOf("on") + 2), dThird.ToString("dd-MMM-yyyy hh:mm:ss tt"))
                    ' The formatted text is kept globally so that the next Load can show it again.
                    g_status = sVersionDetails.Replace(sVersionDetails.Substring(sVersionDetails.LastIndexOf("on") + 2), dThird.ToString("dd-MMM-yyyy hh:mm:ss tt"))
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub PopulateSpanstatus()
        Try
            Dim dgPopulateSpanstatus As dg_PopulateSpanstatus
            If Me.InvokeRequired Then
                dgPopulateSpanstatus = AddressOf PopulateSpanstatus
                Me.Invoke(dgPopulateSpanstatus)
            Else
                ' dt is passed to GetSpanStatus as an argument and is also the grid's source. It
                ' is filled from the returned dtData, with DataDt stored as formatted text.
                Dim dt As New DataTable
                Dim dtData As New DataTable
                Dim dr As DataRow
                Dim strDate As String
                Dim dtTime As Date
                ' DataDt is a String column so it can hold the formatted date. If any source
                ' DataDt fails to parse, CDate throws and the whole refresh ends in the catch with
                ' no new data source.
                dt.Columns.Add("DataDt", GetType(String))
                dt.Columns.Add("FType")
                dt.Columns.Add("FName")
                dtData = g_oDAL.GetSpanStatus(dt)



                For iCnt As Integer = 0 To dtData.Rows.Count - 1
                    dr = dt.NewRow()
                    dtTime = CDate(dtData.Rows(iCnt).Item("DataDt"))
                    strDate = dtTime.ToString("dd-MMM-yyyy hh:mm:ss tt")
                    dr("DataDt") = strDate
                    dr("FType") = dtData.Rows(iCnt).Item("FType")
                    dr("FName") = dtData.Rows(iCnt).Item("FName")
                    dt.Rows.Add(dr)
                Next
                Me.GridView1.OptionsBehavior.ReadOnly = True
                Me.GridView1.OptionsBehavior.Editable = False

                ' Binding a DataTable uses its DefaultView, so the grid lists rows in ascending
                ' FName order.
                dt.DefaultView.Sort = "FName asc"
                Me.GridControl1.DataSource = dt
                Me.GridView1.BestFitColumns()

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Public Sub PopulateDetailstatus()
        Try


            ' In VB a Nothing string equals "", so a Nothing ClientType also shows NOT POPULATED.
            If gblVar.ClientType = "" Then
                lblDetailstatus.Text = "NOT POPULATED"
            Else
                lblDetailstatus.Text = "POPULATED"
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub PopulateLastBackUpStatus()
        Dim ofuncresponse As New FuncResponse
        Try
            ' Only the trimmed message is shown; the label colour is never changed here. A Nothing
            ' Msg raises an exception, which is logged.
            ofuncresponse = g_oDAL.GetLastBackupStatus
            lblBackupStatus.Text = ofuncresponse.Msg.Trim
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub PopulateMornProcStatus()
        Dim ofuncresponse As New FuncResponse
        Try
            ofuncresponse = g_oDAL.GetMornProcStatus
            ' Red means bStatus is False and blue means True. The colour is set before the text.
            If ofuncresponse.bStatus = False Then
                lblMornProcStatus.ForeColor = Color.Red
            ElseIf ofuncresponse.bStatus = True Then
                lblMornProcStatus.ForeColor = Color.Blue
            End If
            lblMornProcStatus.Text = ofuncresponse.Msg.Trim
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub populateFOSettlementStatus()
        Dim ofuncresponse As New FuncResponse
        Try
            ' Same pattern as the morning process label: red for a False status, blue for True,
            ' then the trimmed message.
            ofuncresponse = g_oDAL.GetFOStatus
            If ofuncresponse.bStatus = False Then
                lblFOSettlementStatus.ForeColor = Color.Red
            ElseIf ofuncresponse.bStatus = True Then
                lblFOSettlementStatus.ForeColor = Color.Blue
            End If
            lblFOSettlementStatus.Text = ofuncresponse.Msg.Trim
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub PopulateScripMasterStatus()
        Dim osturesp As New FuncResponse
        Try
            ' Same red/blue status colouring as the other labels.
            osturesp = g_oDAL.GetScripMasterStatus
            If osturesp.bStatus = False Then
                lblScripmasterstatus.ForeColor = Color.Red
            ElseIf osturesp.bStatus = True Then
                lblScripmasterstatus.ForeColor = Color.Blue
            End If
            lblScripmasterstatus.Text = osturesp.Msg.Trim
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub SMSFILEGenerationStatus(ByVal strSMSStatus As String)
        Try

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub GridView1_RowStyle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles GridView1.RowStyle
        Try
            Dim view As DevExpress.XtraGrid.Views.Grid.GridView
            Dim strType As String
            view = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)

            ' Negative handles, such as group rows, are skipped. A data row with empty FName text
            ' is drawn white; any other, for example FName "abc", is drawn gold.
            If e.RowHandle >= 0 Then

                strType = view.GetRowCellDisplayText(e.RowHandle, view.Columns("FName"))
                If strType = "" Then
                    e.Appearance.ForeColor = Color.White
                Else
                    e.Appearance.ForeColor = Color.Gold
                End If


            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    
#End Region

#Region " delegate "
    ''' <summary>
    ''' These signatures match the methods they wrap, so Invoke can call those methods back on the
    ''' UI thread.
    ''' </summary>
    Private Delegate Sub dgshowClientVersion(ByVal sVersionDetails As String)
    Private Delegate Sub dg_ServerStatusUpdate()
    Private Delegate Sub dg_PopulateSpanstatus()

#End Region

End Class
