Imports System.IO
Imports ClassLibrary
Imports ClassLibrary.mdlCommon

''' <summary>
''' Saved look of one C1FlexGrid of a form: its columns, the header, body and alternate styles, the
''' up/down colours, resizing and grid lines. It follows the parent form: on Load it takes the grid's
''' own look, puts a saved one over it and raises AfterFormLoad; on FormClosed it writes the look
''' back. The grid's context menu gets "Grid Settings", which opens frmGridSettings on it.
''' </summary>
Public Class clsGridSettings

    Inherits clsSettings

    ''' <summary>
    ''' Line of a cell style; the colour's alpha is the line strength.
    ''' </summary>
    <Serializable()> Public Structure CellBorder
        Public Color As Color
        Public Width As Integer
    End Structure

    <Serializable()> Public Structure CellStyle
        Public BackColor As Color
        Public ForeColor As Color
        Public Font As Font
        Public Border As CellBorder
    End Structure

    ''' <summary>
    ''' Indexes into each grid's record; they must match the Add order in WriteSettings.
    ''' </summary>
    Public Const cGRIDNAME As Integer = 0
    Public Const cUSERNAME As Integer = 1
    Public Const cCOLINFO As Integer = 2
    Public Const cHEADER As Integer = 3
    Public Const cCONTENT As Integer = 4
    Public Const cALTERNATE As Integer = 5
    Public Const cUPCOLOR As Integer = 6
    Public Const cDNCOLOR As Integer = 7
    Public Const cCOLRESIZE As Integer = 8
    Public Const cROWRESIZE As Integer = 9
    Public Const cCOLLINE As Integer = 10
    Public Const cROWLINE As Integer = 11

    Public Event AfterFormLoad()

    Private WithEvents m_frmParent As Form
    Private WithEvents m_Grid As C1.Win.C1FlexGrid.C1FlexGrid
    Private m_sGridName As String
    Private m_bCloseOnEscapeKey As Boolean
    Private m_sColumnInfo As String = ""
    Private m_Header As CellStyle
    Private m_Content As CellStyle
    Private m_Alternate As CellStyle
    Private m_UpColor As CellStyle
    Private m_DnColor As CellStyle
    Private m_bAllowColResize As Boolean
    Private m_bAllowRowResize As Boolean
    Private m_bShowColLine As Boolean
    Private m_bShowRowLine As Boolean

