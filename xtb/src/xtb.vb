Imports System.ComponentModel

''' <summary>
''' The product's validating text box, used by the designer code of the server's and the client
''' library's forms. Key presses are checked as they come (ValidKeys, DataType, CaseType,
''' AllowSpaces, AllowSplChars, AllowNegative, DecimalPlaces, Editable); on leaving, an empty box
''' takes DefaultText, and with ValidData set the data is checked (numbers for numeric types,
''' RangeMin..RangeMax, ValidKeysData) and focus stays until it passes or the box is emptied; an
''' empty Required box shows MustFillColor. Return moves to the next control with TabOnReturnKey.
''' The colour properties colour the box by its state.
''' </summary>
Public Class xtb
    Inherits TextBox

#Region "Enums"
    ' The forms' designer code names the same values with several spellings; each spelling is a
    ' member, and spellings that mean the same share a value. The numbers are those the designer
    ' code also writes with CType (DataType 0 on a file name, 4 on a client code and a percentage
    ' range, 5 on a percentage).
    Public Enum eDataType
        ' Any text
        Text = 0
        [String] = 0
        Str = 0
        S = 0
        eString = 0
        xString = 0
        StringType = 0
        GeneralText = 0
        General = 0
        CharString = 0
        CharacterData = 0
        All = 0
        eAll = 0
        All_Chars = 0
        None = 0
        ' Whole numbers
        [Integer] = 1
        Int = 1
        Int16 = 1
        I = 1
        eInteger = 1
        IntegerType = 1
        eLong = 1
        NonNegativeInteger = 1
        Nos_Only = 1
        ' Letters and digits
        ALPHANUMERIC = 4
        ' Numbers with up to DecimalPlaces decimals
        Numeric = 5
        NumericData = 5
        Num2dcplDec = 5
        xtl_DTYP_CURRENCYDOLLARS = 5
    End Enum

    Public Enum eCaseType
        ' Text kept as typed
        None = 0
        Normal = 0
        Any = 0
        AsIs = 0
        NoCaseCheck = 0
        noCaseChange = 0
        eNoCase = 0
        xCaseNone = 0
        NoCaps = 0
        eMixedCase = 0
        xtl_CASE_FREEVALUE = 0
        ' Typed letters made capitals
        Upper = 1
        UpperCase = 1
        AllCaps = 1
        UCase = 1
        eUcase = 1
    End Enum

    ' Alignment takes the values of HorizontalAlignment (0 left, 1 right, 2 centre); the designer
    ' code writes "left" under these names.
    Public Enum eAlign
        Left = 0
    End Enum
    Public Enum eAlignment
        Left = 0
        eLeft = 0
        LeftJustify = 0
    End Enum
    Public Enum eAligntype
        Left = 0
    End Enum
    Public Enum txtAlignment
        Left = 0
    End Enum

    Public Enum eAppearance
        Regular = 0
        Standard = 0
        Flat = 1
        NoBorder = 2
    End Enum

    ' BorderStyle1 is set from a plain number as well as from these names (also by C# code), so
    ' they are Integer constants: 0 no border, 1 single line, 2 sunken.
    Public Class eBorderStyle
        Public Const FixedSingle As Integer = 1
        Public Const Solid As Integer = 1
        Public Const BorderThin As Integer = 1
        Public Const Flat3D As Integer = 2
        Public Const BorderSunken As Integer = 2
        Public Const Adjustable As Integer = 2
    End Class
    Public Class eBorderType
        Public Const FixedSingle As Integer = 1
    End Class
#End Region

    Private m_bEditable As Boolean = True
    Private m_eAlignment As eAlign = eAlign.Left
    Private m_eAppearance As eAppearance = eAppearance.Regular
    Private m_iBorderStyle1 As Integer = eBorderStyle.FixedSingle
    Private m_bHasFocus As Boolean

    Public Sub New(ByVal container As IContainer)
        MyBase.New()
        If container IsNot Nothing Then container.Add(Me)
    End Sub

#Region "Properties"
    Public Property ValidKeys() As String = ""
    Public Property ValidKeysData() As String()
    Public Property ValidData() As Boolean
    Public Property Required() As Boolean
    Public Property RangeMin() As Double
    Public Property RangeMax() As Double
    Public Property DecimalPlaces() As Short
    Public Property DataType() As eDataType = eDataType.Text
    Public Property CaseType() As eCaseType = eCaseType.None
    Public Property AllowNegative() As Boolean
    Public Property AllowSpaces() As Boolean = True
    Public Property AllowSplChars() As Boolean = True
    Public Property TabOnReturnKey() As Boolean
    Public Property DefaultText() As String = ""
    Public Property GotFocusColor() As Color = SystemColors.Window
    Public Property LostFocusColor() As Color = SystemColors.Window
    Public Property LockedColor() As Color = SystemColors.Control
    Public Property LockedForeColor() As Color = SystemColors.WindowText
    Public Property DisabledColor() As Color = SystemColors.Control
    Public Property MustFillColor() As Color = SystemColors.Window
    ' Kept for the forms that set them; the box itself does not act on them.
    Public Property DateMask() As String = ""
    Public Property AutoCorrectDates() As Boolean
    Public Property AllowDefaultDate() As Boolean
    Public Property FieldName() As String = ""
    Public Property AssocCtl() As String = ""
    Public Property InlineLabel() As String = ""
    Public Property Persist() As Boolean
    Public Property MaintainState() As Boolean
    Public Property SaveData() As Boolean

    ''' <summary>False locks the box: no typing, LockedColor and LockedForeColor.</summary>
    Public Property Editable() As Boolean
        Get
            Return m_bEditable
        End Get
        Set(ByVal value As Boolean)
            m_bEditable = value
            Me.ReadOnly = Not value
            ApplyColors()
        End Set
    End Property

    Public Property Alignment() As eAlign
        Get
            Return m_eAlignment
        End Get
        Set(ByVal value As eAlign)
            m_eAlignment = value
            Me.TextAlign = CType(value, HorizontalAlignment)
        End Set
    End Property

    ''' <summary>NoBorder takes the border away; the others leave it to BorderStyle1.</summary>
    Public Property Appearance() As eAppearance
        Get
            Return m_eAppearance
        End Get
        Set(ByVal value As eAppearance)
            m_eAppearance = value
            If value = eAppearance.NoBorder Then Me.BorderStyle = BorderStyle.None
        End Set
    End Property

    Public Property BorderStyle1() As Integer
        Get
            Return m_iBorderStyle1
        End Get
        Set(ByVal value As Integer)
            m_iBorderStyle1 = value
            Select Case value
                Case 0 : Me.BorderStyle = BorderStyle.None
                Case 1 : Me.BorderStyle = BorderStyle.FixedSingle
                Case Else : Me.BorderStyle = BorderStyle.Fixed3D
            End Select
        End Set
    End Property
#End Region

#Region "Keys"
    ''' <summary>
    ''' True when the typed character may go into the box at the caret. Control keys (backspace
    ''' and the like) always pass.
    ''' </summary>
    Private Function IsKeyAllowed(ByVal cKey As Char) As Boolean
        If Char.IsControl(cKey) Then Return True
        If Not m_bEditable Then Return False
        If ValidKeys <> "" AndAlso ValidKeys.IndexOf(cKey) < 0 Then Return False
        If cKey = " "c Then Return AllowSpaces AndAlso DataType <> eDataType.Integer AndAlso DataType <> eDataType.Numeric
        ' The text as it would stand without the selection the key replaces.
        Dim sRest As String = Me.Text.Remove(Me.SelectionStart, Me.SelectionLength)
        Select Case DataType
            Case eDataType.Integer, eDataType.Numeric
                If Char.IsDigit(cKey) Then
                    If DataType = eDataType.Numeric Then
                        Dim iPoint As Integer = sRest.IndexOf("."c)
                        If iPoint >= 0 AndAlso Me.SelectionStart > iPoint AndAlso sRest.Length - iPoint - 1 >= DecimalPlaces Then Return False
                    End If
                    Return Not (Me.SelectionStart = 0 AndAlso sRest.StartsWith("-"))
                End If
                If cKey = "-"c Then Return AllowNegative AndAlso Me.SelectionStart = 0 AndAlso Not sRest.StartsWith("-")
                If cKey = "."c Then
                    If DataType <> eDataType.Numeric OrElse DecimalPlaces <= 0 OrElse sRest.IndexOf("."c) >= 0 Then Return False
                    Return sRest.Length - Me.SelectionStart <= DecimalPlaces
                End If
                Return False
            Case eDataType.ALPHANUMERIC
                Return Char.IsLetterOrDigit(cKey)
            Case Else
                Return Char.IsLetterOrDigit(cKey) OrElse AllowSplChars
        End Select
    End Function

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        If CaseType = eCaseType.Upper Then e.KeyChar = Char.ToUpper(e.KeyChar)
        If Not IsKeyAllowed(e.KeyChar) Then e.Handled = True
        MyBase.OnKeyPress(e)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        If Not e.Handled AndAlso TabOnReturnKey AndAlso e.KeyCode = Keys.Enter AndAlso Not (Me.Multiline AndAlso Me.AcceptsReturn) Then
            e.SuppressKeyPress = True
            If Me.Parent IsNot Nothing Then Me.Parent.SelectNextControl(Me, Not e.Shift, True, True, True)
        End If
    End Sub
#End Region

#Region "Validation"
    ''' <summary>
    ''' True when the text passes the checks ValidData asks for: a number for numeric types,
    ''' RangeMin..RangeMax (when RangeMax is above RangeMin) and ValidKeysData (when given). An
    ''' empty box passes; Required only colours it.
    ''' </summary>
    Private Function IsDataValid() As Boolean
        Dim sText As String = Me.Text.Trim
        If sText = "" Then Return True
        If DataType = eDataType.Integer OrElse DataType = eDataType.Numeric Then
            Dim dValue As Double
            If Not Double.TryParse(sText, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dValue) Then Return False
            If RangeMax > RangeMin AndAlso (dValue < RangeMin OrElse dValue > RangeMax) Then Return False
        End If
        If ValidKeysData IsNot Nothing AndAlso ValidKeysData.Length > 0 Then
            Return Array.IndexOf(ValidKeysData, sText) >= 0
        End If
        Return True
    End Function

    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        m_bHasFocus = True
        ApplyColors()
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        m_bHasFocus = False
        If Me.Text = "" AndAlso DefaultText <> "" Then Me.Text = DefaultText
        ApplyColors()
        MyBase.OnLeave(e)
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        If ValidData AndAlso m_bEditable AndAlso Not IsDataValid() Then
            e.Cancel = True
            Me.BackColor = MustFillColor
        End If
        MyBase.OnValidating(e)
    End Sub
#End Region

#Region "Colours"
    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        ApplyColors()
    End Sub

    Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
        MyBase.OnEnabledChanged(e)
        ApplyColors()
    End Sub

    ' Disabled, locked, focused, empty-but-required, or plain: one colour for each state.
    Private Sub ApplyColors()
        If Not Me.IsHandleCreated Then Return
        If Not Me.Enabled Then
            Me.BackColor = DisabledColor
        ElseIf Not m_bEditable Then
            Me.BackColor = LockedColor
            Me.ForeColor = LockedForeColor
        ElseIf m_bHasFocus Then
            Me.BackColor = GotFocusColor
        ElseIf Required AndAlso Me.Text.Trim = "" Then
            Me.BackColor = MustFillColor
        Else
            Me.BackColor = LostFocusColor
        End If
    End Sub
#End Region

End Class
