' Stand-in for ComponentOne C1.Win.C1FlexGrid.C1FlexGrid, the grid control of the product's forms.
' Written from the product's callers (the members they use, no more), on WinForms: a drawn grid of
' rows and columns counted from 0 with fixed header rows/columns, cell values, styles, images,
' DataSource binding, selection, editing, sorting, column resizing, ellipsis buttons
' (CellButtonClick), clipboard, auto search, and saving to comma/tab separated text files.
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Text

Namespace C1.Win.C1FlexGrid

    Public Class C1FlexGrid
        Inherits ScrollableControl
        Implements ISupportInitialize

        Private m_Rows As RowCollection
        Private m_Cols As ColumnCollection
        Private m_Styles As CellStyleCollection
        Private m_Redraw As Boolean = True
        Private m_LayoutDirty As Boolean = True
        Private m_RowTop() As Integer = New Integer() {0}
        Private m_ColLeft() As Integer = New Integer() {0}
        Private m_Row As Integer = -1
        Private m_Col As Integer = -1
        Private m_RowSel As Integer = -1
        Private m_ColSel As Integer = -1
        Private m_MouseRow As Integer = -1
        Private m_MouseCol As Integer = -1
        Private m_DataSource As Object
        Private m_BorderStyle As Util.BaseControls.BorderStyleEnum = Util.BaseControls.BorderStyleEnum.FixedSingle
        Private m_ScrollBars As ScrollBars = ScrollBars.Both
        Private m_SortCol As Integer = -1
        Private m_SortAsc As Boolean = True
        Private m_ResizeCol As Integer = -1
        Private m_ResizeRow As Integer = -1
        Private m_ResizeStartX As Integer
        Private m_ResizeStartW As Integer
        Private m_Selecting As Boolean
        Private m_EditRow As Integer = -1
        Private m_EditCol As Integer = -1
        Private m_Editor As Control
        Private m_TextEditor As TextBox
        Private m_ComboEditor As ComboBox
        Private m_SearchText As String = ""
        Private m_SearchTime As DateTime

        Public Event CellButtonClick As RowColEventHandler
        Public Event AfterResizeColumn As RowColEventHandler
        Public Event AfterScroll As RangeEventHandler

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            m_Rows = New RowCollection(Me)
            m_Cols = New ColumnCollection(Me)
            Styles = New CellStyleCollection()
            m_Rows.Count = 50   ' the designers write a count only where it differs (frmFileImport fills its format grid's rows before it sets one)
            m_Cols.Count = 10
            AutoScroll = True
            BackColor = SystemColors.AppWorkspace
            TabStop = True
        End Sub

