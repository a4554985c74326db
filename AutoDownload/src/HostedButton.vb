' Two wrapper classes pin a WinForms control, a progress bar or a button, over one cell of a
' C1FlexGrid. Each constructor stores the grid and the Row and Column objects for the given
' indices. It sets the control's Tag back to the wrapper, adds the control to the grid's Controls
' and places it at once. The control moves only when UpdatePosition runs, which re-reads the cell
' rectangle from the current indices, so the owner has to call it again after the grid scrolls or
' resizes. Exceptions are passed to ErrorLog rather than rethrown.
Imports ClassLibrary

Public Class HostedProgBar
    Inherits Object
    '-------------------------------------------------------------------------
    'friend variables
    Friend _flex As C1.Win.C1FlexGrid.C1FlexGrid
    '-------------------------------------------------------------------------
    'member variables:
    Private m_ProgBar As Windows.Forms.ProgressBar
    ''' <summary>
    ''' Row and Column objects are kept instead of integer indices, so the current Index is read on
    ''' every reposition; a negative Index is taken to mean the row or column has left the grid.
    ''' </summary>
    Private m_row As C1.Win.C1FlexGrid.Row
    Private m_col As C1.Win.C1FlexGrid.Column
    ''' <summary>
    ''' The caller's identifier is stored and returned unchanged and is not used inside the class.
    ''' </summary>
    Private m_sKey As String
    '-------------------------------------------------------------------------
    Public ReadOnly Property Row() As C1.Win.C1FlexGrid.Row
        Get
            Row = m_row
        End Get
    End Property
    Public ReadOnly Property Col() As C1.Win.C1FlexGrid.Column
        Get
            Col = m_col
        End Get
    End Property
    Public ReadOnly Property Key() As String
        Get
            Key = m_sKey
        End Get
    End Property
    Public Property Maximum As Integer
        Get
            Maximum = m_ProgBar.Maximum
        End Get
        Set(value As Integer)
            m_ProgBar.Maximum = value
        End Set
    End Property
    Public Property Minimum As Integer
        Get
            Minimum = m_ProgBar.Minimum
        End Get
        Set(value As Integer)
            m_ProgBar.Minimum = value
        End Set
    End Property
    Public Property Value As Integer
        Get
            Value = m_ProgBar.Value
        End Get
        Set(value As Integer)
            ' ProgressBar rejects a value outside Minimum..Maximum with an exception, and this
            ' setter has no handler.
            m_ProgBar.Value = value
            ' Refresh repaints the bar immediately, so progress shows even while the UI thread
            ' stays busy between message-loop passes.
            m_ProgBar.Refresh()
        End Set
    End Property
    '-------------------------------------------------------------------------
    'friend functions:
    Friend Sub New(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid,
                 ByVal ProgBar As Windows.Forms.ProgressBar,
                 ByVal row As Integer,
                 ByVal col As Integer,
                 ByVal Key As String)
        Try
            _flex = flex
            m_ProgBar = ProgBar
            m_row = flex.Rows(row)
            m_col = flex.Cols(col)
            ' With Tag pointing back to the wrapper, any code holding only the control can reach
            ' its Key, Row and Col.
            m_ProgBar.Tag = Me
            m_sKey = Key
            _flex.Controls.Add(m_ProgBar)
            UpdatePosition()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub Remove(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid,
                 ByVal ProgBar As Windows.Forms.ProgressBar,
                 ByVal row As Integer,
                 ByVal col As Integer,
                 ByVal Key As String)
        Try

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    '-------------------------------------------------------------------------
    Friend Function UpdatePosition() As Boolean
        Try
            Dim nRow As Integer = m_row.Index
            Dim nCol As Integer = m_col.Index
            If (nRow < 0 OrElse nCol < 0) Then
                UpdatePosition = False
                Exit Function
            End If
            Dim rc As Rectangle = _flex.GetCellRect(nRow, nCol, False)
            ' The bar is drawn 10 pixels tall, so it is hidden when the cell is no taller than
            ' that, has no width, or lies outside the grid's visible client area.
            If rc.Width <= 0 OrElse rc.Height <= 10 OrElse Not rc.IntersectsWith(_flex.ClientRectangle) Then
                m_ProgBar.Visible = False
            Else
                Dim h As Integer = rc.Height
                ' Example: a cell at (50,20) sized 100x24 becomes x=51 and width 98. The height
                ' becomes 10, and the top becomes 20+(24-10)\2=27, which centres the bar
                ' vertically.
                rc.Inflate(-1, 0)
                rc.Height = 10
                rc.Location = New Point(rc.Left, rc.Top + ((h - rc.Height) \ 2))
                m_ProgBar.Bounds = rc
                m_ProgBar.Visible = True
            End If
            ' True covers both the shown and the hidden case. False comes only from a negative
            ' index or from an exception, because the function's default value is False.
            UpdatePosition = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    '-------------------------------------------------------------------------
End Class
Public Class HostedButton
    Inherits Object
    '-------------------------------------------------------------------------
    'friend variables
    Friend _flex As C1.Win.C1FlexGrid.C1FlexGrid
    '-------------------------------------------------------------------------
    'member variables:
    Private m_btn As System.Windows.Forms.Button
    Private m_row As C1.Win.C1FlexGrid.Row
    Private m_col As C1.Win.C1FlexGrid.Column
    Private m_sKey As String
    '-------------------------------------------------------------------------
    ReadOnly Property Row() As C1.Win.C1FlexGrid.Row
        Get
            Row = m_row
        End Get
    End Property

    ReadOnly Property Col() As C1.Win.C1FlexGrid.Column
        Get
            Col = m_col
        End Get
    End Property

    ReadOnly Property Key() As String
        Get
            Key = m_sKey
        End Get
    End Property
    '-------------------------------------------------------------------------
    'friend functions:
    Friend Sub New(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid,
                 ByVal btn As System.Windows.Forms.Button,
                 ByVal row As Integer,
                 ByVal col As Integer,
                 ByVal sText As String,
                 ByVal bState As Boolean,
                 ByVal Key As String)
        Try
            _flex = flex
            m_row = flex.Rows(row)
            m_col = flex.Cols(col)
            m_btn = btn
            m_btn.Tag = Me
            m_btn.Enabled = bState
            ' Setting BackColor explicitly stops the button from taking on the grid's ambient
            ' background colour.
            m_btn.BackColor = System.Drawing.SystemColors.Control
            m_btn.Text = sText
            m_sKey = Key
            _flex.Controls.Add(m_btn)
            UpdatePosition()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    '-------------------------------------------------------------------------
    Friend Function UpdatePosition() As Boolean
        Try
            Dim nRow As Integer = m_row.Index
            Dim nCol As Integer = m_col.Index
            If (nRow < 0 OrElse nCol < 0) Then
                UpdatePosition = False
                Exit Function
            End If
            Dim rc As Rectangle = _flex.GetCellRect(nRow, nCol, False)
            ' The button fills the whole cell, so any positive height is enough, unlike the
            ' progress bar's 10-pixel minimum.
            If rc.Width <= 0 OrElse rc.Height <= 0 OrElse
                  Not rc.IntersectsWith(_flex.ClientRectangle) Then
                m_btn.Visible = False
                UpdatePosition = True
                Exit Function
            End If
            ' The bounds are exactly the cell rectangle, with no inset.
            m_btn.Bounds = rc
            m_btn.Visible = True
            UpdatePosition = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    '-------------------------------------------------------------------------
    Friend Sub UpdateCaption(ByVal sText As String)
        Try
            m_btn.Text = sText
            ' Refresh repaints the new caption at once instead of waiting for the next paint
            ' message.
            m_btn.Refresh()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    '-------------------------------------------------------------------------
End Class