#Region " Properties "
    Public Shadows Property ParentForm() As Form
        Get
            Return MyBase.ParentForm
        End Get
        Set(ByVal value As Form)
            MyBase.ParentForm = value
            m_frmParent = value
        End Set
    End Property

    ''' <summary>
    ''' The grid gets a "Grid Settings" item in its context menu (a menu is made when it has none).
    ''' </summary>
    Property Grid() As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return m_Grid
        End Get
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            m_Grid = value
            If m_Grid Is Nothing Then Exit Property
            If m_Grid.ContextMenuStrip Is Nothing Then m_Grid.ContextMenuStrip = New ContextMenuStrip
            m_Grid.ContextMenuStrip.Items.Add("Grid Settings", Nothing, AddressOf mnuGridSettings_Click)
        End Set
    End Property

    Property GridName() As String
        Get
            Return m_sGridName
        End Get
        Set(ByVal value As String)
            m_sGridName = value
        End Set
    End Property

    ''' <summary>
    ''' True lets Escape close the parent form from any of its controls.
    ''' </summary>
    Property CloseOnEscapeKey() As Boolean
        Get
            Return m_bCloseOnEscapeKey
        End Get
        Set(ByVal value As Boolean)
            m_bCloseOnEscapeKey = value
            If value AndAlso ParentForm IsNot Nothing Then ParentForm.KeyPreview = True
        End Set
    End Property

    Property Header() As CellStyle
        Get
            Return m_Header
        End Get
        Set(ByVal value As CellStyle)
            m_Header = value
        End Set
    End Property

    Property Content() As CellStyle
        Get
            Return m_Content
        End Get
        Set(ByVal value As CellStyle)
            m_Content = value
        End Set
    End Property

    Property Alternate() As CellStyle
        Get
            Return m_Alternate
        End Get
        Set(ByVal value As CellStyle)
            m_Alternate = value
        End Set
    End Property

    Property UpColor() As CellStyle
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As CellStyle)
            m_UpColor = value
        End Set
    End Property

    Property DnColor() As CellStyle
        Get
            Return m_DnColor
        End Get
        Set(ByVal value As CellStyle)
            m_DnColor = value
        End Set
    End Property

    Property AllowColResize() As Boolean
        Get
            Return m_bAllowColResize
        End Get
        Set(ByVal value As Boolean)
            m_bAllowColResize = value
        End Set
    End Property

    Property AllowRowResize() As Boolean
        Get
            Return m_bAllowRowResize
        End Get
        Set(ByVal value As Boolean)
            m_bAllowRowResize = value
        End Set
    End Property

    Property ShowColLine() As Boolean
        Get
            Return m_bShowColLine
        End Get
        Set(ByVal value As Boolean)
            m_bShowColLine = value
        End Set
    End Property

    Property ShowRowLine() As Boolean
        Get
            Return m_bShowRowLine
        End Get
        Set(ByVal value As Boolean)
            m_bShowRowLine = value
        End Set
    End Property

    ''' <summary>
    ''' The saved columns of the grid (C1FlexGrid ColumnInfo text).
    ''' </summary>
    Friend ReadOnly Property ColumnInfo() As String
        Get
            Return m_sColumnInfo
        End Get
    End Property
#End Region

#Region " Form Events "
    Private Sub m_frmParent_Load(ByVal sender As Object, ByVal e As EventArgs) Handles m_frmParent.Load
        Try
            ' The grid's own look stands until a saved one is read over it.
            GetSettingsFromUI()
            If ReadSettings() Then ApplySettings()
            RaiseEvent AfterFormLoad()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub m_frmParent_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles m_frmParent.FormClosed
        WriteSettings()
    End Sub

    Private Sub m_frmParent_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles m_frmParent.KeyDown
        Try
            If m_bCloseOnEscapeKey AndAlso e.KeyCode = Keys.Escape Then ParentForm.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog edits this object; what it saved into it is put on the grid and kept.
    ''' </summary>
    Private Sub mnuGridSettings_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim frm As New frmGridSettings
            frm.UserID = UserId
            frm.GridSettings = Me
            frm.ShowDialog(ParentForm)
            ApplySettings2Grid(m_Grid, Me, False)
            WriteSettings()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region

