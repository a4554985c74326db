' Builds a comma-separated log file from a DataTable of orders. Callers set FileType, dtFile and
' FileName, then call CreateFile, which writes a fixed header followed by one line per table row.
' FileType chooses the layout of each line. CreateFile never reads its Object parameter, and its
' signature fits a thread-pool or timer callback.
Imports System.Text
Imports ClassLibrary
Public Class clsMaalfodoLog
    Private m_sFileType As String
    Private m_dtFile As DataTable
    Private m_sFileName As String

    Public Property FileType() As String
        Get
            Return m_sFileType
        End Get
        Set(ByVal value As String)
            m_sFileType = value
        End Set
    End Property

    Public Property dtFile() As DataTable
        Get
            Return m_dtFile
        End Get
        Set(ByVal value As DataTable)
            m_dtFile = value
        End Set
    End Property
    Public Property FileName() As String
        Get
            Return m_sFileName
        End Get
        Set(ByVal value As String)
            m_sFileName = value
        End Set
    End Property

    Public Sub CreateFile(ByVal state As Object)
        Try
            Dim oFIle As New clsFileIO
            Dim sContent As String = String.Empty
            ' If getLogDt fails it returns an empty string, so the file still receives the header
            ' on its own.
            sContent += GenerateHeader()
            sContent += getLogDt(m_dtFile, m_sFileType)
            oFIle.WriteToFile(m_sFileName, sContent, True)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Public Function GenerateHeader() As String
        Try
            ' There are seven headings. Each data line supplies six layout fields, then the
            ' table's last column as the seventh, RequireMent.
            Return "ClientCode,Exchange,BuySellIndicator,Scrip,Quantity,Price,RequireMent" & vbCrLf
        Catch ex As Exception
            ErrorLog(ex)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' The layout match ignores case. Any FileType other than ONLINE, ELMEVEXNEAT or ELMEVEXBSE falls
    ''' through to the CLIENT_ID layout. Each layout reads its own source column names, so a table
    ''' missing one of them throws and yields an empty string.
    ''' </summary>
    Private Function getLogDt(ByVal mDt As DataTable, ByVal sType As String) As String
        Try

            Dim sb As New System.Text.StringBuilder

            ' Read once, so every row's final field comes from the same last column, whatever its
            ' name.
            Dim totalColumn = mDt.Columns.Count
            Dim SpaceSep As String = ","
            ' An empty table writes no lines, leaving only the header in the file.
            For iRow = 0 To mDt.Rows.Count - 1
                ' If FileType is Nothing, sType.ToString throws and the method returns an empty
                ' string. ONLINE is the only layout that fills Exchange and reads Price_Value; the
                ' others leave Exchange blank.
                If sType.ToString.ToUpper = "ONLINE" Then
                    sb.Append(mDt.Rows(iRow).Item("ClientCode").ToString & SpaceSep)
                    sb.Append(mDt.Rows(iRow).Item("Exchange").ToString & SpaceSep)
                    sb.Append(mDt.Rows(iRow).Item("BuySellIndicator").ToString & SpaceSep)
                    sb.Append(mDt.Rows(iRow).Item("Scrip").ToString & SpaceSep)
                    sb.Append(mDt.Rows(iRow).Item("Quantity").ToString & SpaceSep)
                    sb.Append(mDt.Rows(iRow).Item("Price_Value").ToString & SpaceSep)
                ElseIf sType.ToString.ToUpper = "ELMEVEXNEAT" Then
                    sb.Append(mDt.Rows(iRow).Item("ACNO").ToString & SpaceSep)
                    sb.Append("" & SpaceSep)
                    sb.Append(mDt.Rows(iRow).Item("Buy/Sell").ToString & SpaceSep)
                    sb.Append(mDt.Rows(iRow).Item("NewScrip").ToString & SpaceSep)
                    sb.Append(mDt.Rows(iRow).Item("QTY").ToString & SpaceSep)
                    sb.Append(mDt.Rows(iRow).Item("Price").ToString & SpaceSep)
                ElseIf sType.ToString.ToUpper = "ELMEVEXBSE" Then
                    sb.Append(mDt.Rows(iRow).Item("ClientCode").ToString & SpaceSep)
                    sb.Append("" & SpaceSep)
                    sb.Append(mDt.Rows(iRow).Item("Buy/Sell").ToString & SpaceSep)
                    sb.Append(mDt.Rows(iRow).Item("NewScrip").ToString & SpaceSep)
                    sb.Append(mDt.Rows(iRow).Item("QTY").ToString & SpaceSep)
                    sb.Append(mDt.Rows(iRow).Item("Price").ToString & SpaceSep)
                Else
                    sb.Append(mDt.Rows(iRow).Item("CLIENT_ID").ToString & SpaceSep)
                    sb.Append("" & SpaceSep)
                    sb.Append(mDt.Rows(iRow).Item("Buy/Sell").ToString & SpaceSep)
                    sb.Append(mDt.Rows(iRow).Item("NewScrip").ToString & SpaceSep)
                    sb.Append(mDt.Rows(iRow).Item("QTY").ToString & SpaceSep)
                    sb.Append(mDt.Rows(iRow).Item("Price").ToString & SpaceSep)
                End If
                ' The last column is always written, so if it is also one of the six fields above,
                ' such as Price, its value appears twice. For example, an ONLINE row A1, NSE, B,
                ' XYZ, 10, 100.5 whose last column holds R gives the line A1,NSE,B,XYZ,10,100.5,R.
                sb.Append(mDt.Rows(iRow).Item(totalColumn - 1).ToString & vbCrLf)
            Next
            Return sb.ToString
        Catch ex As Exception
            ErrorLog(ex)
            Return ""
        End Try
    End Function

End Class
