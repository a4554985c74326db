' Imports one data file for a single file group. On load, the group's FileImport settings are read
' into a clsUploadData object kept in the Tag of the file-name box, and the expected column layout
' from uploadFileFormat is shown in a grid. Picking a file passes the new path through m_sFilePath
' to UpdateXtbTag, which refreshes the box, its tooltip and the grid. Import checks the extension
' against the stored filter, logs Started, loads the file through clsUploadFile by a route chosen
' for the group, then logs Success or Failed. On closing, a changed path is written back to
' FileImport and FileImportnew.
Imports C1.Win.C1FlexGrid
Imports System.IO
Imports ClassLibrary

Public Class frmFileImport1

#Region "Initialisation Tasks"

    ''' <summary>
    ''' Declared WithEvents, so each new clsUploadFile assigned here takes over the UpdateStatus
    ''' handler, and status messages from the running import reach lblStatus.
    ''' </summary>
    Private WithEvents objUploadFile As clsUploadFile
    ''' <summary>
    ''' Set once in the constructor. It selects the FileImport rows to load, the import branch in
    ''' btnImport_Click and the row updated on close.
    ''' </summary>
    Private m_sFileGroup As String
    ''' <summary>
    ''' Hand-off value: SetUpXTBTag and the FilePath setter store a path here, and UpdateXtbTag
    ''' reads it, so it must be set before UpdateXtbTag is called.
    ''' </summary>
    Private m_sFilePath As String
    Private m_MDIMenuItem As ToolStripMenuItem

    Public ReadOnly Property FileGroup() As String
        Get
            Return m_sFileGroup
        End Get
    End Property

    Private WriteOnly Property FilePath() As String
        Set(ByVal value As String)
            m_sFilePath = value
        End Set
    End Property

    Public Property MDIMenuItem() As ToolStripMenuItem
        Get
            Return m_MDIMenuItem
        End Get
        Set(ByVal Value As ToolStripMenuItem)
            m_MDIMenuItem = Value
        End Set
    End Property

    ''' <summary>
    ''' Errors from InitializeComponent are logged, not rethrown, so the caller still gets a form
    ''' object.
    ''' </summary>
    Public Sub New(ByVal sFileGroup As String)
        Try

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            m_sFileGroup = sFileGroup
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog opens in the folder and with the filter of the current settings. Only on OK is
    ''' the path stored and the same clsUploadData object updated in place; cancelling leaves the
    ''' Tag unchanged.
    ''' </summary>
    Private Sub btnOpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenFile.Click
        Try
            Dim ofdFile As New OpenFileDialog
            Dim oUploadData As clsUploadData

            oUploadData = xtbFileName.Tag
            If Not oUploadData Is Nothing Then
                ofdFile.InitialDirectory = oUploadData.Folder
                ofdFile.Filter = oUploadData.Filter
            Else
                oUploadData = New clsUploadData
            End If

            If ofdFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Must come before UpdateXtbTag, which reads the path from m_sFilePath rather than
                ' from a parameter.
                FilePath = ofdFile.FileName
                UpdateXtbTag(oUploadData)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim oLogData As clsUploadData = Nothing
        Try
            Dim oUploadData As clsUploadData
            Dim sSplit() As String
            Dim sExtn() As String
            Dim dt As DataTable
            Dim sCol As String
            Dim bValid As Boolean
            Dim objADO As ClassLibrary.clsADO

            ' Buttons stay disabled and the wait cursor stays on for the whole import; the Finally
            ' block restores them on every path.
            btnImport.Enabled = False
            btnClose.Enabled = False
            Me.Cursor = Windows.Forms.Cursors.WaitCursor

            ' If the Tag is Nothing (no FileImport row was loaded), the Filter access below throws
            ' before oLogData is set, so only ErrorLog runs and no upload log entry is written.
            oUploadData = xtbFileName.Tag
            ' The last element is the text after the final dot. For "trade.v2.csv" the
            ' extension checked is "csv". A name with no dot is compared whole.
            sSplit = xtbFileName.Text.Trim.Split(".")
            ' Each "|" piece is compared from its third character on. With the filter "*.csv|*.*"
            ' the pieces give "csv" and "*"; "*" accepts any file, otherwise the match must be
            ' exact and is case-sensitive, so "CSV" does not match "csv". A piece shorter than two
            ' characters makes Substring throw.
            sExtn = oUploadData.Filter.Split("|")
            bValid = False

            For i As Integer = 0 To sExtn.GetUpperBound(0)
                If sExtn(i).Substring(2, sExtn(i).Length - 2) = "*" Then
                    bValid = True
                    Exit For
                End If
                If sSplit(sSplit.GetUpperBound(0)).ToString.Trim = sExtn(i).Substring(2, sExtn(i).Length - 2) Then
                    bValid = True
                    Exit For
                End If
            Next

            If bValid Then

                ' "Started" is written before any branch runs. If a later step throws, the Catch
                ' block writes a "Failed" entry and tells the user.
                UTIL.mdlCommon.CreateUploadLog(oUploadData.FileName, oUploadData.FileGroup, g_sConnStr, "Started")
                ' oUploadData is declared inside the Try, so this copy is what lets the Catch
                ' block reach the file's details.
                oLogData = oUploadData

                If m_sFileGroup = "NSEBSEMapping" Then
                    lblStatus.Text = oUploadData.Description & " - Processing NSE BSE Mapping"
                    lblStatus.Refresh()
                    ' This group passes an explicit column list; all other groups pass "*".
                    sCol = "ISIN, NSESymbol, Series, BSESymbol, ScripCode, Active, AorZCat,LDCode"
                    objUploadFile = New clsUploadFile(sCol, oUploadData.TableName, oUploadData.Description, oUploadData.FullPath, g_sConnStr, oUploadData.Seg, ",", oUploadData.IgnoreFirstLine, False, , oUploadData.IgnoreTopLines)
                    ' This group and TradenseFNO read the file into a DataTable and hand it to a
                    ' stored procedure through SaveThruXML, giving the table name, procedure and
                    ' parameter for the group, instead of using FileToTable. Success is logged
                    ' only if both calls return.
                    dt = objUploadFile.FileToDT()
                    dt.TableName = "ISINMasterData"
                    SaveThruXML(dt, "Proc_UpdateISINMasterXML", "@ISINMasterData")
                    UTIL.mdlCommon.CreateUploadLog(oUploadData.FileName, oUploadData.FileGroup, g_sConnStr, "Success")
                    lblStatus.Text = oUploadData.Description & " - Uploaded successfully"
                    lblStatus.Refresh()

                    MsgBox("Done")
                ElseIf m_sFileGroup = "CustMast" Then

                    objADO = New ClassLibrary.clsADO()
                    ' CUSTOMERMASTERUPLOAD is emptied before every load. This runs after Started
                    ' is logged, so a failure here is recorded as Failed.
                    objADO.ExecuteNonQuery("DELETE FROM CUSTOMERMASTERUPLOAD", g_sConnStr)

                    lblStatus.Text = oUploadData.Description & " - Processing Customer Master"
                    lblStatus.Refresh()
                    sCol = "*"

                    ' Unlike the other branches, header skipping is fixed to False and
                    ' IgnoreTopLines is not passed, so the stored IgnoreFirstLine setting has no
                    ' effect for this group.
                    objUploadFile = New clsUploadFile(sCol, oUploadData.TableName, oUploadData.Description, oUploadData.FullPath, g_sConnStr, oUploadData.Seg, ",", False, False)
                    ' A False result is logged as Failed without a message box; only an exception
                    ' shows one.
                    If objUploadFile.FileToTable() Then
                        lblStatus.Text = oUploadData.Description & " - Uploaded successfully"
                        lblStatus.Refresh()
                        UTIL.mdlCommon.CreateUploadLog(oUploadData.FileName, oUploadData.FileGroup, g_sConnStr, "Success")

                    Else
                        lblStatus.Text = oUploadData.Description & " - Upload failed"
                        lblStatus.Refresh()
                        UTIL.mdlCommon.CreateUploadLog(oUploadData.FileName, oUploadData.FileGroup, g_sConnStr, "Failed")
                    End If

                ElseIf m_sFileGroup = "TradenseFNO" Then

                    lblStatus.Text = oUploadData.Description & " - Processing Trades FNO"
                    lblStatus.Refresh()
                    sCol = "*"
                    objUploadFile = New clsUploadFile(sCol, oUploadData.TableName, oUploadData.Description, oUploadData.FullPath, g_sConnStr, oUploadData.Seg, ",", oUploadData.IgnoreFirstLine, False, , oUploadData.IgnoreTopLines)
                    dt = objUploadFile.FileToDT()
                    dt.TableName = "TradesFNOData"
                    SaveThruXML(dt, "Proc_UpdateTradesFNOXML", "@TradesFNOData")
                    UTIL.mdlCommon.CreateUploadLog(oUploadData.FileName, oUploadData.FileGroup, g_sConnStr, "Success")
                    lblStatus.Text = oUploadData.Description & " - Uploaded successfully"
                    lblStatus.Refresh()

                    MsgBox("Done")
                Else


                    ' Default route for every other group: FileToTable loads the file using the
                    ' stored header settings.
                    objUploadFile = New clsUploadFile("*", oUploadData.TableName, oUploadData.Description, oUploadData.FullPath, g_sConnStr, oUploadData.Seg, ",", _
                                                       oUploadData.IgnoreFirstLine, False, , oUploadData.IgnoreTopLines)


                    If objUploadFile.FileToTable() Then
                        lblStatus.Text = oUploadData.Description & " - Uploaded successfully"
                        lblStatus.Refresh()
                        UTIL.mdlCommon.CreateUploadLog(oUploadData.FileName, oUploadData.FileGroup, g_sConnStr, "Success")
                    Else
                        lblStatus.Text = oUploadData.Description & " - Upload failed"
                        lblStatus.Refresh()
                        UTIL.mdlCommon.CreateUploadLog(oUploadData.FileName, oUploadData.FileGroup, g_sConnStr, "Failed")

                    End If
                End If
            Else
                MsgBox("Improper extension")
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Nothing here means the error came before Started was logged, for example from a
            ' missing Tag. The inner Try keeps a logging error from preventing the status text and
            ' message.
            If Not oLogData Is Nothing Then
                Try
                    UTIL.mdlCommon.CreateUploadLog(oLogData.FileName, oLogData.FileGroup, g_sConnStr, "Failed")
                Catch exLog As Exception
                    ErrorLog(exLog)
                End Try
                lblStatus.Text = oLogData.Description & " - Upload failed"
                lblStatus.Refresh()
                MsgBox(oLogData.Description & " - Upload failed")
            End If
        Finally
            ' Runs on every path, including the improper-extension and exception cases, so the
            ' form is usable again.
            Me.Cursor = Windows.Forms.Cursors.Default
            btnClose.Enabled = True
            btnImport.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Only the "SN" group re-enables this menu item on g_oMDIRiskPert; other groups change nothing
    ''' here.
    ''' </summary>
    Private Sub frmFileImport_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If m_sFileGroup = "SN" Then
            g_oMDIRiskPert.mnuMast_SPANImport_NSEFNO.Enabled = True
        End If
    End Sub

    Private Sub frmFileImport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim objADO As New ClassLibrary.clsADO
            Dim sSql As String
            Dim xUploadData As clsUploadData

            ' Get the updated filename in the xtb box and save it in the FileImport table
            xUploadData = xtbFileName.Tag

            ' Changed decides whether anything is written. When the Tag is Nothing this line
            ' throws, the error is logged and the form still closes.
            If xUploadData.Changed Then
                ' The same path is written to both FileImport and FileImportnew for this group.
                ' Single quotes are doubled so a path containing an apostrophe stays inside the
                ' SQL literal. Load reads only FileImport.
                sSql = "UPDATE FileImport " & _
                       "SET FileName='" & Replace(xUploadData.FullPath, "'", "''") & "' " & _
                       "WHERE FileGroup='" & Replace(m_sFileGroup, "'", "''") & "'"
                objADO.ExecuteNonQuery(sSql, g_sConnStr)

                sSql = "UPDATE FileImportnew " & _
                       "SET FileName='" & Replace(xUploadData.FullPath, "'", "''") & "' " & _
                       "WHERE FileGroup='" & Replace(m_sFileGroup, "'", "''") & "'"
                objADO.ExecuteNonQuery(sSql, g_sConnStr)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmFileImport1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Chr(27) is Escape, so Esc closes the form just as btnClose does.
            If e.KeyChar = Chr(27) Then
                Me.Close()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmFileImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ColorForm(Me)
            SetUpXTBTag()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub objUploadFile_UpdateStatus(ByVal sStatus As String) Handles objUploadFile.UpdateStatus
        Try
            lblStatus.Text = sStatus
            lblStatus.Refresh()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the settings from m_sFilePath, shows ShortPath in the box and FullPath in its
    ''' tooltip, stores the object back in the Tag and reloads the format grid for its TableName.
    ''' </summary>
    Private Sub UpdateXtbTag(ByVal oUploadData As clsUploadData)
        Try
            oUploadData.Update(m_sFilePath)
            Me.ToolTip1.SetToolTip(Me.xtbFileName, oUploadData.FullPath)
            xtbFileName.Tag = oUploadData
            xtbFileName.Text = oUploadData.ShortPath
            uploadfileFormat(oUploadData)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub SetUpXTBTag()
        Dim dt As DataTable
        Dim objADO As ClassLibrary.clsADO
        Dim sSql As String
        Dim oUploadData As clsUploadData

        Try
            objADO = New ClassLibrary.clsADO
            ' One clsUploadData is built per FileImport row in sequence order, but each
            ' UpdateXtbTag call replaces the Tag. With several rows, the last one is the one used
            ' for import and saving.
            sSql = "SELECT FileType, FileName, TableName, Description,FileType,Extensions FROM FileImport WITH (NOLOCK) " & _
                   "WHERE FileGroup='" & Replace(m_sFileGroup, "'", "''") & "'" & _
                   " ORDER BY sequence"
            dt = objADO.GetDataTable(sSql, g_sConnStr)

            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    For i As Integer = 0 To dt.Rows.Count - 1
                        oUploadData = New clsUploadData
                        m_sFilePath = dt.Rows(i).Item("FileName").ToString
                        oUploadData.Update(m_sFilePath)
                        oUploadData.TableName = dt.Rows(i).Item("TableName").ToString
                        oUploadData.Description = dt.Rows(i).Item("Description").ToString
                        ' FileGroup on the upload object comes from the FileType column, not from
                        ' m_sFileGroup. The upload log records this value, while the close-time
                        ' UPDATE uses m_sFileGroup.
                        oUploadData.FileGroup = dt.Rows(i).Item("FileType").ToString
                        oUploadData.Filter = dt.Rows(i).Item("Extensions").ToString
                        UpdateXtbTag(oUploadData)
                    Next
                Else
                    ' With no rows, or no table returned, no upload settings are stored in the
                    ' Tag.
                    MsgBox("File Upload not found")
                End If

            Else
                MsgBox("File Upload not found")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the expected file layout transposed: grid column 0 holds labels, and each active
    ''' uploadFileFormat row for the table becomes one grid column, with name, max length and data
    ''' type in rows 0 to 2.
    ''' </summary>
    Private Sub uploadfileFormat(ByVal oUploadData As clsUploadData)

        Dim dt As DataTable
        Dim objADO As ClassLibrary.clsADO
        Dim sql As String
        Dim sTableName As String

        Try

            sTableName = oUploadData.TableName
            objADO = New ClassLibrary.clsADO
            sql = "SELECT ColumnName,MaxLength,DataType FROM uploadFileFormat WHERE TableName='" & Replace(sTableName, "'", "''") & "' AND Active=1"
            dt = objADO.GetDataTable(sql, g_sConnStr)

            If Not IsNothing(dt) Then
                With cfgFileFormat

                    ' Writes the query's column headings (ColumnName, MaxLength, DataType) down
                    ' column 0 as row labels.
                    For i As Int16 = 0 To dt.Columns.Count - 1
                        .Item(i, 0) = dt.Columns(i).ColumnName
                    Next

                End With
            Else

            End If

            If Not IsNothing(dt) Then
                lblFileFormat.Visible = True
                ' Height is set to 197 to make room for the grid; the width is kept.
                Me.Size = New System.Drawing.Size(Me.Size.Width, 197)
                With cfgFileFormat
                    .Visible = True
                    .Redraw = True
                    .Rows.Fixed = 1
                    .Rows.Count = 3
                    ' One column per format row plus the label column. For example, three active
                    ' format rows give four grid columns; with no active rows the grid shows only
                    ' the labels.
                    .Cols.Count = dt.Rows.Count + 1
                End With
                With cfgFileFormat
                    If dt.Rows.Count > 0 Then
                        For i As Int16 = 0 To dt.Rows.Count - 1
                            .Item(0, i + 1) = dt.Rows(i).Item(0).ToString
                            .Item(1, i + 1) = dt.Rows(i).Item(1).ToString
                            .Item(2, i + 1) = dt.Rows(i).Item(2).ToString
                        Next
                    End If
                    ' Left-aligns row 1, which holds the MaxLength values.
                    .Rows(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
                End With
            Else

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Class
