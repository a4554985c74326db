' Holds the MDI parent form's menu handling and several database processes it starts. Menus are
' switched wholesale through ChangeAllMenuState and SetSubMenus, or per user through
' SetMenusBasedOnRights, GetSubMenus and GetMenuStatus, which match each item's Tag against a
' pipe-separated rights string. Public members that may be called from worker threads check
' InvokeRequired and re-enter themselves on the UI thread through a delegate. The data processes
' run stored procedures or SQL through clsADO on the shared g_sConnStr, and the zero ledger
' balance routines rebuild their tables from back office ledger rows. Child forms opened from
' menus disable the item that opened them, and callbacks re-enable the scrip master item.
Imports ClassLibrary
Imports ClassLibrary.mdlStructure
Imports ClassLibrary.clsUTIL
Imports System.IO
Imports System.Math
Imports System.IO.Directory
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.clsGlobals
Imports xHawkEyeStructures.Custom.clsControlData
Imports xHawkEyeStructures.Custom.clsADOData
Imports xHawkEyeStructures.Custom.mdlMethods
Imports xHawkEyeStructures.mdlStructures


Partial Public Class MDIRiskPert
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows and enables, or hides and disables, every top-level item of MainMenuStrip and walks
    ''' each one's drop-down tree, so a single call sets the whole menu to one state regardless of
    ''' user rights.
    ''' </summary>
    Public Sub ChangeAllMenuState(ByVal NewState As Boolean)
        Try
            Dim m As Integer = 0
            For m = 0 To MainMenuStrip.Items.Count - 1
                MainMenuStrip.Items(m).Visible = NewState
                MainMenuStrip.Items(m).Enabled = NewState
                SetSubMenus(MainMenuStrip.Items(m), NewState)
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Public Sub SetSubMenus(ByVal oMenu As ToolStripItem, ByVal NewState As Boolean)
        Try
            ' GetType Is compares exact types, so separators, combo boxes and any class derived
            ' from ToolStripMenuItem are skipped along with their children.
            If oMenu.GetType Is GetType(ToolStripMenuItem) Then
                Dim tsm As ToolStripMenuItem = CType(oMenu, ToolStripMenuItem)

                Dim sTag As String = tsm.Tag
                Dim k As Integer = 0

                ' Children are set before their parent; the recursion reaches every nested level,
                ' since each drop-down item that is a menu item gets the same call.
                For k = 0 To tsm.DropDownItems.Count - 1
                    If tsm.DropDownItems(k).GetType Is GetType(ToolStripMenuItem) Then
                        SetSubMenus(tsm.DropDownItems(k), NewState)
                    End If
                Next
                tsm.Visible = NewState
                tsm.Enabled = NewState
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    'Master Data Upload process 
    Private Function GetMasterDataFromTradePlus() As FuncResponse
        Dim resp As New FuncResponse
        Try
            Cursor = Cursors.WaitCursor
            Dim dtMasterdata As DataTable
            Dim objADO As New clsADO

            ' The procedure is expected to return a single row whose ERROR column carries the
            ' outcome text; any other row count is treated as a failure, and a Nothing table
            ' leaves Msg at its default.
            objADO.BuildNewSQLCommand("Proc_RunMorningProcessAlririo")

            dtMasterdata = objADO.GetDataTableFromSP(g_sConnStr)
            If Not IsNothing(dtMasterdata) Then
                If dtMasterdata.Rows.Count = 1 Then
                    resp.Msg = dtMasterdata.Rows(0)("ERROR").ToString.Trim()
                Else
                    resp.Msg = "Master Data Process Encountered an Error"
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Unlike the two holding imports, an exception here is reported to the user in a
            ' message box and the returned Msg is left unset.
            MsgBox("Master Data Process encountered an unknown error")
        Finally
            ' Runs on success and failure alike, so the wait cursor set at the start never stays
            ' on screen.
            Cursor = Cursors.Default
        End Try
        Return resp
    End Function
    'Holding data import
    Private Function GetHoldingDataImport() As FuncResponse
        Dim resp As New FuncResponse
        Try
            Cursor = Cursors.WaitCursor
            Dim dtMasterdata As DataTable
            Dim objADO As New clsADO

            ' Same single-row ERROR contract as the master data process, but an exception is
            ' turned into a Msg for the caller rather than a message box.
            objADO.BuildNewSQLCommand("PROC_HoldingDataImport")
            dtMasterdata = objADO.GetDataTableFromSP(g_sConnStr)
            If Not IsNothing(dtMasterdata) Then
                If dtMasterdata.Rows.Count = 1 Then
                    resp.Msg = dtMasterdata.Rows(0)("ERROR").ToString.Trim()
                Else
                    resp.Msg = "Holding Data Process Encountered an Error"
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
            resp.Msg = "Holding Process encountered an Unknown Error"
        Finally
            Cursor = Cursors.Default
        End Try
        Return resp
    End Function
    'Holding data import New
    Private Function GetHoldingDataImportNew() As FuncResponse
        Dim resp As New FuncResponse
        Try
            Cursor = Cursors.WaitCursor
            Dim dtHoldingdata As DataTable
            Dim objADO As New clsADO

            ' Same single-row ERROR contract as the other imports; the messages produced here
            ' speak of the online process.
            objADO.BuildNewSQLCommand("PROC_HoldingDataImportNew")
            dtHoldingdata = objADO.GetDataTableFromSP(g_sConnStr)
            If Not IsNothing(dtHoldingdata) Then
                If dtHoldingdata.Rows.Count = 1 Then
                    resp.Msg = dtHoldingdata.Rows(0)("ERROR").ToString.Trim()
                Else
                    resp.Msg = "Online Process Encountered an Error"
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
            resp.Msg = "Online Process encountered an Unknown Error"
        Finally
            Cursor = Cursors.Default
        End Try
        Return resp
    End Function

    Private Sub DispFileImp1Form(ByRef mnu As ToolStripMenuItem, ByVal sFileGroup As String, ByVal sInfo As String)
        Try
            ' The form is built before the menu item is disabled, so a failing constructor leaves
            ' the item enabled, while a failure in Show leaves it disabled.
            Dim frm As New frmFileImport1(sFileGroup)
            mnu.Enabled = False
            With frm
                .MdiParent = Me
                .Label1.Text = sInfo & " Data File"
                .Text = sInfo & " Import"
                ' Hands the opening menu item to the child form so the form has a reference to the
                ' item that was disabled for it.
                .MDIMenuItem = mnu
                .Show()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a trades import child for the given upload type; besides the opening item, a second
    ''' support menu item is passed to the form alongside it.
    ''' </summary>
    Private Sub DispTradesImportForm(ByRef mnu As ToolStripMenuItem, ByVal UploadType As mdlCommon.eUploadType, ByVal sCaption As String, ByVal sInfo As String, ByRef mnuSupport As ToolStripMenuItem)
        Try
            Dim frm As New frmTradesImport
            With frm
                .MdiParent = Me
                .UploadType = UploadType
                .Text = sCaption
                .Label1.Text = sInfo
                .MDIMenuItem = mnu
                .MDISupportMenuItem = mnuSupport
                mnu.Enabled = False
                .Show()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub BackUpSps(ByVal sLogFolder As String)
        Try
            ' Writes the text of every stored procedure in the database into BackUp.txt under
            ' sLogFolder, creating the folder first if it is missing.
            With My.Computer.FileSystem
                If Not .DirectoryExists(sLogFolder) Then
                    .CreateDirectory(sLogFolder)
                End If
                Dim dtToday As Date = Today()

                Dim objADO As New clsADO
                Dim dt As DataTable
                ' Newest modified procedures come first, so the file lists them from most to least
                ' recently changed.
                Dim sSQL As String = "SELECT name FROM SYS.procedures ORDER BY modify_date DESC"
                dt = objADO.GetDataTable(sSQL, g_sConnStr)
                Dim sSPs As String = ""
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim newado As New clsADO
                    ' Single quotes in a procedure name are doubled, so a name such as a'b becomes
                    ' N'a''b' and stays one string literal inside the sp_helptext call.
                    Dim sSql1 As String = "sp_helptext N'" & dt.Rows(i)("name").ToString.Replace("'", "''") & "'"
                    Dim dSps As DataTable = newado.GetDataTable(sSql1, g_sConnStr)
                    For j As Integer = 0 To dSps.Rows.Count - 1
                        ' sp_helptext returns the body split over rows in its Text column;
                        ' concatenating them in order rebuilds the full definition.
                        sSPs = sSPs & dSps.Rows(j)("Text").ToString
                    Next
                    ' A go line after each definition separates the procedures as batches when the
                    ' file is later run as a script.
                    sSPs = sSPs & Environment.NewLine & "go" & Environment.NewLine
                Next
                ' The True argument opens the file for appending, so each backup adds to what
                ' earlier runs wrote instead of replacing it.
                Dim objFSW As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(sLogFolder & "\BackUp.txt", True)
                objFSW.WriteLine(sSPs)
                objFSW.Close()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub ActivateMenus()
        Try
            ' Invoke is synchronous: the worker thread waits while this same method runs again on
            ' the UI thread, where InvokeRequired is False and the rights are applied.
            If Me.InvokeRequired Then
                Dim d As New dg_ActivateMenus(AddressOf ActivateMenus)
                Me.Invoke(d, New Object() {})
            Else
                AssignMenusBasedOnRights(gblVar.UserID)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub updateInitialSpan(ByVal bInitialSpan As Boolean)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgupdateInitialSpan(AddressOf updateInitialSpan)
                ' Passed as a single argument; Invoke packs it into the parameter array for the
                ' delegate.
                Me.Invoke(d, bInitialSpan)
            Else
                If bInitialSpan = True Then
                    ' The timestamp follows the text with no space; hh is the 12-hour clock and no
                    ' AM/PM marker is written, so 15:00 shows as 03:00.
                    tlsplblSpanStatus.Text = "Exchange span uploaded" & Now.ToString("ddMMyyyy hh:mm:ss")
                Else
                    tlsplblSpanStatus.Text = "Error in updating Exchange span " & Now.ToString("ddMMyyyy hh:mm:ss")
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marshals to the UI thread before starting the segment process. Any exception is logged,
    ''' and the caller is not told.
    ''' </summary>
    Public Sub StartAutoProcess(ByVal sSegment As String, ByVal seg As xHawkEyeStructures.Custom.ExchSegment)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgStartAutoProcess(AddressOf StartAutoProcess)
                Me.Invoke(d, New Object() {sSegment, seg})
            Else
                ' The module name is needed because an unqualified StartAutoProcess inside the
                ' form resolves to this method and would call itself again.
                mdlCommon.StartAutoProcess(sSegment, seg)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub



    Public Sub SetMenusBasedOnRights(ByVal Rightsassigned As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgSetMenusBasedOnRights(AddressOf SetMenusBasedOnRights)
                Me.Invoke(d, New Object() {Rightsassigned})
            Else
                ' Walks every item of MenuStrip; the unsplit rights string is what is passed on,
                ' since GetMenuStatus does its own matching on the whole string.
                Dim arRights As String() = Rightsassigned.Split("|"c)
                Dim i As Integer = 0
                For i = 0 To MenuStrip.Items.Count - 1
                    GetSubMenus(MenuStrip.Items(i), Rightsassigned)
                Next
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Public Sub GetSubMenus(ByVal oMenu As ToolStripItem, ByVal RightsAssigned As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New dggetSubMenus(AddressOf GetSubMenus)
                Me.Invoke(d, New Object() {oMenu, RightsAssigned})
            Else
                If oMenu.GetType Is GetType(ToolStripMenuItem) Then
                    Dim tsm As ToolStripMenuItem = CType(oMenu, ToolStripMenuItem)
                    Dim sTag As String = tsm.Tag
                    Dim bControl As Boolean = False

                    ' A tag of -1 marks an item shown to every user; any other tag is looked up in
                    ' the rights string.
                    If sTag = -1 Then
                        bControl = True
                    Else
                        bControl = GetMenuStatus(tsm.Tag, RightsAssigned)
                    End If
                    tsm.Visible = bControl
                    tsm.Enabled = bControl
                    Dim i As Integer = 0
                    ' Children are visited whatever the parent's result, so each child's state
                    ' comes from its own tag; a child can be set visible under a hidden parent.
                    For i = 0 To tsm.DropDownItems.Count - 1
                        If tsm.DropDownItems(i).GetType Is GetType(ToolStripMenuItem) Then
                            GetSubMenus(tsm.DropDownItems(i), RightsAssigned)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Function GetMenuStatus(ByVal sMenuTag As Object, ByVal RightsAssigned As String) As Boolean
        Try
            ' Both sides are wrapped in pipes so only whole entries match. With rights 1|12, the
            ' string is |1|12|; tag 2 searches for |2| and is not found, while tag 12 finds |12|.
            Dim sRight As String = "|" & RightsAssigned & "|"
            ' An item with no Tag is treated as not granted.
            If Not IsNothing(sMenuTag) Then
                Dim sTag As String = "|" & sMenuTag.ToString() & "|"
                Dim k As Integer = sRight.IndexOf(sTag)
                If k = -1 Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    Public Sub CreateMenus(ByVal dtMenus As DataTable)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgCreateMenus(AddressOf CreateMenus)
                Me.Invoke(d, New Object() {dtMenus})
            Else

                ' A Nothing or empty table adds nothing. Each row adds one item under mnuTools
                ' with its Caption, and all such items share the tlstrpClicked handler; existing
                ' items are not cleared, so calling this twice adds the captions twice.
                If Not IsNothing(dtMenus) AndAlso dtMenus.Rows.Count > 0 Then
                    Dim i As Integer = 0
                    For i = 0 To dtMenus.Rows.Count - 1
                        Dim sCaption As String = Conv2Str(dtMenus.Rows(i)("Caption"))
                        Dim mnu As ToolStripItem = mnuTools.DropDownItems.Add(sCaption)
                        AddHandler mnu.Click, AddressOf tlstrpClicked
                        mnu.Visible = True
                    Next
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Private Function CreateMenuObject(ByVal dr As DataRow) As stMenu
        Try

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    Private Sub CloseAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseAllToolStripMenuItem.Click
        Try
            ' MdiChildren returns an array, so closing forms inside the loop does not change the
            ' collection being walked.
            For Each f As Form In Me.MdiChildren
                f.Close()
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub StatusBarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusBarToolStripMenuItem.Click
        Try
            ' The status strip's visibility simply follows the menu item's checked state at the
            ' time of the click.
            StatusStrip.Visible = StatusBarToolStripMenuItem.Checked
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Function ReloadTrades(ByVal sSegment As String) As Boolean
        Try
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand("PROC_ReloadTrades")
            ' The segment is trimmed before it is sent, so padded values reach the procedure
            ' without surrounding spaces.
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSegment.Trim, ParameterDirection.Input)
            objADO.ExecuteStoredProcedure(g_sConnStr)
            ' True means only that the procedure call returned without throwing; any failure is
            ' logged and reported as False.
            Return True
        Catch ex As Exception
            Cursor = Cursors.Default
            ErrorLog(ex)
            Return False
        End Try
    End Function


    Private Sub EquityZeroLedBalProcess()
        Try
            Dim dblAmount As Decimal
            Dim dblZeroLedBal As Decimal
            Dim sClientCode As String = String.Empty
            Dim sPrevClientCode As String = String.Empty
            Dim sExch As String = String.Empty
            Dim sPrevExch As String = String.Empty
            Dim dtData, dt As DataTable
            Dim objADO As New clsADO
            Dim sSQL As String = ""

            ' Clear the Data present in the zeroledbal table
            sSQL = "Truncate Table EquityZeroLedBal"
            ' The table is emptied before any ledger data is read. A failure at any later step,
            ' such as a null Amount reaching CDec, leaves it empty until the next run completes.
            objADO.ExecuteNonQuery(sSQL, g_sConnStr)

            ' Create the table Structure using datatable
            sSQL = "SELECT * FROM EquityZeroLedBal WITH(NOLOCK) WHERE 1=0"
            ' The WHERE 1=0 query returns no rows but gives a DataTable with the target table's
            ' columns, which the loop fills and BulkCopy writes back.
            dt = objADO.GetDataTable(sSQL, g_sConnStr)

            objADO.BuildNewSQLCommand("Proc_GetBackOfficeLedData")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", "EQUITY", ParameterDirection.Input)
            dtData = objADO.GetDataTableFromSP(g_sConnStr)

            ' Rows must arrive grouped by client code and exchange; a pair that reappears later,
            ' after other rows, forms a separate group with its own running total.
            For i As Integer = 0 To dtData.Rows.Count - 1
                sClientCode = dtData.Rows(i)("ClientCode").ToString.ToUpper.Trim
                sExch = dtData.Rows(i)("Exchange").ToString.ToUpper.Trim
                ' The running total starts again whenever either key changes from the previous
                ' row; a Decimal starts at 0, so the first row begins from zero too.
                If sClientCode <> sPrevClientCode Then
                    dblZeroLedBal = 0.0
                End If
                If sExch <> sPrevExch Then
                    dblZeroLedBal = 0.0
                End If
                dblAmount = CDec(dtData.Rows(i)("Amount"))
                Dim mFlag As String = dtData.Rows(i)("DrCr").ToString.Trim
                ' Only an exact D, after trimming, is a debit and subtracts; any other flag,
                ' including a lowercase d or an empty value, adds as a credit.
                If mFlag = "D" Then
                    dblZeroLedBal += (dblAmount * -1)
                Else
                    dblZeroLedBal += dblAmount
                End If

                ' A row is written only at the end of a client and exchange group whose total is
                ' zero. Amounts are summed as Decimal, so values that cancel in decimal give
                ' exactly zero.
                Dim bGroupEnd As Boolean = (i = dtData.Rows.Count - 1) OrElse dtData.Rows(i + 1)("ClientCode").ToString.ToUpper.Trim <> sClientCode OrElse dtData.Rows(i + 1)("Exchange").ToString.ToUpper.Trim <> sExch
                ' Example: client A on NSE with D 100 and C 100 gives -100 + 100 = 0 at the last
                ' row of that group, so A and NSE are written; client B with one C 50 ends at 50
                ' and is left out.
                If bGroupEnd AndAlso dblZeroLedBal = 0 Then
                    Dim dr As DataRow = dt.Rows.Add()
                    dr("ClientCode") = sClientCode
                    dr("Exch") = sExch
                End If
                sPrevClientCode = sClientCode
                sPrevExch = sExch
            Next
            ' Marks the added rows as unchanged before the table is handed to BulkCopy.
            dt.AcceptChanges()
            Dim rgpk = New String() {"sClientCode", "sExch"}
            objADO.BulkCopy(dt, "EquityZeroLedBal", g_sConnStr, 300, 500)
            MsgBox("Equity Zero LedBal Process Done")
        Catch ex As Exception
            ErrorLog(ex)
            MsgBox("Error Occurred Equity Zero LedBal Process Done")
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Same grouping and zero-balance test as the equity process, reading the COMMODITY ledger rows
    ''' and rebuilding CommodityZeroLedBal instead.
    ''' </summary>
    Private Sub CommodityZeroLedBalProcess()
        Try
            Dim dblAmount As Decimal
            Dim dblZeroLedBal As Decimal
            Dim sClientCode As String = String.Empty
            Dim sPrevClientCode As String = String.Empty
            Dim sExch As String = String.Empty
            Dim sPrevExch As String = String.Empty
            Dim dtData, dt As DataTable
            Dim objADO As New clsADO
            Dim sSQL As String = ""

            ' Clear the Data present in the zeroledbal table
            sSQL = "Truncate Table CommodityZeroLedBal"
            ' The commodity table is truncated before any ledger data is read, so an exception at
            ' any later step leaves it empty until a run finishes.
            objADO.ExecuteNonQuery(sSQL, g_sConnStr)

            ' Create the table Structure using datatable
            sSQL = "SELECT * FROM CommodityZeroLedBal WITH(NOLOCK) WHERE 1=0"
            dt = objADO.GetDataTable(sSQL, g_sConnStr)

            objADO.BuildNewSQLCommand("Proc_GetBackOfficeLedData")
            objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", "COMMODITY", ParameterDirection.Input)
            dtData = objADO.GetDataTableFromSP(g_sConnStr)

            For i As Integer = 0 To dtData.Rows.Count - 1
                sClientCode = dtData.Rows(i)("ClientCode").ToString.ToUpper.Trim
                sExch = dtData.Rows(i)("Exchange").ToString.ToUpper.Trim
                If sClientCode <> sPrevClientCode Then
                    dblZeroLedBal = 0.0
                End If
                If sExch <> sPrevExch Then
                    dblZeroLedBal = 0.0
                End If
                dblAmount = CDec(dtData.Rows(i)("Amount"))
                Dim mFlag As String = dtData.Rows(i)("DrCr").ToString.Trim
                If mFlag = "D" Then
                    dblZeroLedBal += (dblAmount * -1)
                Else
                    dblZeroLedBal += dblAmount
                End If

                ' A group ends at the last row, or where the next row's client code or exchange
                ' differs after the same upper-casing and trimming used for the current row.
                Dim bGroupEnd As Boolean = (i = dtData.Rows.Count - 1) OrElse dtData.Rows(i + 1)("ClientCode").ToString.ToUpper.Trim <> sClientCode OrElse dtData.Rows(i + 1)("Exchange").ToString.ToUpper.Trim <> sExch
                If bGroupEnd AndAlso dblZeroLedBal = 0 Then
                    Dim dr As DataRow = dt.Rows.Add()
                    dr("ClientCode") = sClientCode
                    dr("Exch") = sExch
                End If
                sPrevClientCode = sClientCode
                sPrevExch = sExch
            Next
            dt.AcceptChanges()
            Dim rgpk = New String() {"sClientCode", "sExch"}
            objADO.BulkCopy(dt, "CommodityZeroLedBal", g_sConnStr, 300, 500)
            MsgBox("Commodity Zero LedBal Process Done")
        Catch ex As Exception
            ErrorLog(ex)
            MsgBox("Error Occurred Commodity Zero LedBal Process Done")
            ' Messages and cursor reset happen only in this handler; the success path shows its
            ' own message and does not touch the cursor.
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the scrip master form closes, giving back the menu item that opening it disabled.
    ''' </summary>
    Public Sub onScripmasterFormClosed()
        Try
            mnuMast_ScripMaster.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub onUploadedSuccessfully()
        Try
            mnuMast_ScripMaster.Enabled = True
            ' The server status form is updated only when one exists; its status is set to scrip
            ' master before ServerStatusUpdate is called.
            If Not IsNothing(g_ofrmServerStatus) Then
                g_ofrmServerStatus.SRVStatus = frmServerStatus.UpdateSRVStatus.scripmaster
                g_ofrmServerStatus.ServerStatusUpdate()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' A failed upload only re-enables the menu item, leaving the server status form untouched.
    ''' </summary>
    Public Sub onScripErrorinUploading()
        Try
            mnuMast_ScripMaster.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Class
