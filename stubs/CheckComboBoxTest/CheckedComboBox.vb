' Stand-in for CheckComboBoxTest.CheckedComboBox, an outside control not in the repo (nothing in
' the repo stands for it under another name). Written from the segment pickers that use it
' (AutoDownload frmAutoDownload, xHawkEyeServer frmChgSym/frmDayReset/frmFileImport/frmSMSFileGeneration, MasterUpdates
' frmMasterImport): a combo box that drops down a checked list; its text is the checked items
' joined by ValueSeparator, and it raises TextChanged when the checks change and ItemCheck before
' a check changes (the handler may alter e.NewValue).
Imports System.Text

Namespace CheckComboBoxTest

    Public Class CheckedComboBox
        Inherits ComboBox

        Private WithEvents m_lst As New CheckedListBox
        Private m_oPopup As New ToolStripDropDown
        Private m_oHost As ToolStripControlHost
        Private m_sValueSeparator As String = ", "

        Public Event ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs)

        Public Sub New()
            MyBase.New()
            Me.DropDownStyle = ComboBoxStyle.DropDown
            m_lst.BorderStyle = BorderStyle.None
            m_oHost = New ToolStripControlHost(m_lst)
            m_oHost.AutoSize = False
            m_oHost.Margin = Padding.Empty
            m_oHost.Padding = Padding.Empty
            m_oPopup.Padding = Padding.Empty
            m_oPopup.Items.Add(m_oHost)
        End Sub

        Public Shadows ReadOnly Property Items() As CheckedListBox.ObjectCollection
            Get
                Return m_lst.Items
            End Get
        End Property

        Public ReadOnly Property CheckedItems() As CheckedListBox.CheckedItemCollection
            Get
                Return m_lst.CheckedItems
            End Get
        End Property

        Public Property CheckOnClick() As Boolean
            Get
                Return m_lst.CheckOnClick
            End Get
            Set(ByVal value As Boolean)
                m_lst.CheckOnClick = value
            End Set
        End Property

        Public Property ValueSeparator() As String
            Get
                Return m_sValueSeparator
            End Get
            Set(ByVal value As String)
                m_sValueSeparator = value
            End Set
        End Property

        ''' <summary>The item last picked in the dropped-down list.</summary>
        Public Shadows Property SelectedIndex() As Integer
            Get
                Return m_lst.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                m_lst.SelectedIndex = value
            End Set
        End Property

        Public Function GetItemChecked(ByVal iIndex As Integer) As Boolean
            Return m_lst.GetItemChecked(iIndex)
        End Function

        Public Sub SetItemChecked(ByVal iIndex As Integer, ByVal bValue As Boolean)
            m_lst.SetItemChecked(iIndex, bValue)
            If Not m_lst.IsHandleCreated Then BuildText()
        End Sub

        Public Function GetItemCheckState(ByVal iIndex As Integer) As CheckState
            Return m_lst.GetItemCheckState(iIndex)
        End Function

        Public Sub SetItemCheckState(ByVal iIndex As Integer, ByVal eState As CheckState)
            m_lst.SetItemCheckState(iIndex, eState)
            If Not m_lst.IsHandleCreated Then BuildText()
        End Sub

        ' The list's state changes only after ItemCheck, so the text (and TextChanged, whose handlers read
        ' CheckedItems) follows once the list holds the new check: posted here, or at once after a check set
        ' in code before the list has a window (SetItemChecked, SetItemCheckState).
        Private Sub m_lst_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles m_lst.ItemCheck
            RaiseEvent ItemCheck(Me, e)
            If m_lst.IsHandleCreated Then m_lst.BeginInvoke(New MethodInvoker(AddressOf BuildText))
        End Sub

        Private Sub BuildText()
            Dim sb As New StringBuilder
            For i As Integer = 0 To m_lst.Items.Count - 1
                If m_lst.GetItemChecked(i) Then
                    If sb.Length > 0 Then sb.Append(m_sValueSeparator)
                    sb.Append(m_lst.GetItemText(m_lst.Items(i)))
                End If
            Next
            MyBase.Text = sb.ToString()
        End Sub

        ' The text is made from the checks only; typing into it is refused.
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnDropDown(ByVal e As EventArgs)
            MyBase.OnDropDown(e)
            BeginInvoke(New MethodInvoker(AddressOf ShowList))
        End Sub

        ' The combo box's own list is empty (the forms set its DropDownHeight to 1); the checked
        ' list drops down in its place, tall enough for up to 12 items.
        Private Sub ShowList()
            Me.DroppedDown = False
            Dim iRows As Integer = Math.Max(1, Math.Min(m_lst.Items.Count, 12))
            Dim iHeight As Integer = iRows * m_lst.ItemHeight + 4
            m_oHost.Size = New Size(Me.Width, iHeight)
            m_lst.Size = m_oHost.Size
            m_oPopup.Show(Me, 0, Me.Height)
            m_lst.Focus()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                m_oPopup.Dispose()
                m_lst.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
