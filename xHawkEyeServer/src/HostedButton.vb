' Keeps a Button laid over one grid cell, tracking the cell through its Row and Column objects so
' the button follows the cell when indexes change. The constructor sets up the button, adds it to
' the grid's Controls and places it once, so later scrolling, resizing or reordering needs another
' UpdatePosition call. Exceptions are logged through ErrorLog, not thrown.
Imports ClassLibrary.mdlCommon
Friend Class HostedButton
    Friend _flex As C1.Win.C1FlexGrid.C1FlexGrid
    Private m_btn As Button
    Private m_row As C1.Win.C1FlexGrid.Row
    Private m_col As C1.Win.C1FlexGrid.Column
    Private m_seg As mdlCommon.eUploadType

    Public ReadOnly Property Row() As C1.Win.C1FlexGrid.Row
        Get
            Return m_row
        End Get
    End Property

    Public ReadOnly Property Col() As C1.Win.C1FlexGrid.Column
        Get
            Return m_col
        End Get
    End Property

    Public ReadOnly Property Segment() As mdlCommon.eUploadType
        Get
            Return m_seg
        End Get
    End Property

    Friend Sub New(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid, ByVal btn As Button, ByVal row As Integer, ByVal col As Integer, ByVal Seg As mdlCommon.eUploadType, ByVal sText As String, ByVal bState As Boolean)
        Try
            _flex = flex
            m_btn = btn
            ' An out-of-range row or col throws here and is logged, and the button is then never
            ' added to the grid.
            m_row = flex.Rows(row)
            m_col = flex.Cols(col)
            m_seg = Seg
            ' Tag points back to this HostedButton, so a click handler can reach Row, Col and Segment
            ' from the sender.
            m_btn.Tag = Me
            m_btn.Enabled = bState
            m_btn.BackColor = SystemColors.Control
            m_btn.Text = sText
            _flex.Controls.Add(m_btn)
            UpdatePosition()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Friend Function UpdatePosition() As Boolean
        Try
            Dim iRow As Integer = m_row.Index
            Dim iCol As Integer = m_col.Index
            ' A negative index means the row or column is no longer in the grid, so the button is
            ' left unchanged and False is returned.
            If Not (iRow >= 0 AndAlso iCol >= 0) Then
                Return False
            End If
            Dim rcCell As Rectangle = _flex.GetCellRect(iRow, iCol, False)
            ' A zero-size cell (hidden row or column) or a cell outside the client area hides the
            ' button, which still counts as success.
            If rcCell.Width <= 0 OrElse rcCell.Height <= 0 OrElse Not rcCell.IntersectsWith(_flex.ClientRectangle) Then
                m_btn.Visible = False
                Return True
            End If
            m_btn.Bounds = rcCell
            m_btn.Visible = True
            Return True
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

    Friend Sub UpdateCaption(ByVal sText As String)
        Try
            m_btn.Text = sText
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Friend Sub UpdateState(ByVal NewState As Boolean)
        Try
            m_btn.Enabled = NewState
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
