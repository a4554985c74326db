' Stand-in for ComponentOne C1.Win.C1FlexGrid: Row, Column, their collections, CellRange and the
' grid's event arguments, written from the product's callers. Rows and columns are counted from 0
' and include the fixed (header) ones, as the callers index them.
Imports System.Drawing

Namespace C1.Win.C1FlexGrid

    ''' <summary>What rows and columns share: size, visibility, style, editing, combo list, user data.</summary>
    Public MustInherit Class RowCol
        Friend m_Grid As C1FlexGrid
        Friend m_Index As Integer = -1
        Friend m_Style As CellStyle
        Private m_Visible As Boolean = True
        Private m_AllowEditing As Boolean = True
        Private m_ComboList As String = ""
        Private m_UserData As Object
        Private m_Editor As Control
        Friend m_Size As Integer = -1

        ''' <summary>Position in its collection; -1 once removed.</summary>
        Public ReadOnly Property Index() As Integer
            Get
                Return m_Index
            End Get
        End Property

        Public Property Visible() As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                m_Visible = value
                Refresh()
            End Set
        End Property

        Public Property AllowEditing() As Boolean
            Get
                Return m_AllowEditing
            End Get
            Set(ByVal value As Boolean)
                m_AllowEditing = value
            End Set
        End Property

        ''' <summary>"..." shows a button (CellButtonClick); "a|b|c" edits with a list.</summary>
        Public Property ComboList() As String
            Get
                Return m_ComboList
            End Get
            Set(ByVal value As String)
                m_ComboList = If(value, "")
                Refresh()
            End Set
        End Property

        Public Property UserData() As Object
            Get
                Return m_UserData
            End Get
            Set(ByVal value As Object)
                m_UserData = value
            End Set
        End Property

        ''' <summary>A control the grid places over the cell to edit it.</summary>
        Public Property Editor() As Control
            Get
                Return m_Editor
            End Get
            Set(ByVal value As Control)
                m_Editor = value
            End Set
        End Property

        Public Property Style() As CellStyle
            Get
                Return m_Style
            End Get
            Set(ByVal value As CellStyle)
                m_Style = value
                Refresh()
            End Set
        End Property

        ''' <summary>This row's/column's own style, made on first use.</summary>
        Public ReadOnly Property StyleNew() As CellStyle
            Get
                If m_Style Is Nothing OrElse m_Style.Name <> "" Then
                    Dim oBase As CellStyle = m_Style
                    If oBase Is Nothing AndAlso m_Grid IsNot Nothing Then oBase = m_Grid.Styles.Normal
                    If m_Grid IsNot Nothing Then
                        m_Style = m_Grid.Styles.NewCustom(oBase)
                    Else
                        m_Style = New CellStyle("", oBase)
                    End If
                End If
                Refresh()
                Return m_Style
            End Get
        End Property

        Public Property TextAlign() As TextAlignEnum
            Get
                If m_Style Is Nothing Then Return TextAlignEnum.GeneralCenter
                Return m_Style.TextAlign
            End Get
            Set(ByVal value As TextAlignEnum)
                StyleNew.TextAlign = value
            End Set
        End Property

        Public Property Format() As String
            Get
                If m_Style Is Nothing Then Return ""
                Return m_Style.Format
            End Get
            Set(ByVal value As String)
                StyleNew.Format = value
            End Set
        End Property

        Public Property DataType() As Type
            Get
                If m_Style Is Nothing Then Return Nothing
                Return m_Style.DataType
            End Get
            Set(ByVal value As Type)
                StyleNew.DataType = value
            End Set
        End Property

        Public Property ImageAlign() As ImageAlignEnum
            Get
                If m_Style Is Nothing Then Return ImageAlignEnum.LeftCenter
                Return m_Style.ImageAlign
            End Get
            Set(ByVal value As ImageAlignEnum)
                StyleNew.ImageAlign = value
            End Set
        End Property

        Friend Sub Refresh()
            If m_Grid IsNot Nothing Then m_Grid.LayoutChanged()
        End Sub
    End Class

    ''' <summary>One grid row: its cells' values by column index or name.</summary>
    Public Class Row
        Inherits RowCol
        Friend m_Values As New Dictionary(Of Column, Object)
        Friend m_CellStyles As Dictionary(Of Column, CellStyle)
        Friend m_Images As Dictionary(Of Column, Image)

        Friend Sub New(ByVal grid As C1FlexGrid)
            m_Grid = grid
        End Sub

        Default Public Property Item(ByVal iCol As Integer) As Object
            Get
                Return m_Grid(m_Index, iCol)
            End Get
            Set(ByVal value As Object)
                m_Grid(m_Index, iCol) = value
            End Set
        End Property

        Default Public Property Item(ByVal sColName As String) As Object
            Get
                Return m_Grid(m_Index, sColName)
            End Get
            Set(ByVal value As Object)
                m_Grid(m_Index, sColName) = value
            End Set
        End Property

        ''' <summary>Height in pixels; -1 uses Rows.DefaultSize.</summary>
        Public Property Height() As Integer
            Get
                Return m_Size
            End Get
            Set(ByVal value As Integer)
                m_Size = value
                Refresh()
            End Set
        End Property

        Friend ReadOnly Property HeightDisplay() As Integer
            Get
                If Not Visible Then Return 0
                Return Math.Max(If(m_Size >= 0, m_Size, m_Grid.Rows.DefaultSize), m_Grid.Rows.MinSize)
            End Get
        End Property

    End Class

    ''' <summary>One grid column: name, caption (the text of fixed row 0), width, format, editing.</summary>
    Public Class Column
        Inherits RowCol
        Private m_Name As String = ""
        Friend m_StyleFixed As CellStyle

        Friend Sub New(ByVal grid As C1FlexGrid)
            m_Grid = grid
        End Sub

        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = If(value, "")
            End Set
        End Property

        ''' <summary>The heading shown in fixed row 0 (kept aside while the grid has no fixed row).</summary>
        Public Property Caption() As String
            Get
                If m_Grid.Rows.Fixed = 0 OrElse m_Grid.Rows.Count = 0 Then Return m_Caption
                Return m_Grid.GetDataDisplay(0, m_Index)
            End Get
            Set(ByVal value As String)
                m_Caption = If(value, "")
                If m_Grid.Rows.Fixed > 0 AndAlso m_Grid.Rows.Count > 0 Then m_Grid(0, m_Index) = value
            End Set
        End Property
        Private m_Caption As String = ""


        Default Public Property Item(ByVal iRow As Integer) As Object
            Get
                Return m_Grid(iRow, m_Index)
            End Get
            Set(ByVal value As Object)
                m_Grid(iRow, m_Index) = value
            End Set
        End Property

        ''' <summary>Width in pixels; -1 uses Cols.DefaultSize.</summary>
        Public Property Width() As Integer
            Get
                Return m_Size
            End Get
            Set(ByVal value As Integer)
                m_Size = value
                Refresh()
            End Set
        End Property

        Friend ReadOnly Property WidthDisplay() As Integer
            Get
                If Not Visible Then Return 0
                Return Math.Max(If(m_Size >= 0, m_Size, m_Grid.Cols.DefaultSize), m_Grid.Cols.MinSize)
            End Get
        End Property

        ''' <summary>Alignment in the fixed (header) rows.</summary>
        Public Property TextAlignFixed() As TextAlignEnum
            Get
                If m_StyleFixed Is Nothing Then Return TextAlignEnum.GeneralCenter
                Return m_StyleFixed.TextAlign
            End Get
            Set(ByVal value As TextAlignEnum)
                StyleFixedNew.TextAlign = value
                Refresh()
            End Set
        End Property

        Friend Property ImageAlignFixed() As ImageAlignEnum
            Get
                If m_StyleFixed Is Nothing Then Return ImageAlignEnum.LeftCenter
                Return m_StyleFixed.ImageAlign
            End Get
            Set(ByVal value As ImageAlignEnum)
                StyleFixedNew.ImageAlign = value
            End Set
        End Property

        Friend ReadOnly Property StyleFixedNew() As CellStyle
            Get
                If m_StyleFixed Is Nothing Then m_StyleFixed = m_Grid.Styles.NewCustom(m_Grid.Styles.Fixed)
                Return m_StyleFixed
            End Get
        End Property
    End Class

    ''' <summary>Base of the row and column lists: count, fixed count, default size.</summary>
    Public MustInherit Class RowColCollection(Of T As RowCol)
        Implements IEnumerable
        Friend m_Grid As C1FlexGrid
        Friend m_List As New List(Of T)
        Private m_Fixed As Integer = 1
        Private m_DefaultSize As Integer
        Private m_MinSize As Integer

        Friend Sub New(ByVal grid As C1FlexGrid, ByVal iDefaultSize As Integer)
            m_Grid = grid
            m_DefaultSize = iDefaultSize
        End Sub

        Protected MustOverride Function CreateItem() As T

        Default Public ReadOnly Property Item(ByVal iIndex As Integer) As T
            Get
                Return m_List(iIndex)
            End Get
        End Property

        Public Property Count() As Integer
            Get
                Return m_List.Count
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then value = 0
                Do While m_List.Count < value
                    Dim o As T = CreateItem()
                    o.m_Index = m_List.Count
                    m_List.Add(o)
                Loop
                If m_List.Count > value Then
                    For i As Integer = value To m_List.Count - 1
                        m_List(i).m_Index = -1
                    Next
                    m_List.RemoveRange(value, m_List.Count - value)
                End If
                m_Grid.LayoutChanged()
            End Set
        End Property

        ''' <summary>How many leading rows/columns are fixed headers.</summary>
        Public Property Fixed() As Integer
            Get
                Return m_Fixed
            End Get
            Set(ByVal value As Integer)
                m_Fixed = Math.Max(0, value)
                If Count < m_Fixed Then Count = m_Fixed
                m_Grid.LayoutChanged()
            End Set
        End Property

        Public Property DefaultSize() As Integer
            Get
                Return m_DefaultSize
            End Get
            Set(ByVal value As Integer)
                m_DefaultSize = value
                m_Grid.LayoutChanged()
            End Set
        End Property

        ''' <summary>No row/column is drawn smaller than this.</summary>
        Public Property MinSize() As Integer
            Get
                Return m_MinSize
            End Get
            Set(ByVal value As Integer)
                m_MinSize = value
                m_Grid.LayoutChanged()
            End Set
        End Property

        Public Function Add() As T
            Return Insert(m_List.Count)
        End Function

        Public Function Insert(ByVal iIndex As Integer) As T
            Dim o As T = CreateItem()
            m_List.Insert(iIndex, o)
            Renumber(iIndex)
            m_Grid.LayoutChanged()
            Return o
        End Function

        Public Sub Remove(ByVal iIndex As Integer)
            m_List(iIndex).m_Index = -1
            m_List.RemoveAt(iIndex)
            Renumber(iIndex)
            m_Grid.LayoutChanged()
        End Sub

        Friend Sub Renumber(ByVal iFrom As Integer)
            For i As Integer = iFrom To m_List.Count - 1
                m_List(i).m_Index = i
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.GetEnumerator()
        End Function
    End Class

    Public Class RowCollection
        Inherits RowColCollection(Of Row)

        Friend Sub New(ByVal grid As C1FlexGrid)
            MyBase.New(grid, 18)
        End Sub

        Protected Overrides Function CreateItem() As Row
            Return New Row(m_Grid)
        End Function
    End Class

    Public Class ColumnCollection
        Inherits RowColCollection(Of Column)

        Friend Sub New(ByVal grid As C1FlexGrid)
            MyBase.New(grid, 75)
        End Sub

        Protected Overrides Function CreateItem() As Column
            Return New Column(m_Grid)
        End Function

        Default Public Overloads ReadOnly Property Item(ByVal sName As String) As Column
            Get
                Dim i As Integer = IndexOf(sName)
                If i < 0 Then Throw New ArgumentException("Column '" & sName & "' not found.")
                Return m_List(i)
            End Get
        End Property

        ''' <summary>Index of the column with this name (case-insensitive); -1 if none.</summary>
        Public Function IndexOf(ByVal sName As String) As Integer
            For i As Integer = 0 To m_List.Count - 1
                If String.Equals(m_List(i).Name, sName, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Public Function Contains(ByVal sName As String) As Boolean
            Return IndexOf(sName) >= 0
        End Function
    End Class

    ''' <summary>A block of cells from (r1, c1) to (r2, c2).</summary>
    Public Structure CellRange
        Friend m_Grid As C1FlexGrid
        Public r1 As Integer
        Public c1 As Integer
        Public r2 As Integer
        Public c2 As Integer

        Friend Sub New(ByVal grid As C1FlexGrid, ByVal iRow1 As Integer, ByVal iCol1 As Integer, ByVal iRow2 As Integer, ByVal iCol2 As Integer)
            m_Grid = grid
            r1 = iRow1 : c1 = iCol1 : r2 = iRow2 : c2 = iCol2
        End Sub

        Friend ReadOnly Property TopRow() As Integer
            Get
                Return Math.Min(r1, r2)
            End Get
        End Property

        Friend ReadOnly Property BottomRow() As Integer
            Get
                Return Math.Max(r1, r2)
            End Get
        End Property

        Friend ReadOnly Property LeftCol() As Integer
            Get
                Return Math.Min(c1, c2)
            End Get
        End Property

        Friend ReadOnly Property RightCol() As Integer
            Get
                Return Math.Max(c1, c2)
            End Get
        End Property

        ''' <summary>The style of the top-left cell; setting gives it to every cell of the range.</summary>
        Public Property Style() As CellStyle
            Get
                Return m_Grid.GetCellStyle(r1, c1)
            End Get
            Set(ByVal value As CellStyle)
                For r As Integer = TopRow To BottomRow
                    For c As Integer = LeftCol To RightCol
                        m_Grid.SetCellStyle(r, c, value)
                    Next
                Next
            End Set
        End Property

        ''' <summary>A style of the range's own (made if the cell has none yet), shared by its cells.</summary>
        Public ReadOnly Property StyleNew() As CellStyle
            Get
                Dim cs As CellStyle = m_Grid.GetCellStyle(r1, c1)
                If cs Is Nothing OrElse cs.Name <> "" Then
                    Dim oBase As CellStyle = cs
                    If oBase Is Nothing Then oBase = If(r1 < m_Grid.Rows.Fixed OrElse c1 < m_Grid.Cols.Fixed, m_Grid.Styles.Fixed, m_Grid.Styles.Normal)
                    cs = m_Grid.Styles.NewCustom(oBase)
                    Style = cs
                End If
                Return cs
            End Get
        End Property

    End Structure

    Public Class RowColEventArgs
        Inherits EventArgs
        Private m_Row As Integer
        Private m_Col As Integer

        Public Sub New(ByVal iRow As Integer, ByVal iCol As Integer)
            m_Row = iRow
            m_Col = iCol
        End Sub

        Public ReadOnly Property Row() As Integer
            Get
                Return m_Row
            End Get
        End Property

        Public ReadOnly Property Col() As Integer
            Get
                Return m_Col
            End Get
        End Property
    End Class

    Public Delegate Sub RowColEventHandler(ByVal sender As Object, ByVal e As RowColEventArgs)

    Public Class RangeEventArgs
        Inherits EventArgs
        Private m_Old As CellRange
        Private m_New As CellRange

        Public Sub New(ByVal oldRange As CellRange, ByVal newRange As CellRange)
            m_Old = oldRange
            m_New = newRange
        End Sub

        Friend ReadOnly Property OldRange() As CellRange
            Get
                Return m_Old
            End Get
        End Property

        Friend ReadOnly Property NewRange() As CellRange
            Get
                Return m_New
            End Get
        End Property
    End Class

    Public Delegate Sub RangeEventHandler(ByVal sender As Object, ByVal e As RangeEventArgs)

End Namespace
