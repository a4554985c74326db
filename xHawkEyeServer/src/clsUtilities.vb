Imports ClassLibrary

''' <summary>
''' Stateless helpers that log each exception through mdlCommon.ErrorLog instead of throwing it.
''' </summary>
Public Class clsUtilities

    ''' <summary>
    ''' Serializes obj with BinaryFormatter into a memory stream and returns a copy of its bytes. On
    ''' failure, such as a type not marked serializable, it logs the error and returns Nothing, so
    ''' callers must check for Nothing.
    ''' </summary>
    Public Function ObjectToByteArray(ByVal obj As Object) As Byte()
        Dim bm As System.IO.MemoryStream
        Dim bf As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Try
            bm = New IO.MemoryStream()
            bf = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            bf.Serialize(bm, obj)
            Return bm.ToArray()
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reverses ObjectToByteArray. A Nothing array fails at Bytes.Length, which is logged and
    ''' yields Nothing.
    ''' </summary>
    Public Function ByteArrayToObject(ByVal Bytes() As Byte) As Object
        Dim bm As System.IO.MemoryStream
        Dim bf As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim Obj As Object
        Try
            bm = New IO.MemoryStream()
            bf = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            bm.Write(Bytes, 0, Bytes.Length)
            ' Writing leaves the position at the end of the stream, so it must be rewound or
            ' Deserialize finds no data.
            bm.Seek(0, IO.SeekOrigin.Begin)
            Obj = bf.Deserialize(bm)

            Return Obj
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Sub WriteLog(ByVal FileName As String, ByVal Log As String)
        Try
            ' AppendText creates a missing file but not a missing folder, so the dated folder must
            ' exist first.
            CreateDirectoryAndLogFile(FileName)
            ' Open the file for appending.
            Using w As System.IO.StreamWriter = IO.File.AppendText(Application.StartupPath & "\logs\Hawkeye_Bod_Logs\" & Now.Date.ToString("ddMMyyyy") & "\" & FileName)
                ' WriteLine adds its own break after Log and NewLine, so entries are separated by
                ' a blank line.
                w.WriteLine(Log & Environment.NewLine)
                ' Close the stream.
                w.Flush()
                w.Close()
            End Using

        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Creates the folder named from today's date in ddMMyyyy form and an empty FileName inside it,
    ''' each only when absent.
    ''' </summary>
    Private Sub CreateDirectoryAndLogFile(ByVal FileName As String)
        Try
            Dim sPath As String
            sPath = Application.StartupPath & "\logs\Hawkeye_Bod_Logs\"
            If Not System.IO.Directory.Exists(sPath & Now.Date.ToString("ddMMyyyy") & "\") Then
                System.IO.Directory.CreateDirectory(sPath & Now.Date.ToString("ddMMyyyy") & "\")
            End If
            If Not System.IO.File.Exists(Application.StartupPath & "\logs\Hawkeye_Bod_Logs\" & Now.Date.ToString("ddMMyyyy") & "\" & FileName) Then
                Using w As System.IO.StreamWriter = IO.File.CreateText(Application.StartupPath & "\logs\Hawkeye_Bod_Logs\" & Now.Date.ToString("ddMMyyyy") & "\" & FileName)
                    w.Flush()
                End Using
            End If
        Catch ex As Exception
            mdlCommon.ErrorLog(ex)
        Finally

        End Try
    End Sub

    ''This function will conver data table into text line
    Public Function DataTableToExcel(ByVal dt As DataTable, ByVal sPath As String) As System.Text.StringBuilder
        Try
            ' Each cell is written with ToString and one trailing space, and each row ends in
            ' CrLf, so a row (1, "A") becomes "1 A " plus CrLf. DBNull gives an empty token, and
            ' an empty table gives an empty builder.
            Dim sbllTee As New System.Text.StringBuilder()

            Dim sPath1 As String = sPath

            For Each crntrow As DataRow In dt.Rows
                For Each crntCol As DataColumn In dt.Columns
                    sbllTee.Append(crntrow(crntCol).ToString & " ")
                Next
                sbllTee.Append(vbCrLf)
            Next
            Return sbllTee
        Catch ex As Exception
            ' The function then ends without a Return, so the caller gets Nothing.
            mdlCommon.ErrorLog(ex)
        Finally

        End Try
    End Function
End Class
