' Shows a grid of trade-file imports, one row per record read from TradeMasterImport, and lets the
' user start, stop or reload trade reading for each segment through Start, Stop and Reload buttons
' hosted in the grid. PopulateData builds a clsUploadData for each row and a matching ClsTrades
' worker, linked through shared indexes: grid row N, objCls(N - 1), m_htinfo mapping the segment
' to N, and button keys such as "NSTART". The worker's events update the trade count, the status
' dot, the button states and a newest-first message log. These updates go through helpers that
' move the call onto the form's thread when needed. On close, changed file paths are written back
' to the table and every worker is deactivated.
Imports System.IO
Imports C1.Win.C1FlexGrid
Imports ClassLibrary
Imports xHawkEyeStructures.Custom
Public Class frmAllTrades

#Region "Class Variables"

    ''//Constant Variables
    Private Const cIMPORT As String = "Tick"
    ''' <summary>
    ''' Column names double as grid column keys, so SetGrid, PopulateData and
    ''' CreateButtonsInParamGrid must all use these same strings to find a column.
    ''' </summary>
    Private Const cSegment As String = " Segment"
    Private Const cFileName As String = " File Name "
    Private Const cStop As String = "Stop Trades"
    Private Const cStartTrade As String = " Start Trades"
    Private Const cReloadTrade As String = " Reload Trades "
    Private Const cNoOfTrade As String = "No Of Trades "
    Private Const cIMG As String = ""
    Private Const cDT As String = "Time"
    Private Const cACTBY As String = "Activity by"
    Private Const cMSG As String = "Message"

    ''' <summary>
    ''' One worker per grid data row, with worker index equal to grid row minus one; it is sized in
    ''' PopulateData and cleared on close.
    ''' </summary>
    Private objCls() As ClsTrades
    Private tmrTrades As New System.Timers.Timer
    ''' <summary>
    ''' Maps each row's eUploadType segment to its grid row number, so a button or event that knows
    ''' only the segment can find its row and worker.
    ''' </summary>
    Private m_htinfo As New Hashtable
    ''' <summary>
    ''' Holds the hosted buttons, keyed by grid row number plus "START", "STOP" or "RELOAD";
    ''' EnableDisable looks them up by these keys.
    ''' </summary>
    Private m_buttons As New Collection

    ''' <summary>
    ''' These delegates match the signatures of the three helpers below, so each helper can pass
    ''' itself to Me.Invoke when called off the form's thread.
    ''' </summary>
    Private Delegate Sub dgCreateImgInGrid(ByVal FillColor As Color, ByVal iExch As Integer)
    Private Delegate Sub dgEnableDisable(ByVal sKey As String, ByVal sNewState As Boolean)
    Private Delegate Sub dgMsgstoGrid(ByVal Segment As mdlCommon.eUploadType, ByVal sMsg As String)

#End Region

#Region "Form Load & Closing Events"

    Private Sub frmAllTrades_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Re-enables the parent window's menu entry for this form, so it can be opened again
            ' after this instance closes.
            g_oMDIRiskPert.mnuTrans_AllTrades.Enabled = True
            ''//Updating all File Path in DB
            Dim objUpLoader As clsUploadData
            For iCtlRow As Integer = 1 To cfgAllTrades.Rows.Count - 1
                objUpLoader = cfgAllTrades.Rows(iCtlRow).UserData
                ' Only rows whose path changed since loading are written back; each row is matched
                ' in the table by its FileType.
                If objUpLoader.Changed Then
                    UpdateFileNameInDataBase(objUpLoader.FullPath, objUpLoader.FileType, objUpLoader.FileGroup.Trim)
                End If

            Next
            ' Deactivates each worker before Array.Clear sets every slot to Nothing; the loop
            ' takes one worker per grid data row.
            For iCtlRow As Integer = 1 To cfgAllTrades.Rows.Count - 1
                objCls(iCtlRow - 1).isActive = False

            Next
            Array.Clear(objCls, 0, objCls.Length)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmAllTrades_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Order matters: columns must exist before PopulateData fills rows by column name, and
            ' buttons need each row's UserData, so they are created after the rows.
            SetGrid()
            PopulateData()
            CreateButtonsInParamGrid()
            SetUpMsgsGrid()
            With cfgAllTrades
                ' This runs after PopulateData's AutoSizeCols, so it overrides the automatic width
                ' of the file column.
                .Cols(cFileName).Width = 160
                ' A ComboList of "..." makes the file cell show an ellipsis button, which raises
                ' CellButtonClick below.
                .Cols(cFileName).ComboList = "..."
            End With
            UpdBtnPosn()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

