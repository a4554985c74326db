' Stand-in for DevExpress.Utils and DevExpress.Data (appearance objects, display formats, summary
' types), written from the product's callers: only the members they use. The controls of this
' stand-in read these values when they draw.
Imports System.Drawing

Namespace DevExpress.Utils

    Public Enum HorzAlignment
        [Default]
        Near
        Center
        Far
    End Enum

    Public Enum VertAlignment
        [Default]
        Top
        Center
        Bottom
    End Enum

    Public Enum WordWrap
        [Default]
        Wrap
        NoWrap
    End Enum

    Public Enum FormatType
        None
        Numeric
        DateTime
        Custom
    End Enum

    ''' <summary>Which values of an appearance are used (set to True when the value is set).</summary>
    Public Class AppearanceOptions
        Public Property UseBackColor As Boolean
        Public Property UseForeColor As Boolean
        Public Property UseFont As Boolean
        Public Property UseBorderColor As Boolean
        Public Property UseTextOptions As Boolean
    End Class

    Public Class TextOptions
        Public Property HAlignment As HorzAlignment = HorzAlignment.Default
        Public Property VAlignment As VertAlignment = VertAlignment.Default
        Public Property WordWrap As WordWrap = WordWrap.Default
    End Class

    ''' <summary>Colours and font of one part of a control.</summary>
    Public Class AppearanceObject
        Private m_BackColor As Color = Color.Empty
        Private m_ForeColor As Color = Color.Empty
        Private m_Font As Font
        Private m_Options As New AppearanceOptions
        Private m_TextOptions As New TextOptions
        Friend Event Changed As EventHandler

        Public Property BackColor() As Color
            Get
                Return m_BackColor
            End Get
            Set(ByVal value As Color)
                m_BackColor = value
                m_Options.UseBackColor = Not value.IsEmpty
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property BackColor2 As Color = Color.Empty
        Public Property BorderColor As Color = Color.Empty
        Public Property GradientMode As System.Drawing.Drawing2D.LinearGradientMode

        Public Property ForeColor() As Color
            Get
                Return m_ForeColor
            End Get
            Set(ByVal value As Color)
                m_ForeColor = value
                m_Options.UseForeColor = Not value.IsEmpty
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Font() As Font
            Get
                Return m_Font
            End Get
            Set(ByVal value As Font)
                m_Font = value
                m_Options.UseFont = value IsNot Nothing
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public ReadOnly Property Options() As AppearanceOptions
            Get
                Return m_Options
            End Get
        End Property

        Public ReadOnly Property TextOptions() As TextOptions
            Get
                Return m_TextOptions
            End Get
        End Property

        ''' <summary>Applies the used values to a WinForms control.</summary>
        Friend Sub ApplyTo(ByVal ctl As Control)
            If m_Options.UseBackColor AndAlso Not m_BackColor.IsEmpty Then ctl.BackColor = m_BackColor
            If m_Options.UseForeColor AndAlso Not m_ForeColor.IsEmpty Then ctl.ForeColor = m_ForeColor
            If m_Options.UseFont AndAlso m_Font IsNot Nothing Then ctl.Font = m_Font
        End Sub

        ''' <summary>Applies the used values to a grid cell style.</summary>
        Friend Sub ApplyTo(ByVal cs As DataGridViewCellStyle)
            If m_Options.UseBackColor AndAlso Not m_BackColor.IsEmpty Then cs.BackColor = m_BackColor
            If m_Options.UseForeColor AndAlso Not m_ForeColor.IsEmpty Then cs.ForeColor = m_ForeColor
            If m_Options.UseFont AndAlso m_Font IsNot Nothing Then cs.Font = m_Font
            Select Case m_TextOptions.HAlignment
                Case HorzAlignment.Near : cs.Alignment = DataGridViewContentAlignment.MiddleLeft
                Case HorzAlignment.Center : cs.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case HorzAlignment.Far : cs.Alignment = DataGridViewContentAlignment.MiddleRight
            End Select
            If m_TextOptions.WordWrap = WordWrap.Wrap Then cs.WrapMode = DataGridViewTriState.True
        End Sub
    End Class

    ''' <summary>How a column shows its values: FormatString applied to numbers/dates.</summary>
    Public Class FormatInfo
        Friend Event Changed As EventHandler
        Private m_FormatType As FormatType = FormatType.None
        Private m_FormatString As String = ""

        Public Property FormatType() As FormatType
            Get
                Return m_FormatType
            End Get
            Set(ByVal value As FormatType)
                m_FormatType = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property FormatString() As String
            Get
                Return m_FormatString
            End Get
            Set(ByVal value As String)
                m_FormatString = If(value, "")
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

End Namespace

Namespace DevExpress.Data
    Public Enum SummaryItemType
        Sum
        Min
        Max
        Count
        Average
        Custom
        None
    End Enum
End Namespace

Namespace DevExpress.Data.Filtering
    ''' <summary>A filter condition as text; the callers only import its namespace.</summary>
    Public Class CriteriaOperator
        Private m_Text As String
        Public Sub New(ByVal sText As String)
            m_Text = sText
        End Sub
    End Class
End Namespace
