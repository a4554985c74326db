' Dialog that edits how a C1FlexGrid looks: header, body and alternate-row colours, fonts, line
' colours and strengths, up and down colours, grid-line directions and resizing mode. Load copies
' the clsGridSettings held in GridSettings into the controls through ShowOnForm. Edits live in the
' swatch text boxes' BackColor and Font, and when chkPreview is ticked they are also pushed live
' onto c1fgGrid. Save2GridSetting writes the controls back into the settings object on Apply, on
' OK when m_bDirty is set, and when preview is switched on. m_bInitialising mutes some handlers
' while the designer code runs, and each method logs its exceptions through ErrorLog instead of
' raising them.
Imports ClassLibrary

Public Class frmGridSettings
    ''' <summary>
    ''' The settings object being edited: ShowOnForm reads it during Load and Save2GridSetting
    ''' overwrites its styles, so it has to be assigned before the form is shown.
    ''' </summary>
    Private m_GridSettings As clsGridSettings
    Property GridSettings() As clsGridSettings
        Get
            Return m_GridSettings
        End Get
        Set(ByVal Value As clsGridSettings)
            m_GridSettings = Value
        End Set
    End Property

    ''' <summary>
    ''' True only while InitializeComponent runs, so the preview and thickness handlers ignore
    ''' values set by the designer code.
    ''' </summary>
    Private m_bInitialising As Boolean
    Private m_sUserId As String
    Property UserID() As String
        Get
            Return m_sUserId
        End Get
        Set(ByVal Value As String)
            m_sUserId = Value
            ' Forwarding here means a later assignment of UserID still reaches m_objSettings,
            ' which the constructor could only give the unassigned value.
            m_objSettings.UserId = Value
        End Set
    End Property

    Private m_objSettings As New clsSettings
    ''' <summary>
    ''' Set by every editing handler; btnOk reads it to decide whether to save, and Apply does not
    ''' clear it.
    ''' </summary>
    Private m_bDirty As Boolean = False

    ReadOnly Property Dirty() As Boolean
        Get
            Return m_bDirty
        End Get
    End Property

    Sub New()
        MyBase.New()
        Try

            ' This call is required by the Windows Form Designer.
            m_bInitialising = True
            InitializeComponent()
            m_bInitialising = False

            ' Add any initialization after the InitializeComponent() call.
            m_objSettings.ParentForm = Me
            ' At this point m_sUserId has not been assigned yet, so the real id only arrives
            ' through the UserID setter.
            m_objSettings.UserId = m_sUserId
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#Region " Form Methods "
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Try
            ' The save must come before ApplySettings2Grid so the preview is built from the
            ' current control values rather than the previously stored ones.
            Save2GridSetting()
            ApplySettings2Grid(c1fgGrid, m_GridSettings, False)
            btnApply.Enabled = False
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            ' When nothing was edited, m_GridSettings is left exactly as it was loaded or last
            ' applied.
            If m_bDirty Then
                Save2GridSetting()
            End If
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Try
            ' Restoring means reloading the controls from m_GridSettings as it stands now, so
            ' edits not yet saved by Apply are dropped and the preview is rebuilt from it.
            If MsgBox("Are you sure you want to restore the default settings", MsgBoxStyle.YesNo, "Confirm Restore") = MsgBoxResult.Yes Then
                ShowOnForm()
                ApplySettings2Grid(c1fgGrid, m_GridSettings, False)
                btnApply.Enabled = False
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hooked to the form and nearly every control so Escape closes the dialog wherever focus sits;
    ''' the close still runs FormClosed, which writes m_objSettings.
    ''' </summary>
    Private Sub Escape_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles btnOk.KeyPress, btnCancel.KeyPress, MyBase.KeyPress, btnApply.KeyPress, btnBodyBackColor.KeyPress, btnBodyFont.KeyPress, btnBodyForeColor.KeyPress, btnDnColor.KeyPress, btnHeaderBackColor.KeyPress, btnHeaderForeColor.KeyPress, btnLineColor.KeyPress, btnUpColor.KeyPress, c1fgGrid.KeyPress, cmbResizing.KeyPress, btnBodyBackColor_Alt.KeyPress, btnReset.KeyPress, chkPreview.KeyPress, chkColLines.KeyPress, chkRowLines.KeyPress
        Try
            If e.KeyChar = Chr(Keys.Escape) Then
                Me.Close()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by every colour button, with sender choosing the swatch. GetColor is given the
    ''' swatch's current colour, and a change only counts when the returned colour differs. The
    ''' swatch's BackColor is the stored value Save2GridSetting later reads.
    ''' </summary>
    Private Sub Color_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBodyBackColor.Click, btnHeaderBackColor.Click, btnBodyForeColor.Click, btnHeaderForeColor.Click, btnDnColor.Click, btnUpColor.Click, btnLineColor.Click, btnHdrLineColor.Click, btnBodyBackColor_Alt.Click
        Try
            Dim selectedColor As System.Drawing.Color
            With c1fgGrid.Styles
                If sender.Equals(btnHeaderBackColor) Then
                    selectedColor = GetColor(txtHeaderBackColor.BackColor)
                    If txtHeaderBackColor.BackColor <> selectedColor Then
                        m_bDirty = True
                        txtHeaderBackColor.BackColor = selectedColor
                        If chkPreview.Checked Then .Fixed.BackColor = selectedColor
                    End If
                ElseIf sender.Equals(btnHeaderForeColor) Then
                    selectedColor = GetColor(txtHeaderForeColor.BackColor)
                    If txtHeaderForeColor.BackColor <> selectedColor Then
                        m_bDirty = True
                        txtHeaderForeColor.BackColor = selectedColor
                        If chkPreview.Checked Then .Fixed.ForeColor = selectedColor
                    End If
                ElseIf sender.Equals(btnBodyBackColor) Then
                    selectedColor = GetColor(txtBodyBackColor.BackColor)
                    If txtBodyBackColor.BackColor <> selectedColor Then
                        m_bDirty = True
                        txtBodyBackColor.BackColor = selectedColor
                        If chkPreview.Checked Then .Normal.BackColor = selectedColor
                    End If
                ElseIf sender.Equals(btnBodyForeColor) Then
                    selectedColor = GetColor(txtBodyForeColor.BackColor)
                    If txtBodyForeColor.BackColor <> selectedColor Then
                        m_bDirty = True
                        txtBodyForeColor.BackColor = selectedColor
                        If chkPreview.Checked Then .Normal.ForeColor = txtBodyForeColor.BackColor
                    End If
                ElseIf sender.Equals(btnUpColor) Then
                    ' The up and down colours have no live preview here; they only reach the grid
                    ' through Save2GridSetting and ApplySettings2Grid.
                    selectedColor = GetColor(txtUpColor.BackColor)
                    If txtUpColor.BackColor <> selectedColor Then
                        m_bDirty = True
                        txtUpColor.BackColor = selectedColor
                    End If
                ElseIf sender.Equals(btnDnColor) Then
                    selectedColor = GetColor(txtDnColor.BackColor)
                    If txtDnColor.BackColor <> selectedColor Then
                        m_bDirty = True
                        txtDnColor.BackColor = selectedColor
                    End If
                ElseIf sender.Equals(btnLineColor) Then
                    selectedColor = GetColor(txtLineColor.BackColor)
                    If txtLineColor.BackColor <> selectedColor Then
                        m_bDirty = True
                        txtLineColor.BackColor = selectedColor
                        ' Line strength is carried as the border colour's alpha: a thickness of 40
                        ' gives 40 * 2.55 = 102 out of 255, and 100 gives full opacity.
                        If chkPreview.Checked Then .Normal.Border.Color = WithOpacity((nudLineThickness.Value * 2.55), selectedColor)
                    End If
                ElseIf sender.Equals(btnHdrLineColor) Then
                    selectedColor = GetColor(txtHdrLineColor.BackColor)
                    If txtHdrLineColor.BackColor <> selectedColor Then
                        m_bDirty = True
                        txtHdrLineColor.BackColor = selectedColor
                        If chkPreview.Checked Then .Fixed.Border.Color = WithOpacity((nudHdrLineThickness.Value * 2.55), selectedColor)
                    End If
                ElseIf sender.Equals(btnBodyBackColor_Alt) Then
                    selectedColor = GetColor(txtBodyBackColor_Alt.BackColor)
                    If txtBodyBackColor_Alt.BackColor <> selectedColor Then
                        m_bDirty = True
                        txtBodyBackColor_Alt.BackColor = selectedColor
                        If chkPreview.Checked Then .Alternate.BackColor = selectedColor
                    End If
                End If
            End With
            ' Follows m_bDirty, so Apply stays enabled after an earlier change even if this pick
            ' changed nothing.
            btnApply.Enabled = m_bDirty

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub cmbResizing_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbResizing.SelectedIndexChanged
        Try
            ' The combo index is converted straight into the grid's enum, so the item order has to
            ' line up with the enum values. Save2GridSetting and GetResizingIndex read index 1 as
            ' columns, 2 as rows and 3 as both.
            Dim arEnum As C1.Win.C1FlexGrid.AllowResizingEnum = cmbResizing.SelectedIndex()
            If c1fgGrid.AllowResizing <> arEnum Then
                m_bDirty = True
                btnApply.Enabled = True
                c1fgGrid.AllowResizing = arEnum
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub chkPreview_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPreview.CheckedChanged
        Try
            If Not m_bInitialising Then
                If chkPreview.Checked Then
                    c1fgGrid.Visible = True
                    ' The grid height plus a 6-pixel gap is added here and the same amount is
                    ' removed when unticking, so repeated toggles return the form to its starting
                    ' height.
                    Me.Size = New System.Drawing.Size(Me.Width, Me.Height + c1fgGrid.Height + 6)
                    ' Edits made while the preview was hidden were never pushed to the grid, so
                    ' the controls are saved into m_GridSettings and reapplied. This updates the
                    ' settings object even without Apply or OK.
                    Save2GridSetting()
                    ApplySettings2Grid(c1fgGrid, m_GridSettings, False)
                Else
                    c1fgGrid.Visible = False
                    Me.Size = New System.Drawing.Size(Me.Width, Me.Height - c1fgGrid.Height - 6)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub chkShowGridLines_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkColLines.CheckedChanged, chkRowLines.CheckedChanged
        Try
            ' Local values are used as scratch values to work out the wanted width and direction.
            ' Only the Normal style is changed below.
            Dim iWidth As Integer = 1
            Dim bdDirection As C1.Win.C1FlexGrid.BorderDirEnum = c1fgGrid.Styles.Normal.Border.Direction
            ' Row lines only give Horizontal with width 1, column lines only give Vertical, both
            ' give Both, and neither gives width 0 while the current direction is kept.
            If chkRowLines.Checked And chkColLines.Checked Then
                bdDirection = C1.Win.C1FlexGrid.BorderDirEnum.Both
            ElseIf chkRowLines.Checked Then
                bdDirection = C1.Win.C1FlexGrid.BorderDirEnum.Horizontal
            ElseIf chkColLines.Checked Then
                bdDirection = C1.Win.C1FlexGrid.BorderDirEnum.Vertical
            Else
                iWidth = 0
            End If

            ' Writes the style and marks the form dirty only when width or direction actually
            ' differ from the grid's Normal style.
            If Not c1fgGrid.Styles.Normal.Border.Width = iWidth OrElse _
                c1fgGrid.Styles.Normal.Border.Direction <> bdDirection Then
                m_bDirty = True
                btnApply.Enabled = True
                c1fgGrid.Styles.Normal.Border.Width = iWidth
                c1fgGrid.Styles.Normal.Border.Direction = bdDirection
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmGridSettings_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            ' Runs on every close path, including OK, Cancel and Escape, so m_objSettings is
            ' written even when the dialog is cancelled.
            m_objSettings.WriteSettings("")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmGridSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' ShowOnForm sets control values, which fires their change handlers and enables Apply,
            ' so Apply is switched off only after loading and previewing are done.
            ShowOnForm()
            ApplySettings2Grid(c1fgGrid, m_GridSettings, False)
            Me.MaximizeBox = False
            btnApply.Enabled = False
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub Font_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBodyFont.Click, btnHeaderFont.Click, _
        txtBodyFont.DoubleClick, txtHeaderFont.DoubleClick
        Try
            ' Only a placeholder; each branch replaces it with the result of GetFont before it is
            ' compared.
            Dim sltFont As New Drawing.Font("Arial", 9)
            With c1fgGrid.Styles
                If sender.Equals(btnHeaderFont) OrElse sender.Equals(txtHeaderFont) Then
                    sltFont = GetFont(txtHeaderFont.Font)
                    ' Font.Equals compares name, size and style, so picking the same font leaves
                    ' the form unchanged.
                    If Not sltFont.Equals(txtHeaderFont.Font) Then
                        m_bDirty = True
                        txtHeaderFont.Font = sltFont
                        txtHeaderFont.Text = txtHeaderFont.Font.Name
                        If chkPreview.Checked Then .Fixed.Font = txtHeaderFont.Font
                    End If
                ElseIf sender.Equals(btnBodyFont) OrElse sender.Equals(txtBodyFont) Then
                    sltFont = GetFont(txtBodyFont.Font)
                    If Not sltFont.Equals(txtBodyFont.Font) Then
                        m_bDirty = True
                        txtBodyFont.Font = sltFont
                        txtBodyFont.Text = txtBodyFont.Font.Name
                        If chkPreview.Checked Then
                            .Normal.Font = txtBodyFont.Font
                            ' Alternate rows always share the body font; there is no separate
                            ' control for it.
                            .Alternate.Font = .Normal.Font
                        End If

                    End If
                End If
            End With
            ' Enabled even when no font changed, unlike Color_Click, which follows m_bDirty.
            btnApply.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The spinner sets the line colour's alpha, not a pixel width; Save2GridSetting keeps the
    ''' border width at 1 or 0.
    ''' </summary>
    Private Sub nudLineThickness_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudLineThickness.ValueChanged
        Try
            If Not m_bInitialising Then
                m_bDirty = True
                btnApply.Enabled = True
                If chkPreview.Checked Then
                    ' Keeps the preview border's RGB and replaces only its alpha, so line colour
                    ' and strength stay independent.
                    c1fgGrid.Styles.Normal.Border.Color = WithOpacity((nudLineThickness.Value * 2.55), _
                        c1fgGrid.Styles.Normal.Border.Color)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub nudHdrLineThickness_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudHdrLineThickness.ValueChanged
        Try
            If Not m_bInitialising Then
                m_bDirty = True
                btnApply.Enabled = True
                If chkPreview.Checked Then
                    ' Same alpha scaling as the body lines, applied to the Fixed (header) style's
                    ' border.
                    c1fgGrid.Styles.Fixed.Border.Color = WithOpacity((nudHdrLineThickness.Value * 2.55), _
                        c1fgGrid.Styles.Fixed.Border.Color)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub txtHeaderBackColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHeaderBackColor.Click
        Try
            ' Clicking a swatch behaves like its button, and focus then moves to the button so
            ' Escape and keyboard handling carry on from there.
            Color_Click(btnHeaderBackColor, e)
            btnHeaderBackColor.Focus()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub txtHeaderForeColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHeaderForeColor.Click
        Try
            Color_Click(btnHeaderForeColor, e)
            btnHeaderForeColor.Focus()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub txtBodyBackColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBodyBackColor.Click
        Try
            Color_Click(btnBodyBackColor, e)
            btnBodyBackColor.Focus()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub txtBodyForeColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBodyForeColor.Click
        Try
            Color_Click(btnBodyForeColor, e)
            btnBodyForeColor.Focus()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub txtUpColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUpColor.Click
        Try
            Color_Click(btnUpColor, e)
            btnUpColor.Focus()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub txtDnColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDnColor.Click
        Try
            Color_Click(btnDnColor, e)
            btnDnColor.Focus()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub txtLineColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLineColor.Click
        Try
            Color_Click(btnLineColor, e)
            btnLineColor.Focus()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub txtHdrLineColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHdrLineColor.Click
        Try
            Color_Click(btnHdrLineColor, e)
            btnHdrLineColor.Focus()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub txtBodyBackColor_Alt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBodyBackColor_Alt.Click
        Try
            Color_Click(btnBodyBackColor_Alt, e)
            btnBodyBackColor_Alt.Focus()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Colours the price cell of each row whose indicator is "U" or "E", and only while the preview
    ''' is on.
    ''' </summary>
    Private Sub ApplyUpDnColor2Grid(ByVal UpDnColor As System.Drawing.Color)
        Try
            If chkPreview.Checked Then
                ' The style is named "Green" whatever colour is passed in.
                Dim crsUpDn As C1.Win.C1FlexGrid.CellStyle = c1fgGrid.Styles.Add("Green")
                ' Rebuilding from ToArgb keeps only the ARGB value and drops any named-colour
                ' identity.
                crsUpDn.BackColor = Drawing.Color.FromArgb(UpDnColor.ToArgb)

                ' The grid must contain columns keyed colPrice and colIndicator; otherwise the
                ' lookup fails and the exception is logged.
                Dim intPriceIndex As Integer = c1fgGrid.Cols("colPrice").Index
                Dim intUpDnIndex As Integer = c1fgGrid.Cols("colIndicator").Index

                ' Starts at row 1, so row 0 is never coloured.
                For intRow As Integer = 1 To c1fgGrid.Rows.Count - 1
                    If c1fgGrid(intRow, intUpDnIndex) = "U" Or c1fgGrid(intRow, intUpDnIndex) = "E" Then
                        Dim crgCellRange As C1.Win.C1FlexGrid.CellRange = c1fgGrid.GetCellRange(intRow, intPriceIndex)
                        crgCellRange.Style = crsUpDn
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

#Region " Functions "

    ''' <summary>
    ''' Builds new header, content and alternate CellStyle objects from the controls and assigns
    ''' them to m_GridSettings, together with the resize flags, up and down styles and line flags.
    ''' </summary>
    Private Sub Save2GridSetting()
        Try
            With m_GridSettings
                Dim crsHeader As New clsGridSettings.CellStyle
                With crsHeader
                    .BackColor = txtHeaderBackColor.BackColor
                    .ForeColor = txtHeaderForeColor.BackColor
                    .Font = txtHeaderFont.Font
                    ' Header border width is fixed at 1, and its strength lives only in the alpha
                    ' taken from the header thickness spinner.
                    .Border.Color = WithOpacity((nudHdrLineThickness.Value * 2.55), txtHdrLineColor.BackColor)
                    .Border.Width = 1
                End With
                .Header = crsHeader

                Dim crsNormal As New clsGridSettings.CellStyle
                With crsNormal
                    .BackColor = txtUpColor.BackColor
                    .BackColor = txtBodyBackColor.BackColor
                    .ForeColor = txtBodyForeColor.BackColor
                    .Font = txtBodyFont.Font
                    .Border.Color = WithOpacity((nudLineThickness.Value * 2.55), txtLineColor.BackColor)

                    ' Only on or off is stored as a width here; which directions are drawn is
                    ' carried by ShowColLine and ShowRowLine below.
                    If chkColLines.Checked Or chkRowLines.Checked Then
                        .Border.Width = 1
                    Else
                        .Border.Width = 0
                    End If
                End With
                .Content = crsNormal


                Dim crsNormal_Alt As New clsGridSettings.CellStyle
                With crsNormal_Alt
                    .BackColor = txtUpColor.BackColor
                    .BackColor = txtBodyBackColor_Alt.BackColor
                    .ForeColor = txtBodyForeColor.BackColor
                    .Font = txtBodyFont.Font
                    .Border.Color = WithOpacity((nudLineThickness.Value * 2.55), txtLineColor.BackColor)

                    If chkColLines.Checked Or chkRowLines.Checked Then
                        .Border.Width = 1
                    Else
                        .Border.Width = 0
                    End If
                End With
                .Alternate = crsNormal_Alt


                ' Index 0 allows no resizing, 1 columns, 2 rows and 3 both; for example index 3
                ' sets both flags True.
                .AllowColResize = cmbResizing.SelectedIndex = 1 Or cmbResizing.SelectedIndex = 3
                .AllowRowResize = cmbResizing.SelectedIndex = 2 Or cmbResizing.SelectedIndex = 3


                ' The up and down styles start from the Content just assigned, with only BackColor
                ' replaced from their swatches.
                Dim crsUp As clsGridSettings.CellStyle = m_GridSettings.Content
                crsUp.BackColor = txtUpColor.BackColor
                m_GridSettings.UpColor = crsUp

                Dim crsDn As clsGridSettings.CellStyle = m_GridSettings.Content
                crsDn.BackColor = txtDnColor.BackColor
                m_GridSettings.DnColor = crsDn

                .ShowColLine = chkColLines.Checked
                .ShowRowLine = chkRowLines.Checked
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reverse of Save2GridSetting: copies m_GridSettings into the swatches, font boxes, spinners,
    ''' combo and checkboxes.
    ''' </summary>
    Private Sub ShowOnForm()
        Try
            With m_GridSettings
                txtHeaderBackColor.BackColor = .Header.BackColor
                txtHeaderForeColor.BackColor = .Header.ForeColor
                txtHeaderFont.Font = .Header.Font
                txtHeaderFont.Text = txtHeaderFont.Font.Name
                ' The swatch shows the border colour without its alpha, and the alpha goes to the
                ' spinner on the next line.
                txtHdrLineColor.BackColor = WithoutOpacity(.Header.Border.Color)
                ' Alpha is scaled back to the spinner range, for example 102 / 2.55 = 40 and 255
                ' gives 100. If the spinner's range rejects the value, the remaining assignments
                ' are skipped and the error is logged.
                nudHdrLineThickness.Value = CDec(.Header.Border.Color.A / 2.55)

                txtBodyBackColor.BackColor = .Content.BackColor
                txtBodyForeColor.BackColor = .Content.ForeColor
                txtBodyFont.Font = .Content.Font
                txtBodyFont.Text = txtBodyFont.Font.Name

                txtBodyBackColor_Alt.BackColor = .Alternate.BackColor

                txtLineColor.BackColor = WithoutOpacity(.Content.Border.Color)
                ' Body line colour and strength are read from Content only; the alternate style's
                ' border is not shown on the form.
                nudLineThickness.Value = CDec(.Content.Border.Color.A / 2.55)

                txtUpColor.BackColor = .UpColor.BackColor
                txtDnColor.BackColor = .DnColor.BackColor

                ' Setting the index fires cmbResizing_SelectedIndexChanged, which can mark the
                ' form dirty and change the grid's resizing.
                cmbResizing.SelectedIndex = GetResizingIndex(m_GridSettings)

                chkColLines.Checked = .ShowColLine
                chkRowLines.Checked = .ShowRowLine
            End With


        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Inverse of the mapping in Save2GridSetting: both flags give 3, rows only 2, columns only 1,
    ''' neither 0.
    ''' </summary>
    Private Function GetResizingIndex(ByVal objSettings As clsGridSettings) As Int16
        Try
            If objSettings.AllowColResize And objSettings.AllowRowResize Then
                Return 3
            ElseIf objSettings.AllowRowResize Then
                Return 2
            ElseIf objSettings.AllowColResize Then
                Return 1
            Else
                Return 0
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps the two resize flags onto the grid's resizing enum, with both flags giving Both and
    ''' neither giving None.
    ''' </summary>
    Private Function GetAllowResizingEnum(ByVal bAllowColResize As Boolean, ByVal bAllowRowResize As Boolean) As C1.Win.C1FlexGrid.AllowResizingEnum
        Try
            If bAllowColResize And bAllowRowResize Then
                Return C1.Win.C1FlexGrid.AllowResizingEnum.Both
            ElseIf bAllowColResize Then
                Return C1.Win.C1FlexGrid.AllowResizingEnum.Columns
            ElseIf bAllowRowResize Then
                Return C1.Win.C1FlexGrid.AllowResizingEnum.Rows
            Else
                Return C1.Win.C1FlexGrid.AllowResizingEnum.None
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Column lines map to Vertical and row lines to Horizontal. Neither flag also returns Both,
    ''' and elsewhere in this form hidden lines are expressed as a zero border width rather than a
    ''' direction.
    ''' </summary>
    Private Function GetBorderDirEnum(ByVal bColLine As Boolean, ByVal bRowLine As Boolean) As C1.Win.C1FlexGrid.BorderDirEnum
        Try
            If bColLine And bRowLine Then
                Return C1.Win.C1FlexGrid.BorderDirEnum.Both
            ElseIf bColLine Then
                Return C1.Win.C1FlexGrid.BorderDirEnum.Vertical
            ElseIf bRowLine Then
                Return C1.Win.C1FlexGrid.BorderDirEnum.Horizontal
            Else
                Return C1.Win.C1FlexGrid.BorderDirEnum.Both
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

#End Region

End Class
