' Stand-in for the DevExpress XtraGrid (GridControl, GridView, GridColumn, BandedGridColumn and their
' options), written from the product's callers and built on a WinForms DataGridView: the control shows
' its main view's columns over the DataSource, with row handles = displayed row indexes, the
' RowStyle event, best-fit, layout saving to XML and export to a .xlsx file.
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Xml
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Namespace DevExpress.Utils
    ''' <summary>What SaveLayoutToXml/RestoreLayoutFromXml keep: the columns' order, widths and visibility.</summary>
    Public Class OptionsLayoutBase
        Public Shared ReadOnly FullLayout As New OptionsLayoutBase
    End Class
End Namespace

Namespace DevExpress.LookAndFeel
    ''' <summary>The skin settings of a control: a skin named with "Dark" draws the grid dark; others keep the WinForms look.</summary>
    Public Class UserLookAndFeel
        Public Property SkinName As String = ""
        Public Property UseDefaultLookAndFeel As Boolean = True
    End Class
End Namespace

Namespace DevExpress.XtraPrinting
    Public Enum XlsxExportMode
        SingleFile
        SingleFilePageByPage
        DifferentFiles
    End Enum

    ''' <summary>Value writes the cells' values; Text writes them as shown (formatted).</summary>
    Public Enum TextExportMode
        Value
        Text
    End Enum

    Public Class XlsxExportOptions
        Public Property ExportMode As XlsxExportMode = XlsxExportMode.SingleFile
        Friend Property SheetName As String = "Sheet"
        Public Property TextExportMode As TextExportMode = TextExportMode.Value
        ''' <summary>Kept; the stand-in writes plain cells.</summary>
        Public Property ExportHyperlinks As Boolean = True
        ''' <summary>Kept; the stand-in writes plain cells.</summary>
        Public Property ShowGridLines As Boolean = True
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Controls
    Public Enum FilterButtonShowMode
        [Default]
        Button
        SmartTag
    End Enum
End Namespace

Namespace DevExpress.XtraGrid

    ''' <summary>A grid: shows MainView's columns over DataSource in a DataGridView.</summary>
    Public Class GridControl
        Inherits UserControl
        Implements ISupportInitialize

        Friend WithEvents m_Grid As DataGridView
        Private m_DataSource As Object
        Private m_MainView As BaseView
        Private m_Views As New ViewCollection(Me)
        Private m_LookAndFeel As New LookAndFeel.UserLookAndFeel
        Private m_Navigator As New ControlNavigator

        Public Sub New()
            m_Grid = New DataGridView()
            m_Grid.Dock = DockStyle.Fill
            m_Grid.AutoGenerateColumns = False
            m_Grid.AllowUserToAddRows = False
            m_Grid.AllowUserToDeleteRows = False
            m_Grid.RowHeadersWidth = 24
            m_Grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            m_Grid.MultiSelect = False
            Controls.Add(m_Grid)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            RebuildColumns()
        End Sub

        Public ReadOnly Property LookAndFeel() As LookAndFeel.UserLookAndFeel
            Get
                Return m_LookAndFeel
            End Get
        End Property

        Public ReadOnly Property EmbeddedNavigator() As ControlNavigator
            Get
                Return m_Navigator
            End Get
        End Property

        Public Property ShowOnlyPredefinedDetails As Boolean

        Public ReadOnly Property ViewCollection() As ViewCollection
            Get
                Return m_Views
            End Get
        End Property

        ''' <summary>The view shown; the first view set or added becomes it.</summary>
        Public Property MainView() As BaseView
            Get
                Return m_MainView
            End Get
            Set(ByVal value As BaseView)
                m_MainView = value
                If value IsNot Nothing Then
                    value.m_GridControl = Me
                    If Not m_Views.Contains(value) Then m_Views.Add(value)
                End If
                RebuildColumns()
            End Set
        End Property

        Friend ReadOnly Property MainGridView() As GridView
            Get
                Return TryCast(m_MainView, GridView)
            End Get
        End Property

        ''' <summary>A DataTable, DataView or list; its columns are added to the main view when it has none.</summary>
        Public Property DataSource() As Object
            Get
                Return m_DataSource
            End Get
            Set(ByVal value As Object)
                m_DataSource = value
                Dim gv As GridView = MainGridView
                ' a source with other fields than the view's columns brings its own columns
                If gv IsNot Nothing AndAlso (gv.Columns.Count = 0 OrElse Not gv.HasSameFields(value)) Then gv.PopulateColumnsFrom(value)
                m_Grid.DataSource = Nothing
                RebuildColumns()
                m_Grid.DataSource = value
            End Set
        End Property

        Public Sub RefreshDataSource()
            Dim o As Object = m_DataSource
            m_Grid.DataSource = Nothing
            RebuildColumns()
            m_Grid.DataSource = o
            m_Grid.Refresh()
        End Sub

        ''' <summary>Makes the DataGridView's columns from the main view's visible columns.</summary>
        Friend Sub RebuildColumns()
            Dim gv As GridView = MainGridView
            If gv Is Nothing Then Exit Sub
            m_Grid.Columns.Clear()
            Dim lst As New List(Of GridColumn)
            For Each col As GridColumn In gv.Columns
                If col.Visible Then lst.Add(col)
            Next
            lst.Sort(Function(a, b) a.VisibleIndex.CompareTo(b.VisibleIndex))
            For Each col As GridColumn In lst
                Dim dgc As New DataGridViewTextBoxColumn()
                dgc.Name = If(col.Name <> "", col.Name, col.FieldName)
                dgc.DataPropertyName = col.FieldName
                dgc.HeaderText = col.GetCaption()
                dgc.Tag = col
                If col.Width > 0 Then dgc.Width = col.Width
                dgc.DefaultCellStyle.Format = col.DisplayFormat.FormatString
                dgc.SortMode = DataGridViewColumnSortMode.Automatic
                m_Grid.Columns.Add(dgc)
            Next
            gv.ApplyOptions(m_Grid)
        End Sub

        Friend ReadOnly Property InnerGrid() As DataGridView
            Get
                Return m_Grid
            End Get
        End Property

        Private Sub m_Grid_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles m_Grid.CellFormatting
            Dim gv As GridView = MainGridView
            If gv Is Nothing OrElse e.RowIndex < 0 Then Exit Sub
            gv.FormatRow(e.RowIndex, e.CellStyle)
        End Sub

        ''' <summary>Editing follows the view's Editable/ReadOnly and the column's AllowEdit as they are now.</summary>
        Private Sub m_Grid_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Handles m_Grid.CellBeginEdit
            Dim gv As GridView = MainGridView
            If gv Is Nothing Then Exit Sub
            Dim col As GridColumn = TryCast(m_Grid.Columns(e.ColumnIndex).Tag, GridColumn)
            If Not gv.OptionsBehavior.Editable OrElse gv.OptionsBehavior.ReadOnly OrElse (col IsNot Nothing AndAlso Not col.OptionsColumn.AllowEdit) Then e.Cancel = True
        End Sub

        Private Sub m_Grid_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles m_Grid.CellEndEdit
            m_Grid.InvalidateRow(e.RowIndex)
        End Sub

        Private Sub m_Grid_ColumnWidthChanged(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs) Handles m_Grid.ColumnWidthChanged
            Dim col As GridColumn = TryCast(e.Column.Tag, GridColumn)
            If col IsNot Nothing Then col.m_Width = e.Column.Width
        End Sub

        Private Sub m_Grid_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_Grid.Click
            OnClick(e)
        End Sub

        Private Sub m_Grid_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Grid.DoubleClick
            OnDoubleClick(e)
            If m_MainView IsNot Nothing Then m_MainView.RaiseDoubleClick(e)
        End Sub

        Private Sub m_Grid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles m_Grid.KeyDown
            OnKeyDown(e)
        End Sub

        Private Sub m_Grid_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles m_Grid.MouseUp
            OnMouseUp(e)
        End Sub

        ''' <summary>Writes the shown rows and columns as an Excel workbook (.xlsx).</summary>
        Public Sub ExportToXlsx(ByVal sFilePath As String)
            ExportToXlsx(sFilePath, New XtraPrinting.XlsxExportOptions())
        End Sub

        Public Sub ExportToXlsx(ByVal sFilePath As String, ByVal options As XtraPrinting.XlsxExportOptions)
            XlsxWriter.Write(sFilePath, options, m_Grid)
        End Sub
    End Class

    ''' <summary>The navigator bar's settings (kept).</summary>
    Public Class ControlNavigator
        Private m_Appearance As New AppearanceObject
        Public ReadOnly Property Appearance() As AppearanceObject
            Get
                Return m_Appearance
            End Get
        End Property
    End Class

    ''' <summary>The views of a grid control.</summary>
    Public Class ViewCollection
        Inherits List(Of BaseView)
        Private m_Owner As GridControl

        Friend Sub New(ByVal owner As GridControl)
            m_Owner = owner
        End Sub

        Public Overloads Sub AddRange(ByVal views() As BaseView)
            For Each v As BaseView In views
                If Contains(v) Then Continue For
                Add(v)
                v.m_GridControl = m_Owner
                If m_Owner.MainView Is Nothing Then m_Owner.MainView = v
            Next
        End Sub
    End Class

    ''' <summary>A conditional format of a view (kept; cleared before export).</summary>
    Public Class StyleFormatCondition
    End Class

    Public Class StyleFormatConditionCollection
        Inherits List(Of StyleFormatCondition)

        Public Overloads Sub AddRange(ByVal conditions() As StyleFormatCondition)
            MyBase.AddRange(conditions)
        End Sub
    End Class

    ''' <summary>Writes a DataGridView's shown cells as a one-sheet .xlsx (Office Open XML, strings and numbers).</summary>
    Friend Module XlsxWriter
        Friend Sub Write(ByVal sFilePath As String, ByVal options As XtraPrinting.XlsxExportOptions, ByVal dgv As DataGridView)
            Dim sSheet As String = options.SheetName
            Dim bText As Boolean = options.TextExportMode = XtraPrinting.TextExportMode.Text
            Dim lstCols As New List(Of DataGridViewColumn)
            For Each c As DataGridViewColumn In dgv.Columns
                If c.Visible Then lstCols.Add(c)
            Next
            lstCols.Sort(Function(a, b) a.DisplayIndex.CompareTo(b.DisplayIndex))
            Dim sb As New System.Text.StringBuilder()
            sb.Append("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?><worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData>")
            sb.Append("<row r=""1"">")
            For i As Integer = 0 To lstCols.Count - 1
                sb.Append(CellXml(i, 1, lstCols(i).HeaderText))
            Next
            sb.Append("</row>")
            Dim iRow As Integer = 1
            For Each r As DataGridViewRow In dgv.Rows
                If Not r.Visible Then Continue For
                iRow += 1
                sb.Append("<row r=""" & iRow & """>")
                For i As Integer = 0 To lstCols.Count - 1
                    sb.Append(CellXml(i, iRow, If(bText, r.Cells(lstCols(i).Index).FormattedValue, r.Cells(lstCols(i).Index).Value)))
                Next
                sb.Append("</row>")
            Next
            sb.Append("</sheetData></worksheet>")
            If File.Exists(sFilePath) Then File.Delete(sFilePath)
            Using za As System.IO.Compression.ZipArchive = System.IO.Compression.ZipFile.Open(sFilePath, System.IO.Compression.ZipArchiveMode.Create)
                AddPart(za, "[Content_Types].xml", "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?><Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/><Override PartName=""/xl/worksheets/sheet1.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/></Types>")
                AddPart(za, "_rels/.rels", "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?><Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"" Target=""xl/workbook.xml""/></Relationships>")
                AddPart(za, "xl/workbook.xml", "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?><workbook xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships""><sheets><sheet name=""" & SecurityElementEscape(If(String.IsNullOrEmpty(sSheet), "Sheet", sSheet)) & """ sheetId=""1"" r:id=""rId1""/></sheets></workbook>")
                AddPart(za, "xl/_rels/workbook.xml.rels", "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?><Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet1.xml""/></Relationships>")
                AddPart(za, "xl/worksheets/sheet1.xml", sb.ToString())
            End Using
        End Sub

        Private Sub AddPart(ByVal za As System.IO.Compression.ZipArchive, ByVal sName As String, ByVal sXml As String)
            Using sw As New StreamWriter(za.CreateEntry(sName).Open(), New System.Text.UTF8Encoding(False))
                sw.Write(sXml)
            End Using
        End Sub

        Private Function ColName(ByVal iCol As Integer) As String
            Dim s As String = ""
            iCol += 1
            Do While iCol > 0
                Dim m As Integer = (iCol - 1) Mod 26
                s = Chr(65 + m) & s
                iCol = (iCol - 1) \ 26
            Loop
            Return s
        End Function

        Private Function CellXml(ByVal iCol As Integer, ByVal iRow As Integer, ByVal oValue As Object) As String
            Dim sRef As String = ColName(iCol) & iRow
            If oValue Is Nothing OrElse oValue Is DBNull.Value Then Return ""
            If TypeOf oValue Is Decimal OrElse TypeOf oValue Is Double OrElse TypeOf oValue Is Single OrElse TypeOf oValue Is Integer OrElse TypeOf oValue Is Long OrElse TypeOf oValue Is Short OrElse TypeOf oValue Is Byte Then
                Return "<c r=""" & sRef & """><v>" & Convert.ToString(oValue, Globalization.CultureInfo.InvariantCulture) & "</v></c>"
            End If
            Return "<c r=""" & sRef & """ t=""inlineStr""><is><t xml:space=""preserve"">" & SecurityElementEscape(oValue.ToString()) & "</t></is></c>"
        End Function

        Private Function SecurityElementEscape(ByVal s As String) As String
            Return Security.SecurityElement.Escape(s)
        End Function
    End Module

End Namespace

Namespace DevExpress.XtraGrid.Views.Base

    Public Enum ScrollVisibility
        Auto
        Always
        Never
    End Enum

    Public Enum ShowButtonModeEnum
        [Default]
        ShowAlways
        ShowForFocusedRow
        ShowForFocusedCell
        ShowOnlyInEditor
    End Enum

    ''' <summary>A view of a grid control (the control shows its MainView).</summary>
    Public Class BaseView
        Inherits Component
        Implements ISupportInitialize

        Friend m_GridControl As GridControl
        Public Property Name As String = ""
        Public Event DoubleClick As EventHandler

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If m_GridControl IsNot Nothing AndAlso m_GridControl.MainView Is Me Then m_GridControl.RebuildColumns()
        End Sub

        ''' <summary>The control that holds this view.</summary>
        Public Property GridControl() As GridControl
            Get
                Return m_GridControl
            End Get
            Set(ByVal value As GridControl)
                m_GridControl = value
            End Set
        End Property

        Friend Sub RaiseDoubleClick(ByVal e As EventArgs)
            RaiseEvent DoubleClick(Me, e)
        End Sub

        ''' <summary>Saves the columns' order, width and visibility to an XML file.</summary>
        Public Overridable Sub SaveLayoutToXml(ByVal sPath As String, ByVal options As OptionsLayoutBase)
        End Sub

        Public Overridable Sub RestoreLayoutFromXml(ByVal sPath As String, ByVal options As OptionsLayoutBase)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid

    Public Enum GroupFooterShowMode
        Hidden
        VisibleIfExpanded
        VisibleAlways
    End Enum

    Public Class GridOptionsView
        Public Property ColumnAutoWidth As Boolean = True
        Public Property EnableAppearanceEvenRow As Boolean
        Public Property EnableAppearanceOddRow As Boolean
        Public Property ShowAutoFilterRow As Boolean
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowFooter As Boolean
        Public Property HeaderFilterButtonShowMode As XtraEditors.Controls.FilterButtonShowMode
    End Class

    Public Class GridOptionsBehavior
        Public Property Editable As Boolean = True
        Public Property [ReadOnly] As Boolean
    End Class

    Public Class GridOptionsPrint
        Public Property AutoWidth As Boolean = True
        Public Property EnableAppearanceEvenRow As Boolean
        Public Property EnableAppearanceOddRow As Boolean
        Public Property UsePrintStyles As Boolean
    End Class

    Public Class GridOptionsCustomization
        Public Property AllowColumnResizing As Boolean = True
        Public Property AllowFilter As Boolean = True
    End Class

    Public Class GridOptionsNavigation
        Public Property AutoMoveRowFocus As Boolean = True
    End Class

    Public Class GridOptionsFilter
        Public Property AllowFilterEditor As Boolean = True
    End Class

    ''' <summary>The appearances of a grid view's parts.</summary>
    Public Class GridViewAppearances
        Public ReadOnly Property ColumnFilterButton As New AppearanceObject
        Public ReadOnly Property ColumnFilterButtonActive As New AppearanceObject
        Public ReadOnly Property Empty As New AppearanceObject
        Public ReadOnly Property EvenRow As New AppearanceObject
        Public ReadOnly Property FilterCloseButton As New AppearanceObject
        Public ReadOnly Property FilterPanel As New AppearanceObject
        Public ReadOnly Property FixedLine As New AppearanceObject
        Public ReadOnly Property FocusedCell As New AppearanceObject
        Public ReadOnly Property FocusedRow As New AppearanceObject
        Public ReadOnly Property FooterPanel As New AppearanceObject
        Public ReadOnly Property GroupButton As New AppearanceObject
        Public ReadOnly Property GroupFooter As New AppearanceObject
        Public ReadOnly Property GroupPanel As New AppearanceObject
        Public ReadOnly Property GroupRow As New AppearanceObject
        Public ReadOnly Property HeaderPanel As New AppearanceObject
        Public ReadOnly Property HideSelectionRow As New AppearanceObject
        Public ReadOnly Property HorzLine As New AppearanceObject
        Public ReadOnly Property OddRow As New AppearanceObject
        Public ReadOnly Property Preview As New AppearanceObject
        Public ReadOnly Property Row As New AppearanceObject
        Public ReadOnly Property RowSeparator As New AppearanceObject
        Public ReadOnly Property SelectedRow As New AppearanceObject
        Public ReadOnly Property TopNewRow As New AppearanceObject
        Public ReadOnly Property VertLine As New AppearanceObject
        Public ReadOnly Property ViewCaption As New AppearanceObject
    End Class

    Public Class RowStyleEventArgs
        Inherits EventArgs
        Private m_RowHandle As Integer
        Private m_Appearance As AppearanceObject

        Public Sub New(ByVal iRowHandle As Integer, ByVal appearance As AppearanceObject)
            m_RowHandle = iRowHandle
            m_Appearance = appearance
        End Sub

        Public ReadOnly Property RowHandle() As Integer
            Get
                Return m_RowHandle
            End Get
        End Property

        ''' <summary>Set colours here to draw the row with them.</summary>
        Public ReadOnly Property Appearance() As AppearanceObject
            Get
                Return m_Appearance
            End Get
        End Property
    End Class

    Public Delegate Sub RowStyleEventHandler(ByVal sender As Object, ByVal e As RowStyleEventArgs)

    ''' <summary>A table view: columns, options, appearances, focused row, RowStyle.</summary>
    Public Class GridView
        Inherits BaseView

        Private m_Columns As GridColumnCollection
        Public ReadOnly Property Appearance As New GridViewAppearances
        Public ReadOnly Property OptionsView As New GridOptionsView
        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior
        Public ReadOnly Property OptionsPrint As New GridOptionsPrint
        Public ReadOnly Property OptionsCustomization As New GridOptionsCustomization
        Public ReadOnly Property OptionsNavigation As New GridOptionsNavigation
        Public ReadOnly Property OptionsFilter As New GridOptionsFilter
        Public ReadOnly Property FormatConditions As New StyleFormatConditionCollection
        Public Property GroupFooterShowMode As GroupFooterShowMode = GroupFooterShowMode.VisibleIfExpanded
        Public Property HorzScrollVisibility As ScrollVisibility = ScrollVisibility.Auto
        Public Property VertScrollVisibility As ScrollVisibility = ScrollVisibility.Auto
        Public Property ShowButtonMode As ShowButtonModeEnum = ShowButtonModeEnum.Default
        Public Property ActiveFilterEnabled As Boolean = True
        Public Event RowStyle As RowStyleEventHandler

        Public Sub New()
            m_Columns = New GridColumnCollection(Me)
        End Sub

        Public ReadOnly Property Columns() As GridColumnCollection
            Get
                Return m_Columns
            End Get
        End Property

        Private ReadOnly Property Grid() As DataGridView
            Get
                If m_GridControl Is Nothing OrElse m_GridControl.MainView IsNot Me Then Return Nothing
                Return m_GridControl.InnerGrid
            End Get
        End Property

        ''' <summary>Rebuilds the shown columns after a change.</summary>
        Friend Sub ColumnsChanged()
            If Grid IsNot Nothing Then m_GridControl.RebuildColumns()
        End Sub

        ''' <summary>Number of rows shown.</summary>
        Public ReadOnly Property RowCount() As Integer
            Get
                If Grid Is Nothing Then Return 0
                Return Grid.Rows.Count
            End Get
        End Property

        ''' <summary>The index of the current row among those shown; -2147483648 when there is none.</summary>
        Public Property FocusedRowHandle() As Integer
            Get
                If Grid Is Nothing OrElse Grid.CurrentRow Is Nothing Then Return Integer.MinValue
                Return Grid.CurrentRow.Index
            End Get
            Set(ByVal value As Integer)
                If Grid Is Nothing OrElse value < 0 OrElse value >= Grid.Rows.Count Then Exit Property
                Dim iCol As Integer = If(Grid.CurrentCell IsNot Nothing, Grid.CurrentCell.ColumnIndex, 0)
                If Grid.Columns.Count > 0 Then Grid.CurrentCell = Grid.Rows(value).Cells(Math.Min(iCol, Grid.Columns.Count - 1))
            End Set
        End Property

        ''' <summary>The column of the current cell.</summary>
        Public Property FocusedColumn() As GridColumn
            Get
                If Grid Is Nothing OrElse Grid.CurrentCell Is Nothing Then Return Nothing
                Return TryCast(Grid.Columns(Grid.CurrentCell.ColumnIndex).Tag, GridColumn)
            End Get
            Set(ByVal value As GridColumn)
                If Grid Is Nothing OrElse Grid.CurrentRow Is Nothing OrElse value Is Nothing Then Exit Property
                For Each dgc As DataGridViewColumn In Grid.Columns
                    If dgc.Tag Is value Then Grid.CurrentCell = Grid.CurrentRow.Cells(dgc.Index)
                Next
            End Set
        End Property

        ''' <summary>The data row behind a shown row; Nothing for a handle that is no data row.</summary>
        Public Function GetDataRow(ByVal iRowHandle As Integer) As DataRow
            If Grid Is Nothing OrElse iRowHandle < 0 OrElse iRowHandle >= Grid.Rows.Count Then Return Nothing
            Dim drv As DataRowView = TryCast(Grid.Rows(iRowHandle).DataBoundItem, DataRowView)
            If drv Is Nothing Then Return Nothing
            Return drv.Row
        End Function

        ''' <summary>The cell's text as shown (with the column's display format).</summary>
        Public Function GetRowCellDisplayText(ByVal iRowHandle As Integer, ByVal col As GridColumn) As String
            Dim o As Object = GetRowCellValue(iRowHandle, col)
            If o Is Nothing OrElse o Is DBNull.Value Then Return ""
            If col.DisplayFormat.FormatString <> "" AndAlso TypeOf o Is IFormattable Then Return CType(o, IFormattable).ToString(col.DisplayFormat.FormatString, Nothing)
            Return o.ToString()
        End Function

        Friend Function GetRowCellValue(ByVal iRowHandle As Integer, ByVal col As GridColumn) As Object
            If col Is Nothing Then Return Nothing
            Dim dr As DataRow = GetDataRow(iRowHandle)
            If dr Is Nothing OrElse Not dr.Table.Columns.Contains(col.FieldName) Then Return Nothing
            Return dr(col.FieldName)
        End Function

        ''' <summary>Makes one column per field of the control's data source.</summary>
        Public Sub PopulateColumns()
            If m_GridControl IsNot Nothing Then PopulateColumnsFrom(m_GridControl.DataSource)
        End Sub

        ''' <summary>Makes one column per field of the given source (none for a source without fields).</summary>
        Public Sub PopulateColumns(ByVal oSource As Object)
            PopulateColumnsFrom(oSource)
        End Sub

        Private Shared Function SourceTable(ByVal oSource As Object) As DataTable
            If TypeOf oSource Is DataTable Then Return CType(oSource, DataTable)
            If TypeOf oSource Is DataView Then Return CType(oSource, DataView).Table
            If TypeOf oSource Is DataSet AndAlso CType(oSource, DataSet).Tables.Count > 0 Then Return CType(oSource, DataSet).Tables(0)
            Return Nothing
        End Function

        ''' <summary>True when the view's columns show exactly the source's fields.</summary>
        Friend Function HasSameFields(ByVal oSource As Object) As Boolean
            Dim dt As DataTable = SourceTable(oSource)
            Dim iFields As Integer = If(dt Is Nothing, 0, dt.Columns.Count)
            If iFields <> m_Columns.Count Then Return False
            For Each col As GridColumn In m_Columns
                If dt Is Nothing OrElse Not dt.Columns.Contains(col.FieldName) Then Return False
            Next
            Return True
        End Function

        Friend Sub PopulateColumnsFrom(ByVal oSource As Object)
            Dim dt As DataTable = SourceTable(oSource)
            m_Columns.ClearSilently()
            If dt IsNot Nothing Then
                For Each dc As DataColumn In dt.Columns
                    Dim col As New GridColumn()
                    col.m_FieldName = dc.ColumnName
                    col.m_Name = dc.ColumnName
                    col.m_Caption = dc.Caption
                    col.m_VisibleIndex = m_Columns.Count
                    m_Columns.AddSilently(col)
                Next
            End If
            ColumnsChanged()
        End Sub

        ''' <summary>Sizes each shown column to its content.</summary>
        Public Sub BestFitColumns()
            If Grid Is Nothing Then Exit Sub
            Grid.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        End Sub

        Public Sub ExportToXlsx(ByVal sFilePath As String)
            ExportToXlsx(sFilePath, New XtraPrinting.XlsxExportOptions())
        End Sub

        Public Sub ExportToXlsx(ByVal sFilePath As String, ByVal options As XtraPrinting.XlsxExportOptions)
            If m_GridControl Is Nothing Then Throw New InvalidOperationException("The view has no grid control.")
            XtraGrid.XlsxWriter.Write(sFilePath, options, m_GridControl.InnerGrid)
        End Sub

        ''' <summary>Applies the view's options and appearances to the DataGridView.</summary>
        Friend Sub ApplyOptions(ByVal dgv As DataGridView)
            dgv.AutoSizeColumnsMode = If(OptionsView.ColumnAutoWidth, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
            dgv.AllowUserToResizeColumns = OptionsCustomization.AllowColumnResizing
            dgv.ScrollBars = ScrollBars.Both
            dgv.DefaultCellStyle = New DataGridViewCellStyle(dgv.DefaultCellStyle)
            dgv.ColumnHeadersDefaultCellStyle = New DataGridViewCellStyle(dgv.ColumnHeadersDefaultCellStyle)
            If m_GridControl IsNot Nothing AndAlso Not m_GridControl.LookAndFeel.UseDefaultLookAndFeel AndAlso m_GridControl.LookAndFeel.SkinName.IndexOf("Dark", StringComparison.OrdinalIgnoreCase) >= 0 Then
                ' a dark skin: light text on dark cells
                dgv.BackgroundColor = Color.FromArgb(45, 45, 48)
                dgv.GridColor = Color.FromArgb(80, 80, 80)
                dgv.DefaultCellStyle.BackColor = Color.FromArgb(30, 30, 30)
                dgv.DefaultCellStyle.ForeColor = Color.Gainsboro
                dgv.EnableHeadersVisualStyles = False
                dgv.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(60, 60, 60)
                dgv.ColumnHeadersDefaultCellStyle.ForeColor = Color.White
                dgv.RowHeadersDefaultCellStyle.BackColor = Color.FromArgb(60, 60, 60)
            End If
            Appearance.Row.ApplyTo(dgv.DefaultCellStyle)
            Appearance.Empty.ApplyTo(dgv)
            If Appearance.Empty.Options.UseBackColor Then dgv.BackgroundColor = Appearance.Empty.BackColor
            If Appearance.SelectedRow.Options.UseBackColor Then dgv.DefaultCellStyle.SelectionBackColor = Appearance.SelectedRow.BackColor
            If Appearance.SelectedRow.Options.UseForeColor Then dgv.DefaultCellStyle.SelectionForeColor = Appearance.SelectedRow.ForeColor
            If Appearance.FocusedRow.Options.UseBackColor Then dgv.DefaultCellStyle.SelectionBackColor = Appearance.FocusedRow.BackColor
            If Appearance.FocusedRow.Options.UseForeColor Then dgv.DefaultCellStyle.SelectionForeColor = Appearance.FocusedRow.ForeColor
            If Appearance.HeaderPanel.Options.UseBackColor OrElse Appearance.HeaderPanel.Options.UseForeColor Then dgv.EnableHeadersVisualStyles = False
            Appearance.HeaderPanel.ApplyTo(dgv.ColumnHeadersDefaultCellStyle)
            dgv.AlternatingRowsDefaultCellStyle = New DataGridViewCellStyle()
            If OptionsView.EnableAppearanceOddRow Then Appearance.OddRow.ApplyTo(dgv.AlternatingRowsDefaultCellStyle)
            If OptionsView.EnableAppearanceEvenRow Then Appearance.EvenRow.ApplyTo(dgv.DefaultCellStyle)
        End Sub

        ''' <summary>Raises RowStyle for a shown row and applies what the handler set.</summary>
        Friend Sub FormatRow(ByVal iRowHandle As Integer, ByVal cs As DataGridViewCellStyle)
            Dim ap As New AppearanceObject()
            RaiseEvent RowStyle(Me, New RowStyleEventArgs(iRowHandle, ap))
            ap.ApplyTo(cs)
        End Sub

        Public Overrides Sub SaveLayoutToXml(ByVal sPath As String, ByVal options As OptionsLayoutBase)
            Dim xs As New XmlWriterSettings()
            xs.Indent = True
            Using xw As XmlWriter = XmlWriter.Create(sPath, xs)
                xw.WriteStartElement("GridLayout")
                For Each col As GridColumn In m_Columns
                    xw.WriteStartElement("Column")
                    xw.WriteAttributeString("FieldName", col.FieldName)
                    xw.WriteAttributeString("Visible", col.Visible.ToString())
                    xw.WriteAttributeString("VisibleIndex", col.VisibleIndex.ToString())
                    xw.WriteAttributeString("Width", col.Width.ToString())
                    xw.WriteEndElement()
                Next
                xw.WriteEndElement()
            End Using
        End Sub

        Public Overrides Sub RestoreLayoutFromXml(ByVal sPath As String, ByVal options As OptionsLayoutBase)
            Dim xd As New XmlDocument()
            xd.Load(sPath)
            For Each xn As XmlElement In xd.SelectNodes("/GridLayout/Column")
                Dim col As GridColumn = m_Columns(xn.GetAttribute("FieldName"))
                If col Is Nothing Then Continue For
                col.m_Visible = Boolean.Parse(xn.GetAttribute("Visible"))
                col.m_VisibleIndex = Integer.Parse(xn.GetAttribute("VisibleIndex"))
                col.m_Width = Integer.Parse(xn.GetAttribute("Width"))
            Next
            ColumnsChanged()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Columns

    ''' <summary>Editing of one column (read when a cell edit starts).</summary>
    Public Class OptionsColumn
        Public Property AllowEdit As Boolean = True
    End Class

    ''' <summary>The footer summary of a column (kept with its format).</summary>
    Public Class GridColumnSummaryItem
        Public Property SummaryType As Data.SummaryItemType = Data.SummaryItemType.None
        Public Property DisplayFormat As String = ""
    End Class

    ''' <summary>A column of a grid view: the field it shows, caption, width, order, format.</summary>
    Public Class GridColumn
        Friend m_View As GridView
        Friend m_FieldName As String = ""
        Friend m_Name As String = ""
        Friend m_Caption As String = ""
        Friend m_Visible As Boolean = True
        Friend m_VisibleIndex As Integer = -1
        Friend m_Width As Integer = 75
        Private WithEvents m_DisplayFormat As New FormatInfo
        Private m_OptionsColumn As New OptionsColumn
        Private m_SummaryItem As New GridColumnSummaryItem
        Public Property AllowSummaryMenu As Boolean = True

        Friend Sub Changed()
            If m_View IsNot Nothing Then m_View.ColumnsChanged()
        End Sub

        Private Sub m_DisplayFormat_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles m_DisplayFormat.Changed
            Changed()
        End Sub

        Friend Function GetCaption() As String
            Return If(m_Caption <> "", m_Caption, m_FieldName)
        End Function

        Public Property FieldName() As String
            Get
                Return m_FieldName
            End Get
            Set(ByVal value As String)
                m_FieldName = If(value, "") : Changed()
            End Set
        End Property

        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = If(value, "") : Changed()
            End Set
        End Property

        Public Property Caption() As String
            Get
                Return m_Caption
            End Get
            Set(ByVal value As String)
                m_Caption = If(value, "") : Changed()
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                m_Visible = value : Changed()
            End Set
        End Property

        Friend Property VisibleIndex() As Integer
            Get
                Return m_VisibleIndex
            End Get
            Set(ByVal value As Integer)
                m_VisibleIndex = value
                m_Visible = value >= 0
                Changed()
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return m_Width
            End Get
            Set(ByVal value As Integer)
                m_Width = value : Changed()
            End Set
        End Property

        Public ReadOnly Property DisplayFormat() As FormatInfo
            Get
                Return m_DisplayFormat
            End Get
        End Property

        Public ReadOnly Property OptionsColumn() As OptionsColumn
            Get
                Return m_OptionsColumn
            End Get
        End Property

        Public ReadOnly Property SummaryItem() As GridColumnSummaryItem
            Get
                Return m_SummaryItem
            End Get
        End Property

    End Class

    ''' <summary>The columns of a view, by index or by field name.</summary>
    Public Class GridColumnCollection
        Implements IEnumerable
        Private m_View As GridView
        Private m_List As New List(Of GridColumn)

        Friend Sub New(ByVal view As GridView)
            m_View = view
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return m_List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal iIndex As Integer) As GridColumn
            Get
                Return m_List(iIndex)
            End Get
        End Property

        ''' <summary>The column showing this field; Nothing if none.</summary>
        Default Public ReadOnly Property Item(ByVal sFieldName As String) As GridColumn
            Get
                For Each col As GridColumn In m_List
                    If String.Equals(col.FieldName, sFieldName, StringComparison.OrdinalIgnoreCase) Then Return col
                Next
                Return Nothing
            End Get
        End Property

        Public Sub Clear()
            ClearSilently()
            m_View.ColumnsChanged()
        End Sub

        Friend Sub AddSilently(ByVal col As GridColumn)
            col.m_View = m_View
            m_List.Add(col)
        End Sub

        Friend Sub ClearSilently()
            For Each col As GridColumn In m_List
                col.m_View = Nothing
            Next
            m_List.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.GetEnumerator()
        End Function
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.BandedGrid
    ''' <summary>A column of a banded view; used as a plain grid column.</summary>
    Public Class BandedGridColumn
        Inherits GridColumn
    End Class
End Namespace
