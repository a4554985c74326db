' Stand-in for ComponentOne C1.Win.C1FlexGrid: CellStyle, CellBorder and CellStyleCollection, written
' from the product's callers. A style holds only the values set on it; the rest come from the style
' it is based on, and last from Normal (or Fixed for header cells) when the grid paints.
Imports System.Drawing

Namespace C1.Win.C1FlexGrid

    ''' <summary>The cell lines of a style: width, which sides (Direction) and colour.</summary>
    Public Class CellBorder
        Friend m_Owner As CellStyle
        Private m_Width As Integer = 1
        Private m_Direction As BorderDirEnum = BorderDirEnum.Both
        Private m_Color As Color = SystemColors.ControlDark
        Friend IsSet As Boolean

        Friend Sub New(ByVal owner As CellStyle)
            m_Owner = owner
        End Sub

        Private Function Source() As CellBorder
            Dim cs As CellStyle = m_Owner
            Do While cs IsNot Nothing
                If cs.m_Border IsNot Nothing AndAlso cs.m_Border.IsSet Then Return cs.m_Border
                cs = cs.BasedOn
            Loop
            Return Me
        End Function

        Private Sub Touch()
            If Not IsSet Then
                Dim src As CellBorder = Source()
                If src IsNot Me Then
                    m_Width = src.m_Width : m_Direction = src.m_Direction : m_Color = src.m_Color
                End If
                IsSet = True
            End If
            If m_Owner IsNot Nothing Then m_Owner.Changed()
        End Sub

        Public Property Width() As Integer
            Get
                Return Source().m_Width
            End Get
            Set(ByVal value As Integer)
                Touch() : m_Width = value
            End Set
        End Property

        Public Property Direction() As BorderDirEnum
            Get
                Return Source().m_Direction
            End Get
            Set(ByVal value As BorderDirEnum)
                Touch() : m_Direction = value
            End Set
        End Property

        Public Property Color() As Color
            Get
                Return Source().m_Color
            End Get
            Set(ByVal value As Color)
                Touch() : m_Color = value
            End Set
        End Property
    End Class

    ''' <summary>Look of cells: colours, font, alignment, border, format.</summary>
    Public Class CellStyle
        Private m_Name As String
        Friend BasedOn As CellStyle
        Friend m_Owner As CellStyleCollection
        Friend m_BackColor As Color?
        Friend m_ForeColor As Color?
        Friend m_Font As Font
        Friend m_TextAlign As TextAlignEnum?
        Friend m_ImageAlign As ImageAlignEnum?
        Friend m_Format As String
        Friend m_DataType As Type
        Friend m_WordWrap As Boolean?
        Friend m_Border As CellBorder
        Friend m_DefBack As Color = SystemColors.Window
        Friend m_DefFore As Color = SystemColors.WindowText

        Friend Sub New(ByVal sName As String, ByVal oBasedOn As CellStyle)
            m_Name = sName
            BasedOn = oBasedOn
            m_Border = New CellBorder(Me)
        End Sub

        Friend Sub Changed()
            If m_Owner IsNot Nothing Then m_Owner.RaiseChanged()
        End Sub

        Friend ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property

        Public Property BackColor() As Color
            Get
                If m_BackColor.HasValue Then Return m_BackColor.Value
                If BasedOn IsNot Nothing Then Return BasedOn.BackColor
                Return m_DefBack
            End Get
            Set(ByVal value As Color)
                m_BackColor = value : Changed()
            End Set
        End Property

        Public Property ForeColor() As Color
            Get
                If m_ForeColor.HasValue Then Return m_ForeColor.Value
                If BasedOn IsNot Nothing Then Return BasedOn.ForeColor
                Return m_DefFore
            End Get
            Set(ByVal value As Color)
                m_ForeColor = value : Changed()
            End Set
        End Property

        Public Property Font() As Font
            Get
                If m_Font IsNot Nothing Then Return m_Font
                If BasedOn IsNot Nothing Then Return BasedOn.Font
                Return Nothing
            End Get
            Set(ByVal value As Font)
                m_Font = value : Changed()
            End Set
        End Property

        Public Property TextAlign() As TextAlignEnum
            Get
                If m_TextAlign.HasValue Then Return m_TextAlign.Value
                If BasedOn IsNot Nothing Then Return BasedOn.TextAlign
                Return TextAlignEnum.GeneralCenter
            End Get
            Set(ByVal value As TextAlignEnum)
                m_TextAlign = value : Changed()
            End Set
        End Property

        Friend Property ImageAlign() As ImageAlignEnum
            Get
                If m_ImageAlign.HasValue Then Return m_ImageAlign.Value
                If BasedOn IsNot Nothing Then Return BasedOn.ImageAlign
                Return ImageAlignEnum.LeftCenter
            End Get
            Set(ByVal value As ImageAlignEnum)
                m_ImageAlign = value : Changed()
            End Set
        End Property

        Friend Property Format() As String
            Get
                If m_Format IsNot Nothing Then Return m_Format
                If BasedOn IsNot Nothing Then Return BasedOn.Format
                Return ""
            End Get
            Set(ByVal value As String)
                m_Format = value : Changed()
            End Set
        End Property

        Friend Property DataType() As Type
            Get
                If m_DataType IsNot Nothing Then Return m_DataType
                If BasedOn IsNot Nothing Then Return BasedOn.DataType
                Return Nothing
            End Get
            Set(ByVal value As Type)
                m_DataType = value : Changed()
            End Set
        End Property

        Friend Property WordWrap() As Boolean
            Get
                If m_WordWrap.HasValue Then Return m_WordWrap.Value
                If BasedOn IsNot Nothing Then Return BasedOn.WordWrap
                Return False
            End Get
            Set(ByVal value As Boolean)
                m_WordWrap = value : Changed()
            End Set
        End Property

        Public ReadOnly Property Border() As CellBorder
            Get
                Return m_Border
            End Get
        End Property

        ''' <summary>Reads "Key:Value;" pairs (BackColor, ForeColor, Font, TextAlign, Format, Border).</summary>
        Friend Sub ParseDefinition(ByVal sDef As String)
            For Each sPair As String In sDef.Split(";"c)
                Dim iPos As Integer = sPair.IndexOf(":"c)
                If iPos <= 0 Then Continue For
                Dim sKey As String = sPair.Substring(0, iPos).Trim()
                Dim sVal As String = sPair.Substring(iPos + 1).Trim()
                Try
                    Select Case sKey.ToLowerInvariant()
                        Case "backcolor" : BackColor = ParseColor(sVal)
                        Case "forecolor" : ForeColor = ParseColor(sVal)
                        Case "font"
                            Dim fc As New FontConverter()
                            Font = CType(fc.ConvertFromInvariantString(sVal), Font)
                        Case "textalign" : TextAlign = CType([Enum].Parse(GetType(TextAlignEnum), sVal, True), TextAlignEnum)
                        Case "imagealign" : ImageAlign = CType([Enum].Parse(GetType(ImageAlignEnum), sVal, True), ImageAlignEnum)
                        Case "format" : Format = sVal
                        Case "wordwrap" : WordWrap = Boolean.Parse(sVal)
                        Case "border"
                            ' Style,Width,Color,Direction (the style is not drawn)
                            Dim sParts() As String = sVal.Split(","c)
                            If sParts.Length > 1 Then Border.Width = CInt(sParts(1))
                            If sParts.Length > 2 Then Border.Color = ParseColor(sParts(2))
                            If sParts.Length > 3 Then Border.Direction = CType([Enum].Parse(GetType(BorderDirEnum), sParts(3), True), BorderDirEnum)
                    End Select
                Catch ex As Exception
                    ' a value this stand-in can't read keeps the default
                End Try
            Next
        End Sub

        Friend Shared Function ParseColor(ByVal sVal As String) As Color
            Dim sParts() As String = sVal.Split(","c)
            If sParts.Length = 3 Then Return Color.FromArgb(CInt(sParts(0)), CInt(sParts(1)), CInt(sParts(2)))
            If sParts.Length = 4 Then Return Color.FromArgb(CInt(sParts(0)), CInt(sParts(1)), CInt(sParts(2)), CInt(sParts(3)))
            Return ColorTranslator.FromHtml(sVal)
        End Function
    End Class

    ''' <summary>The grid's named styles: Normal, Fixed, Alternate, Highlight, Focus and those added.</summary>
    Public Class CellStyleCollection
        Implements IEnumerable

        Private m_Styles As New Dictionary(Of String, CellStyle)(StringComparer.OrdinalIgnoreCase)
        Private m_Order As New List(Of CellStyle)
        Friend Event StylesChanged As EventHandler

        Public Sub New()
            Dim csNormal As CellStyle = AddStyle("Normal", Nothing)
            Dim csFixed As CellStyle = AddStyle("Fixed", csNormal)
            csFixed.m_BackColor = SystemColors.Control
            csFixed.m_ForeColor = SystemColors.ControlText
            AddStyle("Alternate", csNormal)
            Dim csHigh As CellStyle = AddStyle("Highlight", csNormal)
            csHigh.m_BackColor = SystemColors.Highlight
            csHigh.m_ForeColor = SystemColors.HighlightText
            AddStyle("Focus", csNormal)
            AddStyle("Editor", csNormal)
        End Sub

        ''' <summary>Styles saved as text: entries "Name{Key:Value;...}" separated by tabs or new lines.</summary>
        Public Sub New(ByVal sStyles As String)
            Me.New()
            If String.IsNullOrEmpty(sStyles) Then Exit Sub
            For Each sEntry As String In sStyles.Split(New Char() {ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                Dim iOpen As Integer = sEntry.IndexOf("{"c)
                Dim iClose As Integer = sEntry.LastIndexOf("}"c)
                If iOpen <= 0 OrElse iClose < iOpen Then Continue For
                Dim sName As String = sEntry.Substring(0, iOpen).Trim()
                Dim cs As CellStyle = If(Contains(sName), Item(sName), Add(sName))
                cs.ParseDefinition(sEntry.Substring(iOpen + 1, iClose - iOpen - 1))
            Next
        End Sub

        Private Function AddStyle(ByVal sName As String, ByVal oBase As CellStyle) As CellStyle
            Dim cs As New CellStyle(sName, oBase)
            cs.m_Owner = Me
            m_Styles(sName) = cs
            m_Order.Add(cs)
            Return cs
        End Function

        Friend Sub RaiseChanged()
            RaiseEvent StylesChanged(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property Normal() As CellStyle
            Get
                Return m_Styles("Normal")
            End Get
        End Property

        Public ReadOnly Property Fixed() As CellStyle
            Get
                Return m_Styles("Fixed")
            End Get
        End Property

        Public ReadOnly Property Alternate() As CellStyle
            Get
                Return m_Styles("Alternate")
            End Get
        End Property

        Friend ReadOnly Property Highlight() As CellStyle
            Get
                Return m_Styles("Highlight")
            End Get
        End Property

        Friend ReadOnly Property Focus() As CellStyle
            Get
                Return m_Styles("Focus")
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal sName As String) As CellStyle
            Get
                Dim cs As CellStyle = Nothing
                m_Styles.TryGetValue(sName, cs)
                Return cs
            End Get
        End Property

        Friend ReadOnly Property Count() As Integer
            Get
                Return m_Order.Count
            End Get
        End Property

        Friend Function Contains(ByVal sName As String) As Boolean
            Return m_Styles.ContainsKey(sName)
        End Function

        ''' <summary>Adds a style based on Normal; a name already there returns that style.</summary>
        Public Function Add(ByVal sName As String) As CellStyle
            If Contains(sName) Then Return Item(sName)
            Return AddStyle(sName, Normal)
        End Function

        ''' <summary>A style for one cell range; not listed by name.</summary>
        Friend Function NewCustom(ByVal oBase As CellStyle) As CellStyle
            Dim cs As New CellStyle("", If(oBase, Normal))
            cs.m_Owner = Me
            Return cs
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Order.GetEnumerator()
        End Function
    End Class

End Namespace