#Region "CFG Events"

    Private Sub cfgAllTrades_AfterResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgAllTrades.AfterResizeColumn
        Try
            ' Hosted buttons are separate controls placed over cells, so after any column resize
            ' or scroll they must be moved back onto their cells.
            UpdBtnPosn()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub cfgAllTrades_AfterScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles cfgAllTrades.AfterScroll
        Try
            UpdBtnPosn()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub cfgAllTrades_CellButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgAllTrades.CellButtonClick
        Try
            Dim ofd As New OpenFileDialog

            If e.Col = cfgAllTrades.Cols(cFileName).Index Then
                ' The row's clsUploadData supplies the dialog's start folder and filter; after the
                ' pick, the cell shows the short form of the new path.
                Dim objUpLoader As clsUploadData = cfgAllTrades.Rows(e.Row).UserData
                ofd.InitialDirectory = objUpLoader.Folder
                ofd.Filter = objUpLoader.Filter
                If ofd.ShowDialog = DialogResult.OK Then
                    objUpLoader.Update(ofd.FileName)
                    cfgAllTrades(e.Row, e.Col) = objUpLoader.ShortPath
                    cfgAllTrades.Rows(e.Row).UserData = objUpLoader
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

#Region "Context Menu Events"

    Private Sub cmnuSaveToExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuSaveToExcel.Click
        Try
            ' Exports the message log grid, not the trades grid.
            SaveExcel(cfgMsgs)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

#Region "Button Click"

    Private Sub btn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If TypeOf sender Is System.Windows.Forms.Button Then
                Dim btn As Button = CType(sender, Button)
                ' The code expects the button's Tag to hold its HostedButton, which supplies the
                ' segment; the button's text then selects the action.
                Dim hbMaster As HostedButton = btn.Tag
                Dim segUploadType As mdlCommon.eUploadType = hbMaster.Segment
                If btn.Text = "Start" Then
                    StartAllTrades(segUploadType)
                ElseIf btn.Text = "Stop" Then
                    StopTrades(segUploadType)
                ElseIf btn.Text = "Reload" Then
                    StartReloadTrade(segUploadType)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

#Region "Create Button"

    Private Sub CreateButtonsInParamGrid()
        Try
            Dim iStopCol As Integer
            Dim iReloadCol As Integer
            Dim iStartCol As Integer
            Dim iStartRow As Integer
            With cfgAllTrades
                iStopCol = .Cols(cStop).Index
                iReloadCol = .Cols(cReloadTrade).Index
                iStartCol = .Cols(cStartTrade).Index
                ' iStartRow is set but the loop below starts at row 1 directly.
                iStartRow = .Rows.Fixed

                ' Three buttons are created for each data row, all sharing btn_Click, which tells
                ' them apart by their text.
                For iCtlRow As Integer = 1 To cfgAllTrades.Rows.Count - 1
                    Dim btn As Button
                    Dim btnReload As Button
                    Dim btnStop As Button

                    btn = New Button
                    AddHandler btn.Click, AddressOf btn_Click
                    Dim uPType As eUploadType = CType(.Rows(iCtlRow).UserData, clsUploadData).Segment

                    ' The key is the grid row number plus the action, e.g. row 3 gives "3START",
                    ' "3STOP" and "3RELOAD". The last argument is True for Start and False for
                    ' Stop and Reload.
                    m_buttons.Add(New HostedButton(cfgAllTrades, btn, iCtlRow, iStartCol, uPType, "Start", True), iCtlRow.ToString + "START")
                    btnStop = New Button
                    AddHandler btnStop.Click, AddressOf btn_Click
                    m_buttons.Add(New HostedButton(cfgAllTrades, btnStop, iCtlRow, iStopCol, uPType, "Stop", False), iCtlRow.ToString + "STOP")
                    btnReload = New Button
                    AddHandler btnReload.Click, AddressOf btn_Click
                    m_buttons.Add(New HostedButton(cfgAllTrades, btnReload, iCtlRow, iReloadCol, uPType, "Reload", False), iCtlRow.ToString + "RELOAD")
                Next
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region

