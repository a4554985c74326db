' Stand-in for Microsoft.Office.Interop.Excel: Excel is a host program that can't run here. Holds
' only what xHawkEyeServer clsUploadFile.ConvertXLS2CSVNew calls: ApplicationClass, Workbooks.Open/Item,
' Workbook.SaveAs(xlCSV)/Close, Quit. Opening reads the workbook's first (active) sheet through the
' ExcelDataReader package; SaveAs writes that sheet as comma-separated text.
Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlFileFormat
        xlCSV
    End Enum

    Public Class ApplicationClass
        Private m_oWorkbooks As New Workbooks

        Public ReadOnly Property Workbooks() As Workbooks
            Get
                Return m_oWorkbooks
            End Get
        End Property

        ' No dialogs are shown by this stand-in; the settings are kept as given.
        Public Property PromptForSummaryInfo() As Boolean
        Public Property DisplayAlerts() As Boolean = True

        Public Sub Quit()
            m_oWorkbooks.CloseAll()
        End Sub
    End Class

    Public Class Workbooks
        Private m_lstBooks As New List(Of Workbook)

        Public Function Open(ByVal sFileName As String) As Workbook
            Dim oBook As New Workbook(sFileName, Me)
            m_lstBooks.Add(oBook)
            Return oBook
        End Function

        ''' <summary>1-based, as the caller counts.</summary>
        Public ReadOnly Property Item(ByVal iIndex As Integer) As Workbook
            Get
                Return m_lstBooks(iIndex - 1)
            End Get
        End Property

        Friend Sub Remove(ByVal oBook As Workbook)
            m_lstBooks.Remove(oBook)
        End Sub

        Friend Sub CloseAll()
            m_lstBooks.Clear()
        End Sub
    End Class

    Public Class Workbook
        Private m_lstRows As New List(Of Object())
        Private m_oBooks As Workbooks

        Friend Sub New(ByVal sFileName As String, ByVal oBooks As Workbooks)
            m_oBooks = oBooks
            ' The first sheet is the active one when a workbook opens.
            Using fs As New FileStream(sFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using rdr As ExcelDataReader.IExcelDataReader = ExcelDataReader.ExcelReaderFactory.CreateReader(fs)
                    While rdr.Read()
                        Dim oRow(rdr.FieldCount - 1) As Object
                        For i As Integer = 0 To rdr.FieldCount - 1
                            oRow(i) = rdr.GetValue(i)
                        Next
                        m_lstRows.Add(oRow)
                    End While
                End Using
            End Using
        End Sub

        Public Sub SaveAs(ByVal sFileName As String, ByVal eFormat As XlFileFormat)
            ' Only xlCSV exists: the active sheet, one line per row, trailing empty cells dropped.
            Dim sb As New StringBuilder
            For Each oRow As Object() In m_lstRows
                Dim iLast As Integer = oRow.Length - 1
                While iLast >= 0 AndAlso CellText(oRow(iLast)) = ""
                    iLast -= 1
                End While
                For i As Integer = 0 To iLast
                    If i > 0 Then sb.Append(",")
                    sb.Append(CsvField(CellText(oRow(i))))
                Next
                sb.Append(vbCrLf)
            Next
            File.WriteAllText(sFileName, sb.ToString(), Encoding.Default)
        End Sub

        Public Sub Close()
            m_lstRows.Clear()
            m_oBooks.Remove(Me)
        End Sub

        Private Shared Function CellText(ByVal oValue As Object) As String
            If oValue Is Nothing OrElse IsDBNull(oValue) Then Return ""
            If TypeOf oValue Is Date Then
                Dim dt As Date = CDate(oValue)
                If dt.TimeOfDay = TimeSpan.Zero Then Return dt.ToString("dd-MMM-yyyy", CultureInfo.InvariantCulture)
                Return dt.ToString("dd-MMM-yyyy HH:mm:ss", CultureInfo.InvariantCulture)
            End If
            If TypeOf oValue Is Double Then Return CDbl(oValue).ToString(CultureInfo.InvariantCulture)
            If TypeOf oValue Is Boolean Then Return If(CBool(oValue), "TRUE", "FALSE")
            Return Convert.ToString(oValue, CultureInfo.InvariantCulture)
        End Function

        ' A field holding a comma, a quote or a line break is quoted, its quotes doubled.
        Private Shared Function CsvField(ByVal sText As String) As String
            If sText.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
                Return """" & sText.Replace("""", """""") & """"
            End If
            Return sText
        End Function
    End Class

End Namespace
