' Holds a grid's column definitions and look-and-feel settings and applies them to a C1FlexGrid.
' Callers size it with the column-count constructor and fill the definitions with SetColDetails
' from a two-dimensional object table. They then call SetupHeader to create and configure the
' columns, and SetUpGrid to apply colours, fonts, borders and resizing from GenSetting. Each
' public step catches and logs its own exceptions, so a bad row or style stops that step without
' reaching the caller.
Imports System.Runtime.InteropServices
Imports System.Text
Imports C1.Win.C1FlexGrid
Imports ClassLibrary.mdlCommon
Public Class clsGridSetting

#Region "Structures"
    ''' <summary>
    ''' Includes Name of Grid Column and its type
    ''' </summary>
    ''' <remarks></remarks>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
    Public Structure stColDefn
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Dim pName() As Byte
        Public Property Name() As String
            Get
                ' A default-initialised structure has no array yet, so the getter returns an empty
                ' string instead of failing.
                If Me.pName Is Nothing Then Return ""
                Return Trim(Encoding.ASCII.GetString(Me.pName))
            End Get
            Set(ByVal value As String)


                value = value.PadRight(20)
                Me.pName = Encoding.ASCII.GetBytes(value)

            End Set
        End Property

        Public Type As MyType
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Dim pFormat() As Byte
        Public Property Format() As String
            Get
                If Me.pFormat Is Nothing Then Return ""
                Return Trim(Encoding.ASCII.GetString(Me.pFormat))
            End Get
            Set(ByVal value As String)
                value = value.PadRight(10)
                Me.pFormat = Encoding.ASCII.GetBytes(value)

            End Set
        End Property

        Dim Width As Integer
        Dim Visibile As Boolean
        Dim Position As Integer
    End Structure

    ''' <summary>
    ''' Content styles the grid's Normal cells and Header styles its Fixed cells. The two line flags
    ''' choose the border direction of the Normal style, and the two resize flags choose the
    ''' AllowResizing mode.
    ''' </summary>
    Public Structure GeneralSetting
        'Color setting of grid

        Dim Content As MyCellStyle
        Dim Header As MyCellStyle

        Dim bAllowColResizing As Boolean
        Dim bAllowRowResizing As Boolean
        Dim bColLine As Boolean
        Dim bRowLine As Boolean

    End Structure

    Public Structure MyBorder
        Dim Width As Int16
        Dim Color As System.Drawing.Color
    End Structure

    Public Structure MyCellStyle
        Dim BackColor As System.Drawing.Color
        Dim ForeColor As System.Drawing.Color
        Dim Border As MyBorder
        Dim Font As System.Drawing.Font
    End Structure

#End Region

#Region "Enum"

    ''' <summary>
    ''' Values count up from Empty = 0 to DateTime = 16. String is pinned at 18 and Image follows at
    ''' 19, so 17 is unused. GetMyType turns these values into .NET types for grid columns.
    ''' </summary>
    Public Enum MyType
        [Empty]
        [Object]
        [DBNull]
        [Boolean]
        [Char]
        [Sbyte]
        [Byte]
        [Int16]
        [UInt16]
        [Int32]
        [UInt32]
        [Int64]
        [UInt64]
        [Single]
        [Double]
        [Decimal]
        [DateTime]
        [String] = 18
        [Image]
    End Enum

#End Region
    
    ''' <summary>
    ''' Sets both the size of the definition array and the column count that SetupHeader gives the
    ''' grid.
    ''' </summary>
    Private m_iNoOfCols As Integer
    Private m_ColDefn() As stColDefn
    Public ReadOnly Property ColDefn() As stColDefn()
        Get
            Return m_ColDefn
        End Get
    End Property

    Private m_GenSetting As GeneralSetting

    Public Property GenSetting() As GeneralSetting
        Get
            Return m_GenSetting
        End Get
        Set(ByVal value As GeneralSetting)
            m_GenSetting = value
        End Set
    End Property


    ''' <summary>
    ''' Sizes the definition array to iNoOfCols slots; for example, 5 gives indices 0 to 4.
    ''' </summary>
    Public Sub New(ByVal iNoOfCols As Integer)

        m_iNoOfCols = iNoOfCols
        ReDim m_ColDefn(m_iNoOfCols - 1)

    End Sub

    ''' <summary>
    ''' Leaves the column count at zero and the definition array Nothing. SetColDetails then fails
    ''' on the missing array and logs, and SetupHeader sets the grid to zero columns.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub SetColDetails(ByVal aGridSetting(,) As Object)
        Try
            Dim i As Integer

            ' Each row of aGridSetting describes one column in the order name, MyType value,
            ' format, width, visible flag and grid position, converted late-bound from Object. For
            ' example, {"Qty", MyType.Int32, "N0", 60, True, 2} defines grid column 2. More rows
            ' than the constructor allowed raise an index error after the earlier rows have been
            ' stored.
            For i = 0 To aGridSetting.GetUpperBound(0)
                Dim oColDefn As New stColDefn
                oColDefn.Name = aGridSetting(i, 0).ToString
                oColDefn.Type = aGridSetting(i, 1)
                oColDefn.Format = aGridSetting(i, 2).ToString
                oColDefn.Width = aGridSetting(i, 3)
                oColDefn.Visibile = aGridSetting(i, 4)
                oColDefn.Position = aGridSetting(i, 5)

                m_ColDefn(i) = oColDefn
            Next

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Public Sub SetupHeader(ByRef cfg As C1FlexGrid)
        Try
            With cfg
                .Cols.Count = m_iNoOfCols
                Dim ipos As Integer
                ' Definition i goes to grid column Position, not to column i, so positions must
                ' fall between 0 and count-1. A repeated position lets the later definition
                ' overwrite the earlier one, and columns no definition targets keep the grid
                ' defaults.
                For i As Integer = 0 To m_iNoOfCols - 1
                    ipos = m_ColDefn(i).Position
                    With .Cols(ipos)
                        .Name = m_ColDefn(i).Name
                        .Caption = m_ColDefn(i).Name
                        .DataType = GetMyType(m_ColDefn(i).Type)
                        ' A blank format keeps whatever format the column already has. An
                        ' all-space format reads back as blank because the getter trims it.
                        If m_ColDefn(i).Format <> "" Then .Format = m_ColDefn(i).Format
                        .Width = m_ColDefn(i).Width
                        .Visible = m_ColDefn(i).Visibile
                    End With

                Next
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub SetUpGrid(ByRef cfg As C1FlexGrid)
        Try
            cfg.AutoClipboard = True
            ' Normal and Fixed are the FlexGrid's built-in styles for scrollable cells and header
            ' cells.
            SetStyle(cfg, "Normal", m_GenSetting.Content)
            SetStyle(cfg, "Fixed", m_GenSetting.Header)

            cfg.AllowResizing = GetAllowResizingEnum(m_GenSetting.bAllowColResizing, m_GenSetting.bAllowRowResizing)

            ' Only the Normal style receives a gridline direction; the Fixed style keeps its own.
            cfg.Styles("Normal").Border.Direction = GetBorderDirEnum(m_GenSetting.bColLine, m_GenSetting.bRowLine)

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Private Sub SetStyle(ByRef cfg As C1FlexGrid, ByVal sStyle As String, ByVal cs As MyCellStyle)
        Try
            With cfg.Styles(sStyle)

                .BackColor = cs.BackColor
                .ForeColor = cs.ForeColor
                .Border.Width = cs.Border.Width
                .Border.Color = cs.Border.Color
                .Font = cs.Font
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Function GetAllowResizingEnum(ByVal bAllowColResize As Boolean, ByVal bAllowRowResize As Boolean) As AllowResizingEnum
        Try
            ' Both flags give Both, a single flag gives only that axis, and neither gives None.
            If bAllowColResize = True And bAllowRowResize = True Then
                Return AllowResizingEnum.Both
            ElseIf bAllowColResize = True Then
                Return AllowResizingEnum.Columns
            ElseIf bAllowRowResize = True Then
                Return AllowResizingEnum.Rows
            Else
                Return AllowResizingEnum.None
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    Private Function GetBorderDirEnum(ByVal bColLine As Boolean, ByVal bRowLine As Boolean) As BorderDirEnum
        Try
            If bColLine = True And bRowLine = True Then
                Return BorderDirEnum.Both
            ElseIf bColLine = True Then
                Return BorderDirEnum.Vertical
            ElseIf bRowLine = True Then
                Return BorderDirEnum.Horizontal
            Else
                ' With neither flag set the result is Both, the same as with both flags set.
                Return BorderDirEnum.Both
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    Private Function GetMyType(ByVal oMyType As MyType) As Type
        Try
            Select Case oMyType
                Case MyType.Boolean
                    Return GetType(Boolean)
                Case MyType.Byte
                    Return GetType(Byte)
                Case MyType.Char
                    Return GetType(Char)
                Case MyType.DateTime
                    Return GetType(Date)
                Case MyType.DBNull
                    Return GetType(DBNull)
                Case MyType.Decimal
                    Return GetType(Decimal)
                Case MyType.Double
                    Return GetType(Double)
                ' Image columns get the Int16 data type.
                Case MyType.Image
                    Return GetType(Int16)
                Case MyType.Int16
                    Return GetType(Int16)
                Case MyType.Int32
                    Return GetType(Int32)
                Case MyType.Int64
                    Return GetType(Int64)
                Case MyType.Object
                    Return GetType(Object)
                Case MyType.Sbyte
                    Return GetType(SByte)
                Case MyType.Single
                    Return GetType(Single)
                Case MyType.String
                    Return GetType(String)
                Case MyType.UInt16
                    Return GetType(UInt16)
                Case MyType.UInt32
                    Return GetType(UInt32)
                Case MyType.UInt64
                    Return GetType(UInt64)
                ' Empty and any unlisted value fall back to Byte, as does the error path below.
                Case Else
                    Return GetType(Byte)
            End Select

        Catch ex As Exception
            ErrorLog(ex)
            Return GetType(System.Byte)
        End Try
    End Function


End Class