#Region "Set Grid"
    Private Sub SetGrid()
        Try
            With cfgAllTrades
                ' Each entry gives name and caption, data type, an index, width, whether editable,
                ' whether visible and format; the loop reads every field except the index.
                Dim aryHeader(,) As Object = _
                                {{cSegment, GetType(String), 0, 35, False, True, ""}, _
                                {cIMG, GetType(Image), 3, 20, False, True, ""}, _
                                 {cFileName, GetType(String), 1, 122, True, True, ""}, _
                                  {cStartTrade, GetType(String), 2, 74, True, True, ""}, _
                               {cStop, GetType(String), 3, 20, True, True, ""}, _
                               {cReloadTrade, GetType(String), 3, 74, True, True, ""}, _
                               {cNoOfTrade, GetType(String), 5, 118, False, True, ""}}

                .Cols.Count = aryHeader.GetUpperBound(0) + 1
                For iCtlCol As Integer = 0 To aryHeader.GetUpperBound(0)
                    With .Cols(iCtlCol)
                        .Name = aryHeader(iCtlCol, 0)
                        .Caption = aryHeader(iCtlCol, 0)
                        .DataType = aryHeader(iCtlCol, 1)
                        .Width = aryHeader(iCtlCol, 3)
                        .AllowEditing = aryHeader(iCtlCol, 4)
                        .Visible = aryHeader(iCtlCol, 5)
                        .Format = aryHeader(iCtlCol, 6)
                    End With
                Next
                ' Every Format in the table above is empty, so each column ends up left-aligned;
                ' only the format "#0 ;(#0)" would right-align a column.
                For iCtlCol As Integer = 0 To .Cols.Count - 1
                    If .Cols(iCtlCol).Format = "#0 ;(#0)" Then
                        .Cols(iCtlCol).TextAlign = TextAlignEnum.RightCenter
                    Else
                        .Cols(iCtlCol).TextAlign = TextAlignEnum.LeftCenter
                    End If
                Next
                'Color Assignments

                .BackColor = System.Drawing.Color.MintCream
                .Cols(cFileName).Style.BackColor = System.Drawing.Color.Beige
                .Cols(cSegment).Style.BackColor = System.Drawing.Color.GhostWhite
                .Cols(cNoOfTrade).Style.BackColor = System.Drawing.Color.Azure
                .Styles.Fixed.BackColor = System.Drawing.Color.DarkSeaGreen
                'Set font to bold
                Dim Font As New Font("Tahoma", 8, FontStyle.Bold)
                .Styles.Fixed.Font = Font
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Private Sub SetUpMsgsGrid()
        Try
            With cfgMsgs
                ' Uses the same layout as SetGrid: name, type, index, width, editable, visible and
                ' format. Width 1000 gives the message column room for long text.
                Dim aryHeader(,) As Object = _
                 {{cDT, GetType(String), 0, 150, False, True, ""}, _
                  {cACTBY, GetType(String), 1, 100, False, True, ""}, _
                {cMSG, GetType(String), 2, 1000, False, True, ""}}

                .Cols.Count = aryHeader.GetUpperBound(0) + 1
                For iCtlCol As Integer = 0 To aryHeader.GetUpperBound(0)
                    With .Cols(iCtlCol)
                        .Name = aryHeader(iCtlCol, 0)
                        .Caption = aryHeader(iCtlCol, 0)
                        .DataType = aryHeader(iCtlCol, 1)
                        .Width = aryHeader(iCtlCol, 3)
                        .AllowEditing = aryHeader(iCtlCol, 4)
                        .Visible = aryHeader(iCtlCol, 5)
                        .Format = aryHeader(iCtlCol, 6)
                    End With
                Next
                For iCtlCol As Integer = 0 To .Cols.Count - 1
                    If .Cols(iCtlCol).Format = "#0 ;(#0)" Then
                        .Cols(iCtlCol).TextAlign = TextAlignEnum.RightCenter
                    Else
                        .Cols(iCtlCol).TextAlign = TextAlignEnum.LeftCenter
                    End If
                Next
                Dim Font As New Font("Tahoma", 8, FontStyle.Bold)
                .Styles.Fixed.Font = Font
                .Styles.Fixed.BackColor = System.Drawing.Color.LightBlue
                'show only one line in msg grid
                .Rows.Count = 1
                ' The context menu on the log grid is what offers the Save to Excel action handled
                ' above.
                cfgMsgs.ContextMenuStrip = cmnuMsges
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
#End Region