#Region " Settings "
    Public Overrides Sub GetSettingsFromUI()
        MyBase.GetSettingsFromUI()
        Try
            If m_Grid Is Nothing Then Exit Sub
            m_sColumnInfo = m_Grid.ColumnInfo
            m_Header = GetCellStyle(m_Grid.Styles.Fixed)
            m_Content = GetCellStyle(m_Grid.Styles.Normal)
            m_Alternate = GetCellStyle(m_Grid.Styles.Alternate)
            ' Up and down colours live only here; until set they are the body style on green and red.
            If m_UpColor.Font Is Nothing Then
                m_UpColor = m_Content
                m_UpColor.BackColor = Color.Green
                m_DnColor = m_Content
                m_DnColor.BackColor = Color.Red
            End If
            Select Case m_Grid.AllowResizing
                Case C1.Win.C1FlexGrid.AllowResizingEnum.Both
                    m_bAllowColResize = True : m_bAllowRowResize = True
                Case C1.Win.C1FlexGrid.AllowResizingEnum.Rows
                    m_bAllowColResize = False : m_bAllowRowResize = True
                Case C1.Win.C1FlexGrid.AllowResizingEnum.None
                    m_bAllowColResize = False : m_bAllowRowResize = False
                Case Else
                    m_bAllowColResize = True : m_bAllowRowResize = False
            End Select
            With m_Grid.Styles.Normal.Border
                m_bShowColLine = .Width > 0 AndAlso (.Direction And C1.Win.C1FlexGrid.BorderDirEnum.Vertical) <> 0
                m_bShowRowLine = .Width > 0 AndAlso (.Direction And C1.Win.C1FlexGrid.BorderDirEnum.Horizontal) <> 0
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Function GetCellStyle(ByVal cs As C1.Win.C1FlexGrid.CellStyle) As CellStyle
        Dim crs As New CellStyle
        crs.BackColor = cs.BackColor
        crs.ForeColor = cs.ForeColor
        crs.Font = If(cs.Font, m_Grid.Font)
        crs.Border.Color = cs.Border.Color
        crs.Border.Width = cs.Border.Width
        Return crs
    End Function

    Public Overrides Sub ApplySettings()
        MyBase.ApplySettings()
        ApplySettings2Grid(m_Grid, Me, True)
    End Sub

    Public Overrides Function ReadSettings(Optional ByVal sSettingsFileName As String = "") As Boolean
        MyBase.ReadSettings(sSettingsFileName)
        Try
            Dim sFileName As String = IIf(sSettingsFileName = "", GetSettingsFileName(), sSettingsFileName)
            If File.Exists(sFileName) Then
                Dim arrRec As ArrayList = ReadBinaryFile(sFileName)
                If arrRec IsNot Nothing Then
                    Dim hFile As Hashtable = arrRec(0)
                    If m_sGridName IsNot Nothing AndAlso hFile.Contains(m_sGridName) Then
                        Dim arrGrid As ArrayList = hFile(m_sGridName)
                        m_sColumnInfo = arrGrid(cCOLINFO)
                        m_Header = arrGrid(cHEADER)
                        m_Content = arrGrid(cCONTENT)
                        m_Alternate = arrGrid(cALTERNATE)
                        m_UpColor = arrGrid(cUPCOLOR)
                        m_DnColor = arrGrid(cDNCOLOR)
                        m_bAllowColResize = arrGrid(cCOLRESIZE)
                        m_bAllowRowResize = arrGrid(cROWRESIZE)
                        m_bShowColLine = arrGrid(cCOLLINE)
                        m_bShowRowLine = arrGrid(cROWLINE)
                        MyBase.HasData = True
                        Return True
                    End If
                End If
            End If
            MyBase.HasData = False
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Keeps the grid's record under GridName in the same file and table as the form records.
    ''' </summary>
    Public Overrides Function WriteSettings(Optional ByVal sSettingsFileName As String = "") As Boolean
        MyBase.WriteSettings(sSettingsFileName)
        Try
            GetSettingsFromUI()
            Dim arrGrid As New ArrayList
            arrGrid.Add(m_sGridName)
            arrGrid.Add(UserId)
            arrGrid.Add(m_sColumnInfo)
            arrGrid.Add(m_Header)
            arrGrid.Add(m_Content)
            arrGrid.Add(m_Alternate)
            arrGrid.Add(m_UpColor)
            arrGrid.Add(m_DnColor)
            arrGrid.Add(m_bAllowColResize)
            arrGrid.Add(m_bAllowRowResize)
            arrGrid.Add(m_bShowColLine)
            arrGrid.Add(m_bShowRowLine)
            Dim sFileName As String = IIf(sSettingsFileName = "", GetSettingsFileName(), sSettingsFileName)
            Dim arrRec As ArrayList = Nothing
            If File.Exists(sFileName) Then arrRec = ReadBinaryFile(sFileName)
            If arrRec Is Nothing Then
                Directory.CreateDirectory(Path.GetDirectoryName(sFileName.Replace("\", Path.DirectorySeparatorChar)))
                arrRec = New ArrayList
                arrRec.Add(New Hashtable)
            End If
            Dim hFile As Hashtable = arrRec(0)
            hFile(m_sGridName) = arrGrid
            Dim objFile As New clsFileIO
            objFile.Serialize2File(arrRec, sFileName)
            Return True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

#End Region

End Class