#Region "Settings"
        Public Property AllowEditing As Boolean = True
        Public Property AllowResizing As AllowResizingEnum = AllowResizingEnum.Columns
        Public Property AllowSorting As AllowSortingEnum = AllowSortingEnum.SingleColumn
        Public Property AllowDragging As AllowDraggingEnum = AllowDraggingEnum.Columns
        Public Property AutoSearch As AutoSearchEnum = AutoSearchEnum.None
        ''' <summary>Seconds after which typed search text starts over.</summary>
        Public Property AutoSearchDelay As Double = 2
        Public Property AutoClipboard As Boolean
        Public Property ExtendLastCol As Boolean
        Public Property SelectionMode As SelectionModeEnum = SelectionModeEnum.Default
        Public Property ShowButtons As ShowButtonsEnum = ShowButtonsEnum.WithFocus
        Public Property FocusRect As FocusRectEnum = FocusRectEnum.Light
        Public Property HighLight As HighLightEnum = HighLightEnum.Always
        Public Property DrawMode As DrawModeEnum = DrawModeEnum.Normal

        Public Property BorderStyle() As Util.BaseControls.BorderStyleEnum
            Get
                Return m_BorderStyle
            End Get
            Set(ByVal value As Util.BaseControls.BorderStyleEnum)
                m_BorderStyle = value
                Invalidate()
            End Set
        End Property

        Public Property ScrollBars() As ScrollBars
            Get
                Return m_ScrollBars
            End Get
            Set(ByVal value As ScrollBars)
                m_ScrollBars = value
                LayoutChanged()
            End Set
        End Property

        Public ReadOnly Property Rows() As RowCollection
            Get
                Return m_Rows
            End Get
        End Property

        Public ReadOnly Property Cols() As ColumnCollection
            Get
                Return m_Cols
            End Get
        End Property

        Public Property Styles() As CellStyleCollection
            Get
                Return m_Styles
            End Get
            Set(ByVal value As CellStyleCollection)
                If m_Styles IsNot Nothing Then RemoveHandler m_Styles.StylesChanged, AddressOf OnStylesChanged
                m_Styles = If(value, New CellStyleCollection())
                AddHandler m_Styles.StylesChanged, AddressOf OnStylesChanged
                LayoutChanged()
            End Set
        End Property

        Private Sub OnStylesChanged(ByVal sender As Object, ByVal e As EventArgs)
            If m_Redraw Then Invalidate()
        End Sub

        ''' <summary>While False the grid does not repaint; setting True repaints it.</summary>
        Public Property Redraw() As Boolean
            Get
                Return m_Redraw
            End Get
            Set(ByVal value As Boolean)
                m_Redraw = value
                If value Then
                    m_LayoutDirty = True
                    Invalidate()
                End If
            End Set
        End Property

        ''' <summary>
        ''' The columns as text: "count,fixed,0,0,0,size,Columns:" then one "index{Key:Value;...}" per
        ''' column, tab-separated (Width, Name, Caption, Visible, AllowEditing, DataType, Format,
        ''' TextAlign, TextAlignFixed, ImageAlign, ImageAlignFixed).
        ''' </summary>
        Public Property ColumnInfo() As String
            Get
                Dim sb As New StringBuilder()
                sb.Append(m_Cols.Count & "," & m_Cols.Fixed & ",0,0,0," & m_Cols.DefaultSize & ",Columns:")
                For Each col As Column In m_Cols
                    Dim sDef As New StringBuilder()
                    If col.Width >= 0 Then sDef.Append("Width:" & col.Width & ";")
                    If col.Name <> "" Then sDef.Append("Name:""" & col.Name & """;")
                    If Not col.Visible Then sDef.Append("Visible:False;")
                    If Not col.AllowEditing Then sDef.Append("AllowEditing:False;")
                    If col.DataType IsNot Nothing Then sDef.Append("DataType:" & col.DataType.FullName & ";")
                    If sDef.Length > 0 Then sb.Append(col.Index & "{" & sDef.ToString() & "}" & ControlChars.Tab)
                Next
                Return sb.ToString()
            End Get
            Set(ByVal value As String)
                If String.IsNullOrEmpty(value) Then Exit Property
                Dim iPos As Integer = value.IndexOf("Columns:", StringComparison.Ordinal)
                Dim sHead() As String = If(iPos >= 0, value.Substring(0, iPos), value).Split(","c)
                Dim iCount As Integer
                If sHead.Length > 0 AndAlso Integer.TryParse(sHead(0), iCount) Then m_Cols.Count = iCount
                Dim iFixed As Integer
                If sHead.Length > 1 AndAlso Integer.TryParse(sHead(1), iFixed) Then m_Cols.Fixed = iFixed
                If iPos < 0 Then Exit Property
                For Each sEntry As String In value.Substring(iPos + 8).Split(ControlChars.Tab)
                    Dim iOpen As Integer = sEntry.IndexOf("{"c)
                    Dim iClose As Integer = sEntry.LastIndexOf("}"c)
                    Dim iCol As Integer
                    If iOpen <= 0 OrElse iClose < iOpen OrElse Not Integer.TryParse(sEntry.Substring(0, iOpen), iCol) Then Continue For
                    If iCol < 0 OrElse iCol >= m_Cols.Count Then Continue For
                    ApplyColumnDefinition(m_Cols(iCol), sEntry.Substring(iOpen + 1, iClose - iOpen - 1))
                Next
            End Set
        End Property

        Private Sub ApplyColumnDefinition(ByVal col As Column, ByVal sDef As String)
            For Each sPair As String In sDef.Split(";"c)
                Dim iPos As Integer = sPair.IndexOf(":"c)
                If iPos <= 0 Then Continue For
                Dim sKey As String = sPair.Substring(0, iPos).Trim()
                Dim sVal As String = sPair.Substring(iPos + 1).Trim().Trim(""""c)
                Try
                    Select Case sKey.ToLowerInvariant()
                        Case "width" : col.Width = CInt(sVal)
                        Case "name" : col.Name = sVal
                        Case "caption" : col.Caption = sVal
                        Case "visible" : col.Visible = Boolean.Parse(sVal)
                        Case "allowediting" : col.AllowEditing = Boolean.Parse(sVal)
                        Case "datatype" : col.DataType = Type.GetType(sVal, False, True)
                        Case "format" : col.Format = sVal
                        Case "textalign" : col.TextAlign = CType([Enum].Parse(GetType(TextAlignEnum), sVal, True), TextAlignEnum)
                        Case "textalignfixed" : col.TextAlignFixed = CType([Enum].Parse(GetType(TextAlignEnum), sVal, True), TextAlignEnum)
                        Case "imagealign" : col.ImageAlign = CType([Enum].Parse(GetType(ImageAlignEnum), sVal, True), ImageAlignEnum)
                        Case "imagealignfixed" : col.ImageAlignFixed = CType([Enum].Parse(GetType(ImageAlignEnum), sVal, True), ImageAlignEnum)
                    End Select
                Catch ex As Exception
                    ' a value this stand-in can't read keeps the default
                End Try
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            LayoutChanged()
        End Sub
#End Region

#Region "Cells"
        Default Public Property Item(ByVal iRow As Integer, ByVal iCol As Integer) As Object
            Get
                Dim o As Object = Nothing
                m_Rows(iRow).m_Values.TryGetValue(m_Cols(iCol), o)
                Return o
            End Get
            Set(ByVal value As Object)
                Dim col As Column = m_Cols(iCol)
                Dim row As Row = m_Rows(iRow)
                If value Is DBNull.Value Then value = Nothing
                Dim tp As Type = col.DataType
                If value IsNot Nothing AndAlso tp IsNot Nothing AndAlso iRow >= m_Rows.Fixed AndAlso Not tp.IsInstanceOfType(value) Then
                    Try
                        value = Convert.ChangeType(value, tp)
                    Catch ex As Exception
                        ' kept as given when it does not convert
                    End Try
                End If
                row.m_Values(col) = value
                If m_Redraw Then Invalidate()
            End Set
        End Property

        Default Public Property Item(ByVal iRow As Integer, ByVal sColName As String) As Object
            Get
                Return Me(iRow, ColIndex(sColName))
            End Get
            Set(ByVal value As Object)
                Me(iRow, ColIndex(sColName)) = value
            End Set
        End Property

        Private Function ColIndex(ByVal sColName As String) As Integer
            Dim i As Integer = m_Cols.IndexOf(sColName)
            If i < 0 Then Throw New ArgumentException("Column '" & sColName & "' not found.")
            Return i
        End Function

        ''' <summary>The cell's value as shown: formatted by the column's Format where it has one.</summary>
        Friend Function GetDataDisplay(ByVal iRow As Integer, ByVal iCol As Integer) As String
            Dim o As Object = Me(iRow, iCol)
            If o Is Nothing Then Return ""
            Dim sFormat As String = ""
            Dim cs As CellStyle = ResolveStyle(iRow, iCol)
            If cs IsNot Nothing Then sFormat = cs.Format
            If sFormat <> "" AndAlso TypeOf o Is IFormattable Then Return CType(o, IFormattable).ToString(sFormat, Nothing)
            Return o.ToString()
        End Function

        Public Function GetCellRange(ByVal iRow As Integer, ByVal iCol As Integer) As CellRange
            Return New CellRange(Me, iRow, iCol, iRow, iCol)
        End Function

        Public Function GetCellRange(ByVal iRow1 As Integer, ByVal iCol1 As Integer, ByVal iRow2 As Integer, ByVal iCol2 As Integer) As CellRange
            Return New CellRange(Me, iRow1, iCol1, iRow2, iCol2)
        End Function

        Friend Function GetCellStyle(ByVal iRow As Integer, ByVal iCol As Integer) As CellStyle
            Dim row As Row = m_Rows(iRow)
            Dim cs As CellStyle = Nothing
            If row.m_CellStyles IsNot Nothing Then row.m_CellStyles.TryGetValue(m_Cols(iCol), cs)
            Return cs
        End Function

        Friend Sub SetCellStyle(ByVal iRow As Integer, ByVal iCol As Integer, ByVal cs As CellStyle)
            Dim row As Row = m_Rows(iRow)
            If cs Is Nothing Then
                If row.m_CellStyles IsNot Nothing Then row.m_CellStyles.Remove(m_Cols(iCol))
            Else
                If row.m_CellStyles Is Nothing Then row.m_CellStyles = New Dictionary(Of Column, CellStyle)
                row.m_CellStyles(m_Cols(iCol)) = cs
            End If
            If m_Redraw Then Invalidate()
        End Sub

        Public Sub SetCellImage(ByVal iRow As Integer, ByVal iCol As Integer, ByVal img As Image)
            Dim row As Row = m_Rows(iRow)
            If img Is Nothing Then
                If row.m_Images IsNot Nothing Then row.m_Images.Remove(m_Cols(iCol))
            Else
                If row.m_Images Is Nothing Then row.m_Images = New Dictionary(Of Column, Image)
                row.m_Images(m_Cols(iCol)) = img
            End If
            If m_Redraw Then Invalidate()
        End Sub

        Friend Function GetCellImage(ByVal iRow As Integer, ByVal iCol As Integer) As Image
            Dim row As Row = m_Rows(iRow)
            Dim img As Image = Nothing
            If row.m_Images IsNot Nothing Then row.m_Images.TryGetValue(m_Cols(iCol), img)
            Return img
        End Function

        ''' <summary>Clears cell values and/or cell styles (rows and columns stay).</summary>
        Public Sub Clear(ByVal flags As ClearFlags)
            For Each row As Row In m_Rows
                If (flags And ClearFlags.Content) <> 0 Then row.m_Values.Clear() : row.m_Images = Nothing
                If (flags And ClearFlags.Style) <> 0 Then row.m_CellStyles = Nothing
                If (flags And ClearFlags.UserData) <> 0 Then row.UserData = Nothing
            Next
            LayoutChanged()
        End Sub

        Public Sub RemoveItem(ByVal iRow As Integer)
            m_Rows.Remove(iRow)
        End Sub

        ''' <summary>
        ''' First row from iRowStart whose cell in iCol shows sValue; -1 if none. With bFullMatch False
        ''' a cell starting with the text matches; bWrap goes on from the top.
        ''' </summary>
        Public Function FindRow(ByVal sValue As String, ByVal iRowStart As Integer, ByVal iCol As Integer, ByVal bCaseSensitive As Boolean,
                                Optional ByVal bFullMatch As Boolean = True, Optional ByVal bWrap As Boolean = False) As Integer
            If sValue Is Nothing Then sValue = ""
            Dim cmp As StringComparison = If(bCaseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            Dim iCount As Integer = m_Rows.Count
            If iRowStart < 0 Then iRowStart = 0
            Dim iLast As Integer = If(bWrap, iRowStart + iCount - 1, iCount - 1)
            For i As Integer = iRowStart To iLast
                Dim r As Integer = i Mod iCount
                Dim sCell As String = GetDataDisplay(r, iCol)
                If (bFullMatch AndAlso String.Equals(sCell, sValue, cmp)) OrElse (Not bFullMatch AndAlso sCell.StartsWith(sValue, cmp)) Then Return r
            Next
            Return -1
        End Function
#End Region

#Region "DataSource"
        ''' <summary>
        ''' A DataTable, DataView, DataSet (first table) or BindingSource: the grid takes its columns
        ''' (after the fixed ones; name and caption from the column name) and one row per record.
        ''' </summary>
        Public Property DataSource() As Object
            Get
                Return m_DataSource
            End Get
            Set(ByVal value As Object)
                m_DataSource = value
                Dim dv As DataView = Nothing
                If TypeOf value Is DataTable Then
                    dv = CType(value, DataTable).DefaultView
                ElseIf TypeOf value Is DataView Then
                    dv = CType(value, DataView)
                ElseIf TypeOf value Is DataSet AndAlso CType(value, DataSet).Tables.Count > 0 Then
                    dv = CType(value, DataSet).Tables(0).DefaultView
                ElseIf TypeOf value Is BindingSource AndAlso TypeOf CType(value, BindingSource).List Is DataView Then
                    dv = CType(CType(value, BindingSource).List, DataView)
                End If
                Dim bRedraw As Boolean = m_Redraw
                m_Redraw = False
                m_Rows.Count = m_Rows.Fixed
                If dv IsNot Nothing Then
                    Dim iColFixed As Integer = m_Cols.Fixed
                    m_Cols.Count = iColFixed + dv.Table.Columns.Count
                    For i As Integer = 0 To dv.Table.Columns.Count - 1
                        Dim col As Column = m_Cols(iColFixed + i)
                        col.Name = dv.Table.Columns(i).ColumnName
                        col.DataType = dv.Table.Columns(i).DataType
                        If m_Rows.Fixed > 0 Then Me(0, iColFixed + i) = dv.Table.Columns(i).ColumnName
                    Next
                    m_Rows.Count = m_Rows.Fixed + dv.Count
                    For r As Integer = 0 To dv.Count - 1
                        Dim row As Row = m_Rows(m_Rows.Fixed + r)
                        For i As Integer = 0 To dv.Table.Columns.Count - 1
                            Dim o As Object = dv(r)(i)
                            If o IsNot DBNull.Value Then row.m_Values(m_Cols(iColFixed + i)) = o
                        Next
                    Next
                End If
                Redraw = bRedraw
            End Set
        End Property
#End Region

#Region "Selection"
        Public Property Row() As Integer
            Get
                Return m_Row
            End Get
            Set(ByVal value As Integer)
                [Select](value, Math.Max(m_Col, m_Cols.Fixed), False)
            End Set
        End Property

        Public Property Col() As Integer
            Get
                Return m_Col
            End Get
            Set(ByVal value As Integer)
                [Select](m_Row, value, False)
            End Set
        End Property

        Public Property RowSel() As Integer
            Get
                Return m_RowSel
            End Get
            Set(ByVal value As Integer)
                m_RowSel = value
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property MouseRow() As Integer
            Get
                Return m_MouseRow
            End Get
        End Property

        Public ReadOnly Property MouseCol() As Integer
            Get
                Return m_MouseCol
            End Get
        End Property

        Public Sub [Select](ByVal iRow As Integer, ByVal iCol As Integer)
            [Select](iRow, iCol, iRow, iCol, True)
        End Sub

        Public Sub [Select](ByVal iRow As Integer, ByVal iCol As Integer, ByVal bShow As Boolean)
            [Select](iRow, iCol, iRow, iCol, bShow)
        End Sub

        Public Sub [Select](ByVal rg As CellRange)
            [Select](rg.r1, rg.c1, rg.r2, rg.c2, True)
        End Sub

        Public Sub [Select](ByVal rg As CellRange, ByVal bShow As Boolean)
            [Select](rg.r1, rg.c1, rg.r2, rg.c2, bShow)
        End Sub

        Public Sub [Select](ByVal iRow1 As Integer, ByVal iCol1 As Integer, ByVal iRow2 As Integer, ByVal iCol2 As Integer, Optional ByVal bShow As Boolean = True)
            FinishEditing(True)
            m_Row = Math.Min(iRow1, m_Rows.Count - 1) : m_Col = Math.Min(iCol1, m_Cols.Count - 1)
            m_RowSel = Math.Min(iRow2, m_Rows.Count - 1) : m_ColSel = Math.Min(iCol2, m_Cols.Count - 1)
            If bShow AndAlso m_Row >= 0 AndAlso m_Col >= 0 Then ShowCell(m_Row, m_Col)
            Invalidate()
        End Sub

        Private Function IsSelected(ByVal iRow As Integer, ByVal iCol As Integer) As Boolean
            If m_Row < 0 OrElse m_RowSel < 0 Then Return False
            Dim r1 As Integer = Math.Min(m_Row, m_RowSel), r2 As Integer = Math.Max(m_Row, m_RowSel)
            If iRow < r1 OrElse iRow > r2 Then Return False
            Select Case SelectionMode
                Case SelectionModeEnum.Row, SelectionModeEnum.RowRange, SelectionModeEnum.ListBox
                    Return True
            End Select
            If m_Col < 0 OrElse m_ColSel < 0 Then Return False
            Return iCol >= Math.Min(m_Col, m_ColSel) AndAlso iCol <= Math.Max(m_Col, m_ColSel)
        End Function
#End Region

#Region "Layout"
        Friend Sub LayoutChanged()
            m_LayoutDirty = True
            ClampCursor()
            If m_Redraw Then Invalidate()
        End Sub

        ''' <summary>
        ''' Keeps the cursor on a cell that exists: the first scrolling cell once the grid has one,
        ''' the last row/column after rows or columns are removed, none when there is no cell.
        ''' </summary>
        Private Sub ClampCursor()
            If m_Rows Is Nothing OrElse m_Cols Is Nothing Then Exit Sub
            If m_Rows.Count > m_Rows.Fixed AndAlso m_Cols.Count > m_Cols.Fixed Then
                If m_Row < 0 OrElse m_Col < 0 Then
                    m_Row = m_Rows.Fixed : m_RowSel = m_Row
                    m_Col = m_Cols.Fixed : m_ColSel = m_Col
                End If
                m_Row = Math.Min(m_Row, m_Rows.Count - 1) : m_RowSel = Math.Min(m_RowSel, m_Rows.Count - 1)
                m_Col = Math.Min(m_Col, m_Cols.Count - 1) : m_ColSel = Math.Min(m_ColSel, m_Cols.Count - 1)
            ElseIf m_Row >= m_Rows.Count OrElse m_Col >= m_Cols.Count OrElse m_Rows.Count <= m_Rows.Fixed Then
                m_Row = -1 : m_RowSel = -1 : m_Col = -1 : m_ColSel = -1
            End If
        End Sub

        Private Sub EnsureLayout()
            If Not m_LayoutDirty Then Exit Sub
            m_LayoutDirty = False
            ReDim m_RowTop(m_Rows.Count)
            For i As Integer = 0 To m_Rows.Count - 1
                m_RowTop(i + 1) = m_RowTop(i) + m_Rows(i).HeightDisplay
            Next
            ReDim m_ColLeft(m_Cols.Count)
            For i As Integer = 0 To m_Cols.Count - 1
                m_ColLeft(i + 1) = m_ColLeft(i) + m_Cols(i).WidthDisplay
            Next
            Dim iW As Integer = If(m_ScrollBars = ScrollBars.Both OrElse m_ScrollBars = ScrollBars.Horizontal, m_ColLeft(m_Cols.Count), 0)
            Dim iH As Integer = If(m_ScrollBars = ScrollBars.Both OrElse m_ScrollBars = ScrollBars.Vertical, m_RowTop(m_Rows.Count), 0)
            Dim sz As New Size(iW, iH)
            If AutoScrollMinSize <> sz Then AutoScrollMinSize = sz
        End Sub

        Private ReadOnly Property ScrollX() As Integer
            Get
                Return -AutoScrollPosition.X
            End Get
        End Property

        Private ReadOnly Property ScrollY() As Integer
            Get
                Return -AutoScrollPosition.Y
            End Get
        End Property

        Private Function FixedWidth() As Integer
            Return m_ColLeft(Math.Min(m_Cols.Fixed, m_Cols.Count))
        End Function

        Private Function FixedHeight() As Integer
            Return m_RowTop(Math.Min(m_Rows.Fixed, m_Rows.Count))
        End Function

        Private Function LastVisibleCol() As Integer
            For i As Integer = m_Cols.Count - 1 To 0 Step -1
                If m_Cols(i).Visible Then Return i
            Next
            Return -1
        End Function

        ''' <summary>The cell's bounds in client coordinates (as scrolled); bShow scrolls it into view first.</summary>
        Public Function GetCellRect(ByVal iRow As Integer, ByVal iCol As Integer, Optional ByVal bShow As Boolean = True) As Rectangle
            EnsureLayout()
            If bShow Then ShowCell(iRow, iCol)
            Dim x As Integer = m_ColLeft(iCol) - If(iCol >= m_Cols.Fixed, ScrollX, 0)
            Dim y As Integer = m_RowTop(iRow) - If(iRow >= m_Rows.Fixed, ScrollY, 0)
            Dim w As Integer = m_ColLeft(iCol + 1) - m_ColLeft(iCol)
            If ExtendLastCol AndAlso iCol = LastVisibleCol() AndAlso x + w < ClientSize.Width Then w = ClientSize.Width - x
            Return New Rectangle(x, y, w, m_RowTop(iRow + 1) - m_RowTop(iRow))
        End Function

        ''' <summary>Scrolls so that the cell is in view.</summary>
        Private Sub ShowCell(ByVal iRow As Integer, ByVal iCol As Integer)
            EnsureLayout()
            If iRow < 0 OrElse iRow >= m_Rows.Count OrElse iCol < 0 OrElse iCol >= m_Cols.Count Then Exit Sub
            Dim sx As Integer = ScrollX, sy As Integer = ScrollY
            If iRow >= m_Rows.Fixed Then
                Dim iViewH As Integer = ClientSize.Height - FixedHeight()
                If m_RowTop(iRow) - FixedHeight() < sy Then sy = m_RowTop(iRow) - FixedHeight()
                If m_RowTop(iRow + 1) - FixedHeight() > sy + iViewH Then sy = m_RowTop(iRow + 1) - FixedHeight() - iViewH
            End If
            If iCol >= m_Cols.Fixed Then
                Dim iViewW As Integer = ClientSize.Width - FixedWidth()
                If m_ColLeft(iCol) - FixedWidth() < sx Then sx = m_ColLeft(iCol) - FixedWidth()
                If m_ColLeft(iCol + 1) - FixedWidth() > sx + iViewW Then sx = Math.Min(m_ColLeft(iCol) - FixedWidth(), m_ColLeft(iCol + 1) - FixedWidth() - iViewW)
            End If
            ScrollTo(sx, sy)
        End Sub

        Private Sub ScrollTo(ByVal sx As Integer, ByVal sy As Integer)
            sx = Math.Max(0, sx) : sy = Math.Max(0, sy)
            If sx = ScrollX AndAlso sy = ScrollY Then Exit Sub
            Dim rgOld As CellRange = VisibleRange()
            AutoScrollPosition = New Point(sx, sy)
            Invalidate()
            RaiseEvent AfterScroll(Me, New RangeEventArgs(rgOld, VisibleRange()))
        End Sub

        Private Function VisibleRange() As CellRange
            Dim ht As Point = HitTestCell(New Point(FixedWidth(), FixedHeight()))
            Dim hb As Point = HitTestCell(New Point(ClientSize.Width - 1, ClientSize.Height - 1))
            Return New CellRange(Me, ht.Y, ht.X, If(hb.Y < 0, m_Rows.Count - 1, hb.Y), If(hb.X < 0, m_Cols.Count - 1, hb.X))
        End Function

        Protected Overrides Sub OnScroll(ByVal se As ScrollEventArgs)
            MyBase.OnScroll(se)
            Invalidate()
            RaiseEvent AfterScroll(Me, New RangeEventArgs(VisibleRange(), VisibleRange()))
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            EnsureLayout()
            Dim iStep As Integer = Math.Max(1, m_Rows.DefaultSize) * 3
            ScrollTo(ScrollX, Math.Min(ScrollY - Math.Sign(e.Delta) * iStep, Math.Max(0, m_RowTop(m_Rows.Count) - ClientSize.Height)))
        End Sub

        ''' <summary>Row (Y) and column (X) under a client point; -1 where there is none.</summary>
        Private Function HitTestCell(ByVal pt As Point) As Point
            EnsureLayout()
            Dim yContent As Integer = If(pt.Y < FixedHeight(), pt.Y, pt.Y + ScrollY)
            Dim xContent As Integer = If(pt.X < FixedWidth(), pt.X, pt.X + ScrollX)
            Dim iRow As Integer = FindIndex(m_RowTop, yContent)
            Dim iCol As Integer = FindIndex(m_ColLeft, xContent)
            If iCol < 0 AndAlso ExtendLastCol AndAlso xContent >= 0 AndAlso m_Cols.Count > 0 Then iCol = LastVisibleCol()
            Return New Point(iCol, iRow)
        End Function

        Private Shared Function FindIndex(ByVal aStarts() As Integer, ByVal v As Integer) As Integer
            If v < 0 OrElse aStarts.Length < 2 OrElse v >= aStarts(aStarts.Length - 1) Then Return -1
            Dim lo As Integer = 0, hi As Integer = aStarts.Length - 2
            Do While lo < hi
                Dim mid As Integer = (lo + hi + 1) \ 2
                If aStarts(mid) <= v Then lo = mid Else hi = mid - 1
            Loop
            Do While lo < aStarts.Length - 2 AndAlso aStarts(lo + 1) <= v
                lo += 1
            Loop
            Return lo
        End Function

        ''' <summary>Sizes columns iCol1..iCol2 to their widest text, plus iExtra pixels.</summary>
        Public Sub AutoSizeCols(ByVal iCol1 As Integer, ByVal iCol2 As Integer, ByVal iExtra As Integer)
            Dim bRedraw As Boolean = m_Redraw
            m_Redraw = False
            For c As Integer = Math.Max(0, iCol1) To Math.Min(iCol2, m_Cols.Count - 1)
                AutoSizeCol(c, iExtra)
            Next
            Redraw = bRedraw
        End Sub

        Public Sub AutoSizeCol(ByVal iCol As Integer, Optional ByVal iExtra As Integer = 0)
            ' A column the grid does not have is left alone, as AutoSizeCols does with its range.
            If iCol < 0 OrElse iCol >= m_Cols.Count Then Exit Sub
            ' The longest texts of the column are measured (a few per column, not every row).
            Dim lstTexts As New List(Of KeyValuePair(Of Integer, String))
            For r As Integer = 0 To m_Rows.Count - 1
                If Not m_Rows(r).Visible Then Continue For
                Dim s As String = GetDataDisplay(r, iCol)
                lstTexts.Add(New KeyValuePair(Of Integer, String)(r, s))
            Next
            lstTexts.Sort(Function(a, b) b.Value.Length.CompareTo(a.Value.Length))
            Dim iWidth As Integer = 0
            For i As Integer = 0 To Math.Min(20, lstTexts.Count) - 1
                Dim fnt As Font = If(ResolveStyle(lstTexts(i).Key, iCol).Font, Font)
                Dim iTextW As Integer = TextRenderer.MeasureText(lstTexts(i).Value, fnt).Width
                Dim img As Image = GetCellImage(lstTexts(i).Key, iCol)
                If img IsNot Nothing Then iTextW += img.Width
                iWidth = Math.Max(iWidth, iTextW)
            Next
            m_Cols(iCol).Width = Math.Max(m_Cols.MinSize, iWidth + iExtra + 4)
        End Sub
#End Region

#Region "Painting"
        ''' <summary>The style a cell is drawn with: its own, its row's, its column's, then Fixed/Alternate/Normal.</summary>
        Friend Function ResolveStyle(ByVal iRow As Integer, ByVal iCol As Integer) As CellStyle
            Dim cs As CellStyle = GetCellStyle(iRow, iCol)
            If cs IsNot Nothing Then Return cs
            Dim bFixed As Boolean = iRow < m_Rows.Fixed OrElse iCol < m_Cols.Fixed
            If m_Rows(iRow).m_Style IsNot Nothing Then Return m_Rows(iRow).m_Style
            If bFixed Then
                If iRow < m_Rows.Fixed AndAlso m_Cols(iCol).m_StyleFixed IsNot Nothing Then Return m_Cols(iCol).m_StyleFixed
                Return m_Styles.Fixed
            End If
            If m_Cols(iCol).m_Style IsNot Nothing Then Return m_Cols(iCol).m_Style
            If (iRow - m_Rows.Fixed) Mod 2 = 1 Then Return m_Styles.Alternate
            Return m_Styles.Normal
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            If Not m_Redraw Then Exit Sub
            EnsureLayout()
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            Dim iFixW As Integer = FixedWidth(), iFixH As Integer = FixedHeight()
            Dim rcClient As Rectangle = ClientRectangle
            ' scrolling cells, then fixed rows, fixed columns, and the corner over them
            PaintBlock(g, New Rectangle(iFixW, iFixH, rcClient.Width - iFixW, rcClient.Height - iFixH), False, False)
            PaintBlock(g, New Rectangle(iFixW, 0, rcClient.Width - iFixW, iFixH), True, False)
            PaintBlock(g, New Rectangle(0, iFixH, iFixW, rcClient.Height - iFixH), False, True)
            PaintBlock(g, New Rectangle(0, 0, iFixW, iFixH), True, True)
            If m_BorderStyle <> Util.BaseControls.BorderStyleEnum.None Then
                ControlPaint.DrawBorder(g, rcClient, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            End If
            MyBase.OnPaint(e)
        End Sub

        Private Sub PaintBlock(ByVal g As Graphics, ByVal rcArea As Rectangle, ByVal bFixedRows As Boolean, ByVal bFixedCols As Boolean)
            If rcArea.Width <= 0 OrElse rcArea.Height <= 0 Then Exit Sub
            Dim r1 As Integer, r2 As Integer, c1 As Integer, c2 As Integer
            If bFixedRows Then
                r1 = 0 : r2 = m_Rows.Fixed - 1
            Else
                r1 = FindIndex(m_RowTop, ScrollY + FixedHeight())
                If r1 < 0 Then Exit Sub
                r1 = Math.Max(r1, m_Rows.Fixed)
                r2 = FindIndex(m_RowTop, ScrollY + rcArea.Bottom)
                If r2 < 0 Then r2 = m_Rows.Count - 1
            End If
            If bFixedCols Then
                c1 = 0 : c2 = m_Cols.Fixed - 1
            Else
                c1 = FindIndex(m_ColLeft, ScrollX + FixedWidth())
                If c1 < 0 Then
                    If ExtendLastCol Then c1 = LastVisibleCol() Else Exit Sub
                    If c1 < m_Cols.Fixed Then Exit Sub
                End If
                c1 = Math.Max(c1, m_Cols.Fixed)
                c2 = FindIndex(m_ColLeft, ScrollX + rcArea.Right)
                If c2 < 0 Then c2 = m_Cols.Count - 1
            End If
            Dim oldClip As Region = g.Clip
            g.SetClip(rcArea)
            For r As Integer = r1 To Math.Min(r2, m_Rows.Count - 1)
                If Not m_Rows(r).Visible Then Continue For
                For c As Integer = c1 To Math.Min(c2, m_Cols.Count - 1)
                    If Not m_Cols(c).Visible Then Continue For
                    PaintCell(g, r, c, GetCellRect(r, c, False))
                Next
            Next
            g.Clip = oldClip
        End Sub

        Private Sub PaintCell(ByVal g As Graphics, ByVal iRow As Integer, ByVal iCol As Integer, ByVal rc As Rectangle)
            Dim bFixed As Boolean = iRow < m_Rows.Fixed OrElse iCol < m_Cols.Fixed
            Dim cs As CellStyle = ResolveStyle(iRow, iCol)
            Dim clrBack As Color = cs.BackColor
            Dim clrFore As Color = cs.ForeColor
            If Not bFixed AndAlso HighLight <> HighLightEnum.Never AndAlso IsSelected(iRow, iCol) AndAlso Not (iRow = m_Row AndAlso iCol = m_Col AndAlso SelectionMode <> SelectionModeEnum.Row AndAlso SelectionMode <> SelectionModeEnum.ListBox AndAlso (m_RowSel <> m_Row OrElse m_ColSel <> m_Col)) Then
                If HighLight = HighLightEnum.Always OrElse Focused Then
                    clrBack = m_Styles.Highlight.BackColor
                    clrFore = m_Styles.Highlight.ForeColor
                End If
            End If
            Using br As New SolidBrush(clrBack)
                g.FillRectangle(br, rc)
            End Using
            Dim rcContent As Rectangle = Rectangle.Inflate(rc, -2, 0)
            ' ellipsis/list button of an editable cell
            Dim sCombo As String = If(m_Cols(iCol).ComboList <> "", m_Cols(iCol).ComboList, m_Rows(iRow).ComboList)
            If Not bFixed AndAlso sCombo <> "" AndAlso CanEdit(iRow, iCol) AndAlso (ShowButtons = ShowButtonsEnum.Always OrElse ShowButtons = ShowButtonsEnum.AlwaysCombo OrElse (iRow = m_Row AndAlso iCol = m_Col)) Then
                Dim rcBtn As Rectangle = ButtonRect(rc)
                ControlPaint.DrawButton(g, rcBtn, ButtonState.Normal)
                TextRenderer.DrawText(g, If(sCombo = "...", "...", "v"), Font, rcBtn, SystemColors.ControlText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                rcContent.Width -= rcBtn.Width
            End If
            Dim img As Image = GetCellImage(iRow, iCol)
            If img IsNot Nothing Then
                Dim ia As ImageAlignEnum = If(iRow < m_Rows.Fixed, m_Cols(iCol).ImageAlignFixed, m_Cols(iCol).ImageAlign)
                Dim rcImg As Rectangle
                If ia = ImageAlignEnum.Stretch OrElse ia = ImageAlignEnum.Scale Then
                    rcImg = rc
                ElseIf ia = ImageAlignEnum.CenterCenter OrElse ia = ImageAlignEnum.CenterTop OrElse ia = ImageAlignEnum.CenterBottom Then
                    rcImg = New Rectangle(rc.X + (rc.Width - img.Width) \ 2, rc.Y + (rc.Height - img.Height) \ 2, img.Width, img.Height)
                Else
                    rcImg = New Rectangle(rcContent.X, rc.Y + (rc.Height - img.Height) \ 2, img.Width, img.Height)
                    rcContent.X += img.Width : rcContent.Width -= img.Width
                End If
                If ia <> ImageAlignEnum.Hide Then g.DrawImage(img, rcImg)
            End If
            If Not bFixed AndAlso IsCheckCell(iCol) Then
                ' a Boolean column shows a check box
                Dim iBox As Integer = Math.Min(13, Math.Min(rc.Width, rc.Height) - 2)
                If iBox > 0 Then
                    Dim o As Object = Me(iRow, iCol)
                    Dim bChecked As Boolean = o IsNot Nothing AndAlso TypeOf o Is Boolean AndAlso CBool(o)
                    ControlPaint.DrawCheckBox(g, New Rectangle(rc.X + (rc.Width - iBox) \ 2, rc.Y + (rc.Height - iBox) \ 2, iBox, iBox), If(bChecked, ButtonState.Checked Or ButtonState.Flat, ButtonState.Normal Or ButtonState.Flat))
                End If
            Else
                PaintText(g, iRow, iCol, cs, rcContent, clrFore)
            End If
            ' cell lines on the right and bottom sides
            Dim bd As CellBorder = cs.Border
            If bd.Width > 0 Then
                Using pen As New Pen(bd.Color, bd.Width)
                    If (bd.Direction And BorderDirEnum.Vertical) <> 0 Then g.DrawLine(pen, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1)
                    If (bd.Direction And BorderDirEnum.Horizontal) <> 0 Then g.DrawLine(pen, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1)
                End Using
            End If
            If Not bFixed AndAlso iRow = m_Row AndAlso iCol = m_Col AndAlso FocusRect <> FocusRectEnum.None AndAlso Focused Then
                ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(rc, -1, -1))
            End If
        End Sub

        Private Sub PaintText(ByVal g As Graphics, ByVal iRow As Integer, ByVal iCol As Integer, ByVal cs As CellStyle, ByVal rcContent As Rectangle, ByVal clrFore As Color)
            Dim sText As String = GetDataDisplay(iRow, iCol)
            If sText <> "" Then
                Dim ta As TextAlignEnum = cs.TextAlign
                TextRenderer.DrawText(g, sText, If(cs.Font, Font), rcContent, clrFore, AlignFlags(ta, Me(iRow, iCol)) Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix Or If(cs.WordWrap, TextFormatFlags.WordBreak, TextFormatFlags.SingleLine))
            End If
        End Sub

        ''' <summary>A scrolling cell of a Boolean column: drawn and edited as a check box.</summary>
        Private Function IsCheckCell(ByVal iCol As Integer) As Boolean
            Return m_Cols(iCol).DataType Is GetType(Boolean)
        End Function

        Private Sub ToggleCheck(ByVal iRow As Integer, ByVal iCol As Integer)
            Dim o As Object = Me(iRow, iCol)
            Me(iRow, iCol) = Not (o IsNot Nothing AndAlso TypeOf o Is Boolean AndAlso CBool(o))
        End Sub

        Private Shared Function ButtonRect(ByVal rc As Rectangle) As Rectangle
            Dim w As Integer = Math.Min(18, rc.Width)
            Return New Rectangle(rc.Right - w, rc.Top, w, rc.Height)
        End Function

        Private Shared Function AlignFlags(ByVal ta As TextAlignEnum, ByVal oValue As Object) As TextFormatFlags
            Dim f As TextFormatFlags
            Select Case ta
                Case TextAlignEnum.LeftTop, TextAlignEnum.CenterTop, TextAlignEnum.RightTop, TextAlignEnum.GeneralTop : f = TextFormatFlags.Top
                Case TextAlignEnum.LeftBottom, TextAlignEnum.CenterBottom, TextAlignEnum.RightBottom, TextAlignEnum.GeneralBottom : f = TextFormatFlags.Bottom
                Case Else : f = TextFormatFlags.VerticalCenter
            End Select
            Select Case ta
                Case TextAlignEnum.CenterTop, TextAlignEnum.CenterCenter, TextAlignEnum.CenterBottom : f = f Or TextFormatFlags.HorizontalCenter
                Case TextAlignEnum.RightTop, TextAlignEnum.RightCenter, TextAlignEnum.RightBottom : f = f Or TextFormatFlags.Right
                Case TextAlignEnum.GeneralTop, TextAlignEnum.GeneralCenter, TextAlignEnum.GeneralBottom
                    ' numbers to the right, the rest to the left
                    If oValue IsNot Nothing AndAlso (TypeOf oValue Is Decimal OrElse TypeOf oValue Is Double OrElse TypeOf oValue Is Single OrElse TypeOf oValue Is Integer OrElse TypeOf oValue Is Long OrElse TypeOf oValue Is Short) Then f = f Or TextFormatFlags.Right
            End Select
            Return f
        End Function
#End Region

#Region "Mouse and keyboard"
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Focus()
            Dim hit As Point = HitTestCell(e.Location)
            Dim iRow As Integer = hit.Y, iCol As Integer = hit.X
            If e.Button = MouseButtons.Left Then
                FinishEditing(True)
                Dim iResize As Integer = ResizeColumnAt(e.Location)
                Dim iResizeRow As Integer = ResizeRowAt(e.Location)
                If iResize >= 0 Then
                    m_ResizeCol = iResize
                    m_ResizeStartX = e.X
                    m_ResizeStartW = m_Cols(iResize).WidthDisplay
                ElseIf iResizeRow >= 0 Then
                    m_ResizeRow = iResizeRow
                    m_ResizeStartX = e.Y
                    m_ResizeStartW = m_Rows(iResizeRow).HeightDisplay
                ElseIf iRow >= m_Rows.Fixed AndAlso iCol >= m_Cols.Fixed Then
                    Dim sCombo As String = If(m_Cols(iCol).ComboList <> "", m_Cols(iCol).ComboList, m_Rows(iRow).ComboList)
                    Dim bButton As Boolean = sCombo <> "" AndAlso CanEdit(iRow, iCol) AndAlso ButtonRect(GetCellRect(iRow, iCol, False)).Contains(e.Location) AndAlso
                        (ShowButtons = ShowButtonsEnum.Always OrElse ShowButtons = ShowButtonsEnum.AlwaysCombo OrElse (iRow = m_Row AndAlso iCol = m_Col))
                    If (ModifierKeys And Keys.Shift) <> 0 AndAlso m_Row >= 0 Then
                        m_RowSel = iRow : m_ColSel = iCol
                        Invalidate()
                    Else
                        [Select](iRow, iCol, False)
                        m_Selecting = True
                    End If
                    If IsCheckCell(iCol) AndAlso CanEdit(iRow, iCol) AndAlso (ModifierKeys And Keys.Shift) = 0 Then
                        m_Selecting = False
                        ToggleCheck(iRow, iCol)
                    ElseIf bButton Then
                        m_Selecting = False
                        If sCombo = "..." Then
                            RaiseEvent CellButtonClick(Me, New RowColEventArgs(iRow, iCol))
                        Else
                            StartEditing(iRow, iCol, Nothing)
                        End If
                    End If
                End If
            End If
            MyBase.OnMouseDown(e)
        End Sub

        ''' <summary>The column whose right edge, in a fixed row, is under the point (for resizing); -1 if none.</summary>
        Private Function ResizeColumnAt(ByVal pt As Point) As Integer
            If AllowResizing = AllowResizingEnum.None OrElse AllowResizing = AllowResizingEnum.Rows Then Return -1
            EnsureLayout()
            If pt.Y >= FixedHeight() Then Return -1
            For c As Integer = 0 To m_Cols.Count - 1
                If Not m_Cols(c).Visible Then Continue For
                Dim rc As Rectangle = GetCellRect(0, c, False)
                If Math.Abs(pt.X - rc.Right) <= 3 Then Return c
            Next
            Return -1
        End Function

        ''' <summary>The row whose bottom edge, in a fixed column, is under the point (for resizing); -1 if none.</summary>
        Private Function ResizeRowAt(ByVal pt As Point) As Integer
            If AllowResizing <> AllowResizingEnum.Rows AndAlso AllowResizing <> AllowResizingEnum.Both Then Return -1
            EnsureLayout()
            If pt.X >= FixedWidth() Then Return -1
            Dim hit As Point = HitTestCell(New Point(pt.X, pt.Y - 3))
            If hit.Y < 0 Then Return -1
            Dim rc As Rectangle = GetCellRect(hit.Y, Math.Max(0, hit.X), False)
            If Math.Abs(pt.Y - rc.Bottom) <= 3 Then Return hit.Y
            Return -1
        End Function

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            Dim hit As Point = HitTestCell(e.Location)
            m_MouseRow = hit.Y : m_MouseCol = hit.X
            If m_ResizeCol >= 0 Then
                Dim iWidth As Integer = Math.Max(Math.Max(2, m_Cols.MinSize), m_ResizeStartW + e.X - m_ResizeStartX)
                If AllowResizing = AllowResizingEnum.ColumnsUniform Then
                    m_Cols.DefaultSize = iWidth
                    For Each col As Column In m_Cols
                        col.Width = -1
                    Next
                Else
                    m_Cols(m_ResizeCol).Width = iWidth
                End If
            ElseIf m_ResizeRow >= 0 Then
                m_Rows(m_ResizeRow).Height = Math.Max(Math.Max(2, m_Rows.MinSize), m_ResizeStartW + e.Y - m_ResizeStartX)
            ElseIf m_Selecting AndAlso e.Button = MouseButtons.Left AndAlso hit.Y >= m_Rows.Fixed AndAlso hit.X >= m_Cols.Fixed Then
                If SelectionMode <> SelectionModeEnum.Cell Then
                    If m_RowSel <> hit.Y OrElse m_ColSel <> hit.X Then
                        m_RowSel = hit.Y : m_ColSel = hit.X
                        Invalidate()
                    End If
                End If
            Else
                Cursor = If(ResizeColumnAt(e.Location) >= 0, Cursors.VSplit, If(ResizeRowAt(e.Location) >= 0, Cursors.HSplit, Cursors.Default))
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            m_Selecting = False
            m_ResizeRow = -1
            If m_ResizeCol >= 0 Then
                Dim iCol As Integer = m_ResizeCol
                m_ResizeCol = -1
                RaiseEvent AfterResizeColumn(Me, New RowColEventArgs(-1, iCol))
            ElseIf e.Button = MouseButtons.Left AndAlso AllowSorting <> AllowSortingEnum.None Then
                Dim hit As Point = HitTestCell(e.Location)
                If hit.Y >= 0 AndAlso hit.Y < m_Rows.Fixed AndAlso hit.X >= m_Cols.Fixed Then SortByColumn(hit.X)
            End If
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            m_MouseRow = -1 : m_MouseCol = -1
            MyBase.OnMouseLeave(e)
        End Sub

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            Dim hit As Point = HitTestCell(PointToClient(MousePosition))
            If hit.Y >= m_Rows.Fixed AndAlso hit.X >= m_Cols.Fixed Then StartEditing(hit.Y, hit.X, Nothing)
        End Sub

        ''' <summary>Sorts the scrolling rows by one column, ascending then descending on the next click.</summary>
        Private Sub SortByColumn(ByVal iCol As Integer)
            If m_SortCol = iCol Then m_SortAsc = Not m_SortAsc Else m_SortAsc = True
            m_SortCol = iCol
            Dim col As Column = m_Cols(iCol)
            Dim iFixed As Integer = m_Rows.Fixed
            Dim lst As List(Of Row) = m_Rows.m_List.GetRange(iFixed, m_Rows.Count - iFixed)
            Dim cmp As Comparison(Of Row) = Function(a As Row, b As Row) CompareValues(CellValue(a, col), CellValue(b, col))
            ' a stable sort, so rows with equal keys keep their order
            Dim ordered As List(Of Row) = If(m_SortAsc, lst.OrderBy(Function(x) x, Comparer(Of Row).Create(cmp)).ToList(), lst.OrderByDescending(Function(x) x, Comparer(Of Row).Create(cmp)).ToList())
            m_Rows.m_List.RemoveRange(iFixed, ordered.Count)
            m_Rows.m_List.InsertRange(iFixed, ordered)
            m_Rows.Renumber(iFixed)
            LayoutChanged()
        End Sub

        Private Shared Function CellValue(ByVal row As Row, ByVal col As Column) As Object
            Dim o As Object = Nothing
            row.m_Values.TryGetValue(col, o)
            Return o
        End Function

        Private Shared Function CompareValues(ByVal a As Object, ByVal b As Object) As Integer
            If a Is Nothing Then Return If(b Is Nothing, 0, -1)
            If b Is Nothing Then Return 1
            If a.GetType() Is b.GetType() AndAlso TypeOf a Is IComparable Then Return CType(a, IComparable).CompareTo(b)
            Dim da As Double, db As Double
            If Double.TryParse(a.ToString(), da) AndAlso Double.TryParse(b.ToString(), db) Then Return da.CompareTo(db)
            Return String.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCultureIgnoreCase)
        End Function

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled Then Exit Sub
            If e.Control AndAlso e.KeyCode = Keys.C AndAlso AutoClipboard AndAlso m_Row >= 0 Then
                Dim rg As New CellRange(Me, m_Row, m_Col, m_RowSel, m_ColSel)
                Clipboard.SetText(GetClip(rg.TopRow, rg.LeftCol, rg.BottomRow, rg.RightCol, ControlChars.Tab, ControlChars.CrLf))
                e.Handled = True
                Exit Sub
            End If
            Dim r As Integer = Math.Max(m_Row, m_Rows.Fixed), c As Integer = Math.Max(m_Col, m_Cols.Fixed)
            Dim iPage As Integer = Math.Max(1, (ClientSize.Height - FixedHeight()) \ Math.Max(1, m_Rows.DefaultSize))
            Select Case e.KeyCode
                Case Keys.Up : r -= 1
                Case Keys.Down : r += 1
                Case Keys.Left : c -= 1
                Case Keys.Right : c += 1
                Case Keys.PageUp : r -= iPage
                Case Keys.PageDown : r += iPage
                Case Keys.Home : r = m_Rows.Fixed
                Case Keys.End : r = m_Rows.Count - 1
                Case Keys.F2, Keys.Enter
                    If m_Row >= m_Rows.Fixed AndAlso m_Col >= m_Cols.Fixed Then StartEditing(m_Row, m_Col, Nothing)
                    Exit Sub
                Case Else
                    Exit Sub
            End Select
            r = Math.Max(m_Rows.Fixed, Math.Min(r, m_Rows.Count - 1))
            c = Math.Max(m_Cols.Fixed, Math.Min(c, m_Cols.Count - 1))
            If r >= m_Rows.Fixed AndAlso c >= m_Cols.Fixed Then
                If e.Shift Then
                    m_RowSel = r : m_ColSel = c
                    ShowCell(r, c)
                    Invalidate()
                Else
                    [Select](r, c, True)
                End If
            End If
            e.Handled = True
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse Char.IsControl(e.KeyChar) OrElse m_Row < m_Rows.Fixed OrElse m_Col < m_Cols.Fixed Then Exit Sub
            If CanEdit(m_Row, m_Col) Then
                StartEditing(m_Row, m_Col, e.KeyChar.ToString())
                e.Handled = True
            ElseIf AutoSearch <> AutoSearchEnum.None Then
                If (DateTime.Now - m_SearchTime).TotalSeconds > AutoSearchDelay Then m_SearchText = ""
                m_SearchTime = DateTime.Now
                m_SearchText &= e.KeyChar
                Dim iStart As Integer = If(AutoSearch = AutoSearchEnum.FromTop, m_Rows.Fixed, m_Row)
                Dim iFound As Integer = FindRow(m_SearchText, iStart, m_Col, False, False, AutoSearch = AutoSearchEnum.FromCursor)
                If iFound >= m_Rows.Fixed Then [Select](iFound, m_Col, True)
                e.Handled = True
            End If
        End Sub

        ''' <summary>The cells as text with the given separators.</summary>
        Friend Function GetClip(ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal sColSep As String, ByVal sRowSep As String) As String
            Dim sb As New StringBuilder()
            For r As Integer = r1 To r2
                If r > r1 Then sb.Append(sRowSep)
                For c As Integer = c1 To c2
                    If c > c1 Then sb.Append(sColSep)
                    sb.Append(GetDataDisplay(r, c))
                Next
            Next
            Return sb.ToString()
        End Function
#End Region

#Region "Editing"
        Private Function CanEdit(ByVal iRow As Integer, ByVal iCol As Integer) As Boolean
            Return AllowEditing AndAlso iRow >= m_Rows.Fixed AndAlso iCol >= m_Cols.Fixed AndAlso m_Rows(iRow).AllowEditing AndAlso m_Cols(iCol).AllowEditing
        End Function

        ''' <summary>Places the column's editor (or a text box / list) over the cell.</summary>
        Private Sub StartEditing(ByVal iRow As Integer, ByVal iCol As Integer, ByVal sFirstChar As String)
            If Not CanEdit(iRow, iCol) Then Exit Sub
            FinishEditing(True)
            If IsCheckCell(iCol) Then
                If sFirstChar Is Nothing OrElse sFirstChar = " " Then ToggleCheck(iRow, iCol)
                Exit Sub
            End If
            Dim sCombo As String = If(m_Cols(iCol).ComboList <> "", m_Cols(iCol).ComboList, m_Rows(iRow).ComboList)
            Dim ctl As Control = If(m_Cols(iCol).Editor, m_Rows(iRow).Editor)
            If ctl Is Nothing AndAlso sCombo.Contains("|") Then
                If m_ComboEditor Is Nothing Then
                    m_ComboEditor = New ComboBox()
                    AddHandler m_ComboEditor.KeyDown, AddressOf Editor_KeyDown
                    AddHandler m_ComboEditor.Leave, AddressOf Editor_Leave
                End If
                m_ComboEditor.Items.Clear()
                m_ComboEditor.Items.AddRange(sCombo.Split("|"c))
                ctl = m_ComboEditor
            ElseIf ctl Is Nothing Then
                If m_TextEditor Is Nothing Then
                    m_TextEditor = New TextBox()
                    m_TextEditor.BorderStyle = System.Windows.Forms.BorderStyle.None
                    AddHandler m_TextEditor.KeyDown, AddressOf Editor_KeyDown
                    AddHandler m_TextEditor.Leave, AddressOf Editor_Leave
                End If
                ctl = m_TextEditor
            Else
                RemoveHandler ctl.Leave, AddressOf Editor_Leave
                AddHandler ctl.Leave, AddressOf Editor_Leave
                RemoveHandler ctl.KeyDown, AddressOf Editor_KeyDown
                AddHandler ctl.KeyDown, AddressOf Editor_KeyDown
            End If
            m_EditRow = iRow : m_EditCol = iCol
            m_Editor = ctl
            If ctl.Parent IsNot Me Then Controls.Add(ctl)
            ctl.Bounds = GetCellRect(iRow, iCol, True)
            ctl.Text = If(sFirstChar, GetDataDisplay(iRow, iCol))
            ctl.Visible = True
            ctl.BringToFront()
            ctl.Focus()
            If TypeOf ctl Is TextBox Then CType(ctl, TextBox).SelectionStart = ctl.Text.Length
        End Sub

        Private Sub Editor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then
                FinishEditing(True) : Focus() : e.Handled = True
            ElseIf e.KeyCode = Keys.Escape Then
                FinishEditing(False) : Focus() : e.Handled = True
            End If
        End Sub

        Private Sub Editor_Leave(ByVal sender As Object, ByVal e As EventArgs)
            FinishEditing(True)
        End Sub

        ''' <summary>Ends editing; bSave writes the editor's text into the cell.</summary>
        Private Sub FinishEditing(ByVal bSave As Boolean)
            If m_Editor Is Nothing Then Exit Sub
            Dim ctl As Control = m_Editor
            m_Editor = Nothing
            If bSave AndAlso m_EditRow < m_Rows.Count AndAlso m_EditCol < m_Cols.Count Then Me(m_EditRow, m_EditCol) = ctl.Text
            ctl.Visible = False
            m_EditRow = -1 : m_EditCol = -1
        End Sub
#End Region

#Region "Saving"
        ''' <summary>
        ''' Writes the grid as text: TextComma (CSV, quoted where needed) or TextTab. Fixed cells are
        ''' written unless other flags are given.
        ''' </summary>
        Public Sub SaveGrid(ByVal sFileName As String, ByVal format As FileFormatEnum)
            SaveGrid(sFileName, format, FileFlags.IncludeFixedCells)
        End Sub

        Public Sub SaveGrid(ByVal sFileName As String, ByVal format As FileFormatEnum, ByVal flags As FileFlags)
            WriteText(sFileName, If(format = FileFormatEnum.TextComma, ",", ControlChars.Tab), flags)
        End Sub

        ''' <summary>Writes the grid as a tab-separated sheet that Excel opens (sheet name unused in text).</summary>
        Public Sub SaveExcel(ByVal sFileName As String, ByVal sSheetName As String, ByVal flags As FileFlags)
            WriteText(sFileName, ControlChars.Tab, flags)
        End Sub

        Private Sub WriteText(ByVal sFileName As String, ByVal sSep As String, ByVal flags As FileFlags)
            Dim bFixed As Boolean = (flags And FileFlags.IncludeFixedCells) <> 0
            Dim lstRows As New List(Of Integer)
            If bFixed Then
                For r As Integer = 0 To m_Rows.Fixed - 1
                    lstRows.Add(r)
                Next
            End If
            Dim r1 As Integer = m_Rows.Fixed, r2 As Integer = m_Rows.Count - 1
            If (flags And FileFlags.SelectedRowsOnly) <> 0 AndAlso m_Row >= 0 AndAlso m_RowSel >= 0 Then
                r1 = Math.Max(r1, Math.Min(m_Row, m_RowSel)) : r2 = Math.Min(r2, Math.Max(m_Row, m_RowSel))
            End If
            For r As Integer = r1 To r2
                If (flags And FileFlags.VisibleOnly) = 0 OrElse m_Rows(r).Visible Then lstRows.Add(r)
            Next
            Dim lstCols As New List(Of Integer)
            For c As Integer = If(bFixed, 0, m_Cols.Fixed) To m_Cols.Count - 1
                If (flags And FileFlags.VisibleOnly) = 0 OrElse m_Cols(c).Visible Then lstCols.Add(c)
            Next
            Using sw As New StreamWriter(sFileName, False, New UTF8Encoding(False))
                For Each r As Integer In lstRows
                    Dim sb As New StringBuilder()
                    For i As Integer = 0 To lstCols.Count - 1
                        If i > 0 Then sb.Append(sSep)
                        sb.Append(QuoteField(GetDataDisplay(r, lstCols(i)), sSep))
                    Next
                    sw.WriteLine(sb.ToString())
                Next
            End Using
        End Sub

        Private Shared Function QuoteField(ByVal s As String, ByVal sSep As String) As String
            If s.Contains(sSep) OrElse s.Contains("""") OrElse s.Contains(vbCr) OrElse s.Contains(vbLf) Then
                Return """" & s.Replace("""", """""") & """"
            End If
            Return s
        End Function
#End Region

    End Class

End Namespace