#Region "Control Update"

    Private Sub UpdBtnPosn()
        Try
            For Each mbtn As HostedButton In m_buttons
                ' Each HostedButton moves its own control to match its cell's current rectangle.
                mbtn.UpdatePosition()
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

#Region "Populate data"

    Public Sub PopulateData()
        Try
            Dim sSql As String
            Dim oDR As DataTable
            Dim oADO As New ClassLibrary.clsADO
            Dim sColor As Color
            Dim bAllTradeUploaded As Boolean
            Dim objUpLoader As clsUploadData
            ' Clearing the map lets PopulateData run again without Hashtable.Add throwing for
            ' segments already present.
            m_htinfo.Clear()
            sSql = "SELECT FileType, FileName,FileGroup,Segment, TableName, Description, Fields, IgnoreFirstLine , " & _
                    "  Separator,  PreSP, PostSP FROM TradeMasterImport WITH (NOLOCK)  ORDER BY sequence"
            oDR = oADO.GetDataTable(sSql, g_sConnStr)
            ' Removes all data rows, keeping the fixed header rows, before the rows are rebuilt
            ' from the table.
            cfgAllTrades.Rows.Count = cfgAllTrades.Rows.Fixed
            ReDim Preserve objCls(oDR.Rows.Count - 1)
            If oDR IsNot Nothing Then
                ' The loop writes to row iDRCtr + 1, which is the row just added only when the
                ' grid has one fixed row. Records arrive ordered by the sequence column, and that
                ' order sets the grid row order.
                For iDRCtr As Integer = 0 To oDR.Rows.Count - 1
                    objUpLoader = New clsUploadData
                    objUpLoader.Update(oDR.Rows(iDRCtr).Item("FileName").ToString)
                    objUpLoader.FileType = oDR.Rows(iDRCtr).Item("FileType").ToString
                    objUpLoader.FileGroup = oDR.Rows(iDRCtr).Item("FileGroup").ToString
                    ' The same Segment column is cast to two enums: eUploadType, used for the map
                    ' and button dispatch, and ExchSegment, passed to the worker.
                    objUpLoader.Segment = CType(oDR.Rows(iDRCtr).Item("Segment"), eUploadType)
                    objUpLoader.Seg = CType(oDR.Rows(iDRCtr).Item("Segment"), ExchSegment)
                    objUpLoader.TableName = oDR.Rows(iDRCtr).Item("TableName").ToString.Trim.ToUpper
                    objUpLoader.Description = oDR.Rows(iDRCtr).Item("Description").ToString
                    objUpLoader.Fields = oDR.Rows(iDRCtr).Item("Fields").ToString
                    ' IgnoreFirstLine is stored twice: once as the raw column value and once
                    ' converted to an integer line count for IgnoreTopLines.
                    objUpLoader.IgnoreFirstLine = oDR.Rows(iDRCtr).Item("IgnoreFirstLine")
                    objUpLoader.IgnoreTopLines = Conv2Int(oDR.Rows(iDRCtr).Item("IgnoreFirstLine"))
                    objUpLoader.Separator = oDR.Rows(iDRCtr).Item("Separator").ToString
                    objUpLoader.PreSP = oDR.Rows(iDRCtr).Item("PreSP").ToString
                    objUpLoader.PostSP = oDR.Rows(iDRCtr).Item("PostSP").ToString
                    cfgAllTrades.Rows.Add()
                    cfgAllTrades.Rows(iDRCtr + 1).Item(cSegment) = oDR.Rows(iDRCtr).Item("FileType").ToString
                    cfgAllTrades.Rows(iDRCtr + 1).Item(cFileName) = objUpLoader.ShortPath
                    cfgAllTrades.Rows(iDRCtr + 1).Item(cNoOfTrade) = 0
                    cfgAllTrades.Rows(iDRCtr + 1).UserData = objUpLoader
                    ' If two records share a Segment, Hashtable.Add throws; the Catch then ends
                    ' loading and the remaining records get no row.
                    m_htinfo.Add(objUpLoader.Segment, iDRCtr + 1)
                    ' The worker gets the grid row number (iDRCtr + 1) as its Row, which the event
                    ' handlers later use to find the trade-count cell.
                    objCls(iDRCtr) = New ClsTrades(objUpLoader.Segment, objUpLoader.FullPath, iDRCtr + 1, False, objUpLoader.Seg)
                    objCls(iDRCtr).TradeUploaded = 0
                    ' TradeUploaded was just set to 0, so this test is False and every row starts
                    ' with a red dot.
                    bAllTradeUploaded = IIf(Not objCls(iDRCtr) Is Nothing AndAlso objCls(iDRCtr).TradeUploaded = 1, True, False)
                    sColor = IIf(bAllTradeUploaded = True, Drawing.Color.Green, Drawing.Color.Red)
                    CreateImagesInGrid(sColor, iDRCtr)
                Next iDRCtr
                ' The third argument is extra space added to each auto-sized column.
                cfgAllTrades.AutoSizeCols(0, cfgAllTrades.Cols.Count - 1, 3)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub UpdateFileNameInDataBase(ByVal sFullpath As String, ByVal sFiletype As String, ByVal sFilegroup As String)
        Try
            Dim oADO As New ClassLibrary.clsADO
            Dim sSql As String
            ' Single quotes are doubled so the path fits inside a SQL string literal, e.g. ab'c
            ' becomes ab''c. Only FileType selects the row, so every record with that FileType
            ' gets the new path.
            sSql = "UPDATE TradeMasterImport SET FileName='" & Replace(sFullpath, "'", "''") & "' WHERE FileType='" & Replace(sFiletype, "'", "''") & "'"
            oADO.ExecuteNonQuery(sSql, g_sConnStr)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region

