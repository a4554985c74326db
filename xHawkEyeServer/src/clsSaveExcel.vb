' Lets the user pick a file under the FileData folder beside the executable and writes grid or
' table data there as Excel, CSV or text. One SaveFileDialog is shared by every method, so each
' one resets its folder, extension, title and filter before showing it. Excel export splits large
' grids into several numbered workbooks, and GenerateFile builds delimited text from a DataTable
' before writing it. Errors are logged through ErrorLog and shown in a message box, or turned into
' an empty string by the functions.
Imports System.Text
Imports System.IO
Imports ClassLibrary.mdlCommon
Public Class clsSaveExcel
    Private sfdSaveFD As New SaveFileDialog
    ''' <summary>
    ''' Each save method creates this folder first if it is missing, so the dialog's
    ''' InitialDirectory exists before it opens.
    ''' </summary>
    Private sPath As String = System.Windows.Forms.Application.StartupPath & "\FileData"
    Private objFileIO As ClassLibrary.clsFileIO
    Public Sub SaveExcel(ByVal Grid As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim m_Value As Integer
        Dim m_Value1 As String
        Dim C1CellRange As C1.Win.C1FlexGrid.CellRange
        Try
            sfdSaveFD.InitialDirectory = sPath
            If Not Directory.Exists(sPath) Then
                Directory.CreateDirectory(sPath)
            End If
            sfdSaveFD.DefaultExt = ".xls"
            sfdSaveFD.Title = "Save As Excel"
            sfdSaveFD.Filter = "Excel files (*.xls)|*.xls"
            If sfdSaveFD.ShowDialog() = DialogResult.OK Then
                ' Number of full 65535-row blocks, and the loop writes m_Value + 1 files. Example:
                ' 150000 rows gives 2, so three files cover rows 1-65535, 65536-131070 and
                ' 131071-149999, with the last block cut short by Math.Min.
                m_Value = Grid.Rows.Count \ 65535
                If m_Value = 0 Then
                    ' InStrRev gives the 1-based position of the last dot, so C:\x\data.xls splits
                    ' into C:\x\data and .xls with the part number between them, giving data1.xls
                    ' even when only one file is written. A name without a dot makes Substring
                    ' throw, which the Catch reports.
                    Dim abs1 As String = sfdSaveFD.FileName.Substring(0, InStrRev(sfdSaveFD.FileName, ".") - 1)
                    m_Value1 = abs1 & (m_Value + 1).ToString
                    Dim m_Ext As String = sfdSaveFD.FileName.Substring(InStrRev(sfdSaveFD.FileName, ".") - 1)
                    ' Rows start at 1, so row 0 stays out of the selection. SelectedRowsOnly makes
                    ' SaveExcel write just this block, and IncludeFixedCells adds the fixed cells
                    ' to each file.
                    C1CellRange = Grid.GetCellRange(m_Value * 65535 + 1, 0, System.Math.Min((m_Value + 1) * 65535, Grid.Rows.Count - 1), Grid.Cols.Count - 1)
                    Grid.Select(C1CellRange, False)
                    Grid.SaveExcel(m_Value1 & m_Ext, "Sheet1", C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells Or C1.Win.C1FlexGrid.FileFlags.SelectedRowsOnly)
                Else
                    For i As Integer = 0 To m_Value
                        m_Value1 = sfdSaveFD.FileName.Substring(0, InStrRev(sfdSaveFD.FileName, ".") - 1)
                        m_Value1 = m_Value1 & (i + 1).ToString
                        Dim m_Ext As String = sfdSaveFD.FileName.Substring(InStrRev(sfdSaveFD.FileName, ".") - 1)
                        C1CellRange = Grid.GetCellRange(i * 65535 + 1, 0, System.Math.Min((i + 1) * 65535, Grid.Rows.Count - 1), Grid.Cols.Count - 1)
                        Grid.Select(C1CellRange, False)
                        Grid.SaveExcel(m_Value1 & m_Ext, "Sheet1", C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells Or C1.Win.C1FlexGrid.FileFlags.SelectedRowsOnly)
                    Next
                End If
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            MsgBox(ex.Message, , "Error to Save as Excel")
        End Try
    End Sub
    Public Sub SaveCSV(ByVal Grid As C1.Win.C1FlexGrid.C1FlexGrid)
        Try
            sfdSaveFD.InitialDirectory = sPath
            If Not Directory.Exists(sPath) Then
                Directory.CreateDirectory(sPath)
            End If
            sfdSaveFD.DefaultExt = ".csv"
            sfdSaveFD.Title = "Save As CSV"
            sfdSaveFD.Filter = "Excel files (*.csv)|*.csv"
            If sfdSaveFD.ShowDialog() = DialogResult.OK Then
                Dim sFile As String = sfdSaveFD.FileName
                ' Writes the whole grid as comma-separated text without any selection or row
                ' splitting.
                Grid.SaveGrid(sFile, C1.Win.C1FlexGrid.FileFormatEnum.TextComma)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            MsgBox(ex.Message, , "Error to Save as csv")
        End Try
    End Sub
    Public Sub Save2Notepad(ByVal sData As String)
        Dim objWriter As StreamWriter
        Try

            sfdSaveFD.InitialDirectory = sPath
            If Not Directory.Exists(sPath) Then
                Directory.CreateDirectory(sPath)
            End If
            sfdSaveFD.DefaultExt = ".txt"
            sfdSaveFD.Title = "Save As Text File"
            sfdSaveFD.Filter = "Text files (*.txt)|*.txt"
            If sfdSaveFD.ShowDialog() = DialogResult.OK Then
                Dim m_Name As String = sfdSaveFD.FileName.Substring(0, InStrRev(sfdSaveFD.FileName, ".") - 1)
                Dim m_Ext As String = sfdSaveFD.FileName.Substring(InStrRev(sfdSaveFD.FileName, ".") - 1)
                ' The name is split at the last dot and joined back unchanged, and a StreamWriter
                ' built from a path alone replaces any existing file.
                objWriter = New StreamWriter(m_Name & m_Ext)
                objWriter.Write(sData)
                objWriter.Close()
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            MsgBox(ex.Message, , "Error to Save as Text File")
        End Try
    End Sub
    ''' <summary>
    ''' Comma-separated shortcut to GenerateFile that never drops the two trailing columns, so only
    ''' the isLogFile trim applies.
    ''' </summary>
    Public Function GenerateCommaSep(ByVal dt As DataTable, Optional ByVal bWriteHeader As Boolean = False, Optional ByVal isLogFile As Boolean = False) As String
        Dim sFileData As String
        Try
            sFileData = GenerateFile(dt, ",", bWriteHeader, False, isLogFile)
            Return sFileData
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' The last two columns are dropped when isMaalPhodoFile is set, otherwise the last one when
    ''' isLogFile is set. For example, 5 columns with isLogFile gives iLength 4 and rows like
    ''' a,b,c,d. The text is returned even when the dialog is cancelled, and then it is empty
    ''' because nothing was appended.
    ''' </summary>
    Public Function GenerateFile(ByVal dt As DataTable, Optional ByVal sSeperator As String = ",", Optional ByVal bWriteHeader As Boolean = False, Optional ByVal isMaalPhodoFile As Boolean = False, Optional ByVal isLogFile As Boolean = False) As String
        Dim iLength As Integer
        Try
            Dim sDomain As String
            Dim sbDMXData As New StringBuilder
            iLength = dt.Columns.Count
            If isMaalPhodoFile = True Then
                iLength = iLength - 2
            ElseIf isLogFile = True Then
                iLength = iLength - 1
            End If
            sfdSaveFD.InitialDirectory = sPath
            If Not Directory.Exists(sPath) Then
                Directory.CreateDirectory(sPath)
            End If
            sfdSaveFD.DefaultExt = ".txt"
            sfdSaveFD.Title = "Save As Text File"
            sfdSaveFD.Filter = "Text files (*.txt)|*.txt"
            If sfdSaveFD.ShowDialog() = DialogResult.OK Then
                If bWriteHeader = True Then
                    ' Every header name gets a separator, the last one included, so the header
                    ' line ends with the separator while data lines do not.
                    For iCol As Integer = 0 To iLength - 2
                        sbDMXData.Append(dt.Columns(iCol).ColumnName.Trim & sSeperator)
                    Next
                    sbDMXData.Append(dt.Columns(iLength - 1).ColumnName.Trim & sSeperator)
                    sbDMXData.Append(vbCrLf)
                End If
                For iRow As Integer = 0 To dt.Rows.Count - 1
                    For iCol As Integer = 0 To iLength - 2
                        sbDMXData.Append(dt.Rows(iRow)(iCol).ToString.Trim & sSeperator)
                    Next
                    sbDMXData.Append(dt.Rows(iRow)(iLength - 1).ToString.Trim)
                    sbDMXData.Append(vbCrLf)
                Next
                sDomain = sfdSaveFD.FileName.Substring(0, InStrRev(sfdSaveFD.FileName, ".") - 1)
                sfdSaveFD.DefaultExt = sfdSaveFD.FileName.Substring(InStrRev(sfdSaveFD.FileName, ".") - 1)
                Dim objWriter As New StreamWriter(sDomain & "." & sfdSaveFD.DefaultExt)
                objWriter.Write(sbDMXData)
                objWriter.Close()
            End If
            Return (sbDMXData.ToString())
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return ""
        End Try
    End Function
End Class
