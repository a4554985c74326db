' Stand-in for the DevExpress XtraEditors WinForms controls the product uses (XtraForm, LabelControl,
' SimpleButton, GroupControl, CheckEdit, TextEdit, ComboBoxEdit, DateEdit), written from the
' product's callers and built on the plain WinForms controls: each keeps the editor's own members
' the callers use (Properties, EditValue, Appearance, ...) and applies them to the control.
Imports System.ComponentModel
Imports System.Drawing
Imports DevExpress.Utils

Namespace DevExpress.XtraEditors

    Public Class XtraForm
        Inherits Form
        Private WithEvents m_Appearance As New AppearanceObject

        Public ReadOnly Property Appearance() As AppearanceObject
            Get
                Return m_Appearance
            End Get
        End Property

        Private Sub m_Appearance_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles m_Appearance.Changed
            m_Appearance.ApplyTo(Me)
        End Sub
    End Class

    Public Class LabelControl
        Inherits Label
        Private WithEvents m_Appearance As New AppearanceObject

        Public Sub New()
            AutoSize = True
        End Sub

        Public ReadOnly Property Appearance() As AppearanceObject
            Get
                Return m_Appearance
            End Get
        End Property

        Private Sub m_Appearance_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles m_Appearance.Changed
            m_Appearance.ApplyTo(Me)
        End Sub
    End Class

    Public Class SimpleButton
        Inherits Button
        Private WithEvents m_Appearance As New AppearanceObject

        Public ReadOnly Property Appearance() As AppearanceObject
            Get
                Return m_Appearance
            End Get
        End Property

        Private Sub m_Appearance_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles m_Appearance.Changed
            m_Appearance.ApplyTo(Me)
        End Sub
    End Class

    Public Class GroupControl
        Inherits GroupBox
        Implements ISupportInitialize
        Private WithEvents m_Appearance As New AppearanceObject

        ''' <summary>The designer brackets its set-up with these; a group box needs nothing deferred.</summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property Appearance() As AppearanceObject
            Get
                Return m_Appearance
            End Get
        End Property

        Private Sub m_Appearance_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles m_Appearance.Changed
            m_Appearance.ApplyTo(Me)
        End Sub
    End Class

    Public Class CheckEdit
        Inherits CheckBox
        Private m_Properties As Repository.RepositoryItemCheckEdit

        Public Sub New()
            m_Properties = New Repository.RepositoryItemCheckEdit(Me)
        End Sub

        Public ReadOnly Property Properties() As Repository.RepositoryItemCheckEdit
            Get
                Return m_Properties
            End Get
        End Property

    End Class

    ''' <summary>A text box; Properties.Mask Numeric lets only numbers be typed.</summary>
    Public Class TextEdit
        Inherits TextBox
        Private m_Properties As Repository.RepositoryItemTextEdit
        Public Event EditValueChanged As EventHandler

        Public Sub New()
            m_Properties = New Repository.RepositoryItemTextEdit(Me)
        End Sub

        Public ReadOnly Property Properties() As Repository.RepositoryItemTextEdit
            Get
                Return m_Properties
            End Get
        End Property

        Public Property EditValue() As Object
            Get
                Return Text
            End Get
            Set(ByVal value As Object)
                Text = If(value Is Nothing OrElse value Is DBNull.Value, "", value.ToString())
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse Char.IsControl(e.KeyChar) Then Exit Sub
            If m_Properties.Mask.MaskType = Mask.MaskType.Numeric Then
                Dim sSep As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                If Not (Char.IsDigit(e.KeyChar) OrElse e.KeyChar.ToString() = sSep OrElse e.KeyChar = "-"c) Then e.Handled = True
            End If
        End Sub
    End Class

    ''' <summary>A combo box whose list is Properties.Items.</summary>
    Public Class ComboBoxEdit
        Inherits ComboBox
        Private m_Properties As Repository.RepositoryItemComboBox

        Public Sub New()
            m_Properties = New Repository.RepositoryItemComboBox(Me)
        End Sub

        Public ReadOnly Property Properties() As Repository.RepositoryItemComboBox
            Get
                Return m_Properties
            End Get
        End Property

    End Class

    ''' <summary>A date picker; DateTime and EditValue are its date.</summary>
    Public Class DateEdit
        Inherits DateTimePicker
        Private m_Properties As Repository.RepositoryItemDateEdit

        Public Sub New()
            m_Properties = New Repository.RepositoryItemDateEdit(Me)
            Format = DateTimePickerFormat.Short
        End Sub

        Public ReadOnly Property Properties() As Repository.RepositoryItemDateEdit
            Get
                Return m_Properties
            End Get
        End Property

        Public Property DateTime() As Date
            Get
                Return Value
            End Get
            Set(ByVal v As Date)
                Value = v
            End Set
        End Property

        Public Property EditValue() As Object
            Get
                Return Value
            End Get
            Set(ByVal v As Object)
                If v Is Nothing OrElse v Is DBNull.Value Then Exit Property
                Value = CDate(v)
            End Set
        End Property

    End Class

