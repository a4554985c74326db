' Stand-in for ComponentOne C1.Win.C1FlexGrid (enumerations). Written from the product's callers:
' only the names they use. Values carry no meaning outside this stand-in.
Namespace C1.Win.C1FlexGrid

    Public Enum AllowResizingEnum
        None
        Columns
        Rows
        Both
        ColumnsUniform
    End Enum

    Public Enum AllowSortingEnum
        None
        SingleColumn
    End Enum

    Public Enum AllowDraggingEnum
        None
        Columns
        Rows
        Both
    End Enum

    Public Enum AutoSearchEnum
        None
        FromTop
        FromCursor
    End Enum

    <Flags()> Public Enum BorderDirEnum
        Horizontal = 1
        Vertical = 2
        Both = 3
    End Enum

    Public Enum DrawModeEnum
        Normal
        OwnerDraw
    End Enum

    Public Enum SelectionModeEnum
        [Default]
        Cell
        CellRange
        Row
        RowRange
        Column
        ColumnRange
        ListBox
    End Enum

    Public Enum ShowButtonsEnum
        WithFocus
        Always
        WhenEditing
        AlwaysCombo
        Never
    End Enum

    Public Enum FocusRectEnum
        None
        Light
        Solid
        Heavy
    End Enum

    Public Enum HighLightEnum
        Always
        WithFocus
        Never
    End Enum

    Public Enum TextAlignEnum
        LeftTop
        LeftCenter
        LeftBottom
        CenterTop
        CenterCenter
        CenterBottom
        RightTop
        RightCenter
        RightBottom
        GeneralTop
        GeneralCenter
        GeneralBottom
    End Enum

    Public Enum ImageAlignEnum
        LeftTop
        LeftCenter
        LeftBottom
        CenterTop
        CenterCenter
        CenterBottom
        RightTop
        RightCenter
        RightBottom
        Scale
        Stretch
        Tile
        Hide
    End Enum

    ''' <summary>What SaveGrid/SaveExcel write: fixed cells, only the selected rows.</summary>
    <Flags()> Public Enum FileFlags
        None = 0
        IncludeFixedCells = 1
        SelectedRowsOnly = 2
        VisibleOnly = 4
    End Enum

    ''' <summary>Text formats of SaveGrid.</summary>
    Public Enum FileFormatEnum
        TextComma
        TextTab
        TextCustom
    End Enum

    ''' <summary>What Clear removes: cell content, cell styles, or both.</summary>
    <Flags()> Public Enum ClearFlags
        Content = 1
        Style = 2
        UserData = 4
        All = 7
    End Enum

End Namespace

Namespace C1.Win.C1FlexGrid.Util.BaseControls
    ''' <summary>Frame drawn around the grid.</summary>
    Public Enum BorderStyleEnum
        [Default]
        None
        FixedSingle
        Fixed3D
        Light3D
        XpThemes
    End Enum
End Namespace

Namespace C1.Win.C1Input
    ''' <summary>Border look of an input box; the product's own text box takes it.</summary>
    Public Enum Style3DEnum
        Flat
        Raised
        Inset
    End Enum
End Namespace