#Region "Private Functions"

    Private Function GetCellImage(ByVal Rect As Rectangle, ByVal Fillcolor As Color) As Image
        Try
            ' The dot's diameter is the smaller side of the cell, capped at 15 pixels; a 20 x 18
            ' cell gives a 15 x 15 bitmap.
            Dim r As Integer = Math.Min(Math.Min(Rect.Width, Rect.Height), 15)
            Rect = New Rectangle(0, 0, r, r)
            Dim bmp As New Bitmap(Rect.Width, Rect.Height)
            Dim ldg As Graphics
            Dim LineColor As Color
            ldg = Graphics.FromImage(bmp)
            ldg.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' The drawing box is shrunk by one pixel so the ellipse's right and bottom outline
            ' stay inside the bitmap.
            Rect = New Rectangle(0, 0, Rect.Width - 1, Rect.Height - 1)
            Using br As New SolidBrush(Fillcolor)
                ldg.FillEllipse(br, Rect)
            End Using
            ' The outline is the fill color at 20% of each channel, e.g. Green (0,128,0) gives
            ' (0,26,0) and Red (255,0,0) gives (51,0,0).
            LineColor = Color.FromArgb(CInt(0.2 * Fillcolor.R), CInt(0.2 * Fillcolor.G), CInt(0.2 * Fillcolor.B))
            Using pn As New Pen(LineColor)
                ldg.DrawEllipse(pn, Rect)
            End Using
            ldg.Dispose()
            Return bmp
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Maps each upload type to the two-letter code passed to StartReloadTrades; any type not
    ''' listed gives an empty string.
    ''' </summary>
    Private Function GetSegmentForReloadTrade(ByVal UploadType As eUploadType) As String
        Dim newSegment As String = String.Empty
        Try
            Select Case UploadType
                Case eUploadType.NSE
                    Return "TN"
                Case eUploadType.NSEFO
                    Return "TD"
                Case eUploadType.NSECurrency
                    Return "TU"
                Case eUploadType.MCX
                    Return "TM"
                Case eUploadType.MCXCurrency
                    Return "TX"
                Case eUploadType.NCDEX
                    Return "TE"
            End Select
        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
        Return newSegment
    End Function

    ''' <summary>
    ''' Gives the label shown in the log. Each label ends in a space, so it can be joined directly
    ''' to a trimmed message; a type not listed gives an empty label.
    ''' </summary>
    Private Function GetSegment(ByVal UploadType As eUploadType) As String
        Dim newSegment As String = String.Empty
        Try
            Select Case UploadType
                Case eUploadType.NSE
                    Return "NSE "
                Case eUploadType.NSEFO
                    Return "NSE FNO "
                Case eUploadType.NSECurrency
                    Return "NSE Currency "
                Case eUploadType.MCX
                    Return "MCX "
                Case eUploadType.MCXCurrency
                    Return "MCX Currency "
                Case eUploadType.NCDEX
                    Return "NCDEX "
            End Select
        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
        Return newSegment
    End Function