End Namespace

Namespace DevExpress.XtraEditors.Mask
    Public Enum MaskType
        None
        Numeric
        DateTime
        RegEx
        Simple
    End Enum

    Public Class MaskProperties
        Public Property MaskType As MaskType = MaskType.None
        Public Property PlaceHolder As Char = "_"c
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Controls
    Public Enum ButtonPredefines
        Combo
        Ellipsis
        DropDown
        Glyph
    End Enum

    ''' <summary>A button of an editor (the combo arrow and the like); the WinForms control draws its own.</summary>
    Public Class EditorButton
        Private m_Kind As ButtonPredefines = ButtonPredefines.Combo

        Public Sub New()
        End Sub

        Public Sub New(ByVal kind As ButtonPredefines)
            m_Kind = kind
        End Sub

    End Class

    Public Class EditorButtonCollection
        Inherits List(Of EditorButton)
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>Settings of a text editor, applied to its control.</summary>
    Public Class RepositoryItemTextEdit
        Implements ISupportInitialize
        Protected m_Owner As Control
        Private WithEvents m_Appearance As New AppearanceObject
        Private m_Mask As New Mask.MaskProperties
        Private m_Buttons As New Controls.EditorButtonCollection

        Friend Sub New(ByVal owner As Control)
            m_Owner = owner
        End Sub

        ''' <summary>The designer brackets an editor's settings with these; each setting applies at once.</summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Property MaxLength() As Integer
            Get
                If TypeOf m_Owner Is TextBoxBase Then Return CType(m_Owner, TextBoxBase).MaxLength
                If TypeOf m_Owner Is ComboBox Then Return CType(m_Owner, ComboBox).MaxLength
                Return 0
            End Get
            Set(ByVal value As Integer)
                If TypeOf m_Owner Is TextBoxBase Then CType(m_Owner, TextBoxBase).MaxLength = If(value <= 0, 32767, value)
                If TypeOf m_Owner Is ComboBox Then CType(m_Owner, ComboBox).MaxLength = Math.Max(0, value)
            End Set
        End Property

        Public ReadOnly Property Mask() As Mask.MaskProperties
            Get
                Return m_Mask
            End Get
        End Property

        Public ReadOnly Property Appearance() As AppearanceObject
            Get
                Return m_Appearance
            End Get
        End Property

        Public ReadOnly Property Buttons() As Controls.EditorButtonCollection
            Get
                Return m_Buttons
            End Get
        End Property

        Private Sub m_Appearance_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles m_Appearance.Changed
            If m_Owner IsNot Nothing Then m_Appearance.ApplyTo(m_Owner)
        End Sub
    End Class

    Public Class RepositoryItemComboBox
        Inherits RepositoryItemTextEdit

        Friend Sub New(ByVal owner As ComboBox)
            MyBase.New(owner)
        End Sub

        ''' <summary>The list of the combo box.</summary>
        Public ReadOnly Property Items() As ComboBox.ObjectCollection
            Get
                Return CType(m_Owner, ComboBox).Items
            End Get
        End Property
    End Class

    Public Class RepositoryItemDateEdit
        Inherits RepositoryItemTextEdit
        Private m_VistaTime As New RepositoryItemTextEdit(Nothing)

        Friend Sub New(ByVal owner As DateTimePicker)
            MyBase.New(owner)
        End Sub

        ''' <summary>Settings of the time part (its buttons).</summary>
        Public ReadOnly Property VistaTimeProperties() As RepositoryItemTextEdit
            Get
                Return m_VistaTime
            End Get
        End Property
    End Class

    Public Class RepositoryItemCheckEdit
        Implements ISupportInitialize
        Private m_Owner As CheckBox
        Private WithEvents m_Appearance As New AppearanceObject

        Friend Sub New(ByVal owner As CheckBox)
            m_Owner = owner
        End Sub

        ''' <summary>The designer brackets an editor's settings with these; each setting applies at once.</summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>The text beside the box.</summary>
        Public Property Caption() As String
            Get
                Return m_Owner.Text
            End Get
            Set(ByVal value As String)
                m_Owner.Text = value
            End Set
        End Property

        Public ReadOnly Property Appearance() As AppearanceObject
            Get
                Return m_Appearance
            End Get
        End Property

        Private Sub m_Appearance_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles m_Appearance.Changed
            If m_Owner IsNot Nothing Then m_Appearance.ApplyTo(m_Owner)
        End Sub
    End Class

End Namespace
