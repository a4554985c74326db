Imports ClassLibrary.mdlCommon

Public Module mdlGridSettings

    ''' <summary>
    ''' Puts the saved look on a grid: header (Fixed), body (Normal) and alternate styles, resizing and
    ''' grid lines. bWithColumns also puts back the saved columns; the settings dialog's preview keeps
    ''' its own.
    ''' </summary>
    Public Sub ApplySettings2Grid(ByVal c1fg As C1.Win.C1FlexGrid.C1FlexGrid, ByVal objSettings As clsGridSettings, ByVal bWithColumns As Boolean)
        Try
            If c1fg Is Nothing OrElse objSettings Is Nothing Then Exit Sub
            If bWithColumns AndAlso objSettings.ColumnInfo <> "" Then c1fg.ColumnInfo = objSettings.ColumnInfo
            SetCellStyle(c1fg.Styles.Fixed, objSettings.Header)
            SetCellStyle(c1fg.Styles.Normal, objSettings.Content)
            SetCellStyle(c1fg.Styles.Alternate, objSettings.Alternate)

            If objSettings.AllowColResize And objSettings.AllowRowResize Then
                c1fg.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
            ElseIf objSettings.AllowColResize Then
                c1fg.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Columns
            ElseIf objSettings.AllowRowResize Then
                c1fg.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Rows
            Else
                c1fg.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
            End If

            ' With neither line shown the direction stays; the width of 0 hides the lines.
            If objSettings.ShowColLine And objSettings.ShowRowLine Then
                c1fg.Styles.Normal.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Both
            ElseIf objSettings.ShowColLine Then
                c1fg.Styles.Normal.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Vertical
            ElseIf objSettings.ShowRowLine Then
                c1fg.Styles.Normal.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Horizontal
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub SetCellStyle(ByVal cs As C1.Win.C1FlexGrid.CellStyle, ByVal crs As clsGridSettings.CellStyle)
        cs.BackColor = crs.BackColor
        cs.ForeColor = crs.ForeColor
        If crs.Font IsNot Nothing Then cs.Font = crs.Font
        cs.Border.Color = crs.Border.Color
        cs.Border.Width = crs.Border.Width
    End Sub

End Module