#End Region

#Region "Common Funcitons"

    Public Sub SaveExcel(ByVal Grid As C1.Win.C1FlexGrid.C1FlexGrid)
        Try
            Dim sfd As New SaveFileDialog()
            ' The dialog opens in a FileData folder under the application folder, which is created
            ' if it does not exist.
            Dim strPath As String = Application.StartupPath & "\" & "FileData"
            sfd.InitialDirectory = strPath
            If Not Directory.Exists(strPath) Then
                Directory.CreateDirectory(strPath)
            End If

            sfd.DefaultExt = ".xls"
            sfd.Title = "Save As Excel"
            sfd.Filter = "Excel files (*.xls)|*.xls"

            If sfd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim iParts As Integer
                Dim strFilepart As String
                Dim strFileExt As String
                Dim iCtr As Integer
                ' Rows are split into blocks of 65535 per file. Rows.Count 70000 gives iParts 1,
                ' so two files are written: rows 1 to 65535 and rows 65536 to 69999.
                iParts = Grid.Rows.Count \ (65535)
                For i As Integer = 0 To iParts
                    ' InStrRev is 1-based, so this keeps the name before the last dot and the next
                    ' line keeps the dot and extension; report.xls becomes report1.xls,
                    ' report2.xls and so on. A name with no dot makes Substring throw, and the
                    ' Catch logs it.
                    strFilepart = sfd.FileName.Substring(0, InStrRev(sfd.FileName, ".") - 1)
                    iCtr = i + 1

                    strFilepart = strFilepart + iCtr.ToString
                    strFileExt = sfd.FileName.Substring(InStrRev(sfd.FileName, ".") - 1)
                    Dim rgReportRange As C1.Win.C1FlexGrid.CellRange = _
                        Grid.GetCellRange(i * (65535) + 1, 0, Math.Min((i + 1) * 65535, Grid.Rows.Count - 1), Grid.Cols.Count - 1)
                    ' The block is selected first because SelectedRowsOnly exports only the
                    ' selected rows; IncludeFixedCells also puts the header in each file.
                    Grid.Select(rgReportRange, False)
                    Grid.SaveExcel(strFilepart + strFileExt, "Sheet1", C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells Or C1.Win.C1FlexGrid.FileFlags.SelectedRowsOnly)
                Next
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

#Region "TCP Server Functions"
    Private Sub StartAllTrades(ByVal UploadType As eUploadType)
        Dim Row As Integer
        Dim objUpLoader As clsUploadData
        Dim RPtr As Integer
        Try
            ' The segment gives the grid row, and worker index Row - 1 follows from PopulateData's
            ' layout.
            Row = m_htinfo.Item(UploadType)
            objUpLoader = cfgAllTrades.Rows(Row).UserData
            If objUpLoader.FullPath <> "" Then
                ' isTradeStop is False on first start and after ReloadDone; it is True after
                ' StopTrades or ErrorOccured, which sends the click to the resume branch below.
                If objCls(Row - 1).isTradeStop = False Then
                    RPtr = Row - 1
                    objCls(RPtr).FileName = objUpLoader.FullPath
                    ' Handlers are removed before being added so that starting again does not
                    ' subscribe twice and run each handler twice per event.
                    RemoveHandler objCls(RPtr).ReloadDone, AddressOf ReloadDone
                    RemoveHandler objCls(RPtr).ErrorOccured, AddressOf ErrorOccured
                    RemoveHandler objCls(RPtr).TradeFileContinuousRead, AddressOf TradeContiuousFileCount
                    RemoveHandler objCls(RPtr).UpdateNoofTradeCount, AddressOf TradeCount
                    AddHandler objCls(RPtr).ReloadDone, AddressOf ReloadDone
                    AddHandler objCls(RPtr).ErrorOccured, AddressOf ErrorOccured
                    AddHandler objCls(RPtr).TradeFileContinuousRead, AddressOf TradeContiuousFileCount
                    AddHandler objCls(RPtr).UpdateNoofTradeCount, AddressOf TradeCount
                    objCls(RPtr).IsErrorOccured = False
                    ' This branch does not change the dot or buttons itself; those change when the
                    ' worker raises UpdateNoofTradeCount, handled by TradeCount.
                    objCls(RPtr).StartTradeReading()
                    objCls(RPtr).TimeInterval = 30000
                    objCls(RPtr).isActive = True
                Else
                    Dim objUploader1 As clsUploadData = cfgAllTrades.Rows(Row).UserData
                    objCls(Row - 1).FileName = objUpLoader.FullPath
                    ' Resuming after a stop reuses the existing reading and restarts it only if
                    ' the worker reports an error.
                    If objCls(Row - 1).IsErrorOccured Then
                        objCls(Row - 1).StartTradeReading()
                    End If
                    objCls(Row - 1).isActive = True
                    objCls(Row - 1).IsErrorOccured = False
                    objCls(Row - 1).isTradeStop = False
                    ' Unlike the first-start branch, resuming updates the log, the dot and the
                    ' buttons directly, leaving only Stop enabled.
                    Call MsgstoGrid(objCls(Row - 1).UploadType, " Trades Started")
                    Dim sColor As Drawing.Color
                    sColor = Drawing.Color.Green
                    CreateImagesInGrid(sColor, Row - 1)
                    EnableDisable(Row.ToString & "START", False)
                    EnableDisable(Row.ToString & "STOP", True)
                    EnableDisable(Row.ToString & "RELOAD", False)
                End If
            Else
                ''Log Message Also
                MsgstoGrid(objCls(Row - 1).UploadType, " Trade File Not Found")
                MsgBox("Please Select File First")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Private Sub StartReloadTrade(ByVal UploadType As eUploadType)
        Try
            Dim Row As Integer
            Row = m_htinfo.Item(UploadType)
            ' The reload is given the segment's two-letter code; completion comes back through the
            ' ReloadDone event.
            objCls(Row - 1).StartReloadTrades(GetSegmentForReloadTrade(UploadType))
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub StopTrades(ByVal UploadType As eUploadType)
        Try
            Dim Row As Integer
            Row = m_htinfo.Item(UploadType)
            ' Only flags are set here; with isTradeStop True, the next Start takes the resume
            ' branch instead of wiring handlers again.
            objCls(Row - 1).isActive = False
            objCls(Row - 1).isTradeStop = True
            Call MsgstoGrid(UploadType, " Trades Stopped")
            Dim sColor As Drawing.Color
            sColor = Drawing.Color.Red
            CreateImagesInGrid(sColor, Row - 1)
            ' After a stop, Start and Reload are enabled and Stop is disabled.
            EnableDisable(Row.ToString & "STOP", False)
            EnableDisable(Row.ToString & "RELOAD", True)
            EnableDisable(Row.ToString & "START", True)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

#Region "Invoking Functions"

    Public Sub CreateImagesInGrid(ByVal Fillcolor As Color, ByVal iExch As Integer)
        Try
            ' Worker events may arrive off the form's thread, so the call is sent back through
            ' Invoke with the same arguments.
            If Me.InvokeRequired = True Then
                Dim d As New dgCreateImgInGrid(AddressOf CreateImagesInGrid)
                Me.Invoke(d, New Object() {Fillcolor, iExch})
            Else
                ' iExch is a zero-based data index; adding the fixed rows gives the grid row, and
                ' the cell's rectangle sizes the dot.
                Dim FixedRow As Integer = cfgAllTrades.Rows.Fixed
                Dim imgCol As Integer = cfgAllTrades.Cols(cIMG).Index
                Dim iRect As Rectangle = cfgAllTrades.GetCellRect(iExch + FixedRow, imgCol)
                cfgAllTrades.SetCellImage(iExch + FixedRow, imgCol, GetCellImage(iRect, Fillcolor))
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Public Sub EnableDisable(ByVal sKey As String, ByVal sNewState As Boolean)
        Try
            If Me.InvokeRequired = True Then
                Dim d As New dgEnableDisable(AddressOf EnableDisable)
                Me.Invoke(d, New Object() {sKey, sNewState})
            Else
                ' The key must match one added in CreateButtonsInParamGrid, such as "2STOP".
                CType(m_buttons(sKey), HostedButton).UpdateState(sNewState)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub MsgstoGrid(ByVal Segment As mdlCommon.eUploadType, ByVal sMsg As String)
        Try
            If Me.InvokeRequired = True Then
                Dim d As New dgMsgstoGrid(AddressOf MsgstoGrid)
                Me.Invoke(d, New Object() {Segment, sMsg})
            Else
                Dim Row As Integer
                cfgMsgs.Redraw = False
                ' Keeps the log to 100 rows: when it reaches 101 rows, row 100 is removed before a
                ' new one goes in.
                If cfgMsgs.Rows.Count >= 101 Then
                    cfgMsgs.RemoveItem(100)
                End If
                Row = cfgMsgs.Rows.Fixed
                ' New messages go in just below the header, so the newest is at the top.
                cfgMsgs.Rows.Insert(Row)
                Dim strdate As String = Date.Now.ToString("dd/MM/yyyy HH:mm:ss:ffff")
                With cfgMsgs
                    .Item(Row, cDT) = strdate
                    .Item(Row, cACTBY) = GetSegment(Segment)
                    ' The label is also joined to the trimmed message, e.g. NSE with " Trades
                    ' Started" gives "NSE Trades Started".
                    .Item(Row, cMSG) = GetSegment(Segment) + sMsg.Trim
                End With
                cfgMsgs.Redraw = True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

#Region "Trade Related Event"
    ''' <summary>
    ''' Row in these handlers is the worker index; the grid row is objCls(Row).Row and the button
    ''' keys use Row + 1.
    ''' </summary>
    Private Sub ErrorOccured(ByVal Row As Integer)
        Try
            MsgstoGrid(objCls(Row).UploadType, "Error Occured")
            objCls(Row).isActive = False
            ' Marking the worker stopped means a later Start takes the resume branch.
            objCls(Row).isTradeStop = True
            cfgAllTrades.Rows(objCls(Row).Row).Item(cNoOfTrade) = 0
            Dim sColor As Drawing.Color
            sColor = Drawing.Color.Red
            CreateImagesInGrid(sColor, Row)
            ' Only Reload stays enabled, so after an error the user must reload before starting
            ' again; ReloadDone then re-enables Start.
            EnableDisable((Row + 1).ToString & "START", False)
            EnableDisable((Row + 1).ToString & "STOP", False)
            EnableDisable((Row + 1).ToString & "RELOAD", True)
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Private Sub ReloadDone(ByVal Row As Integer)
        Try
            Dim objUpLoader As clsUploadData = cfgAllTrades.Rows(Row + 1).UserData
            ' A modal message names the segment; the log entry and flag resets below run only
            ' after it is closed.
            MsgBox("Please Upload " + objUpLoader.Segment.ToString())
            MsgstoGrid(objCls(Row).UploadType, "Trades  Reload Complete")
            objCls(Row).isActive = False
            ' Clearing isTradeStop sends the next Start through the first-start branch, which
            ' wires handlers again and calls StartTradeReading.
            objCls(Row).isTradeStop = False
            objCls(Row).TradeUploaded = 0
            cfgAllTrades.Rows(objCls(Row).Row).Item(cNoOfTrade) = 0
            ' Stop is not changed here; only Start is enabled and Reload disabled.
            EnableDisable((Row + 1).ToString & "START", True)
            EnableDisable((Row + 1).ToString & "RELOAD", False)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub TradeCount(ByVal iCount As Int64, ByVal Row As Integer)

        Try
            ' Counts are ignored while the worker reports an error. Otherwise the count is shown,
            ' the dot turns green, and each event adds a " Trades Started" log line.
            If objCls(Row).IsErrorOccured = False Then
                cfgAllTrades.Rows(objCls(Row).Row).Item(cNoOfTrade) = iCount.ToString
                Call MsgstoGrid(objCls(Row).UploadType, " Trades Started")
                Dim sColor As Drawing.Color
                sColor = Drawing.Color.Green
                CreateImagesInGrid(sColor, Row)
                EnableDisable((Row + 1).ToString & "START", False)
                EnableDisable((Row + 1).ToString & "STOP", True)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Private Sub TradeContiuousFileCount(ByVal iCount As Int64, ByVal Row As Integer)
        Try

            ' Adds the new count to the cell's current value, e.g. a cell of "120" and iCount 5
            ' give "125".
            cfgAllTrades.Rows(objCls(Row).Row).Item(cNoOfTrade) = (Text2Long(cfgAllTrades.Rows(objCls(Row).Row).Item(cNoOfTrade)) + iCount).ToString

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
#End Region

End Class
