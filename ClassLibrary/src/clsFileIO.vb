Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Files and compression. Tables travel as XML with their schema, shrunk with Deflate.
''' </summary>
Public Class clsFileIO

    Public Function CompressDataTable(ByVal dt As DataTable) As Byte()
        Try
            ' WriteXml refuses a table with no name.
            If String.IsNullOrEmpty(dt.TableName) Then dt.TableName = "Table"
            Using ms As New MemoryStream
                dt.WriteXml(ms, XmlWriteMode.WriteSchema)
                Return Deflate(ms.ToArray)
            End Using
        Catch ex As Exception
            ErrorLog(ex)
            Return New Byte() {}
        End Try
    End Function

    Public Function CompressDataSet(ByVal ds As DataSet) As Byte()
        Try
            Using ms As New MemoryStream
                ds.WriteXml(ms, XmlWriteMode.WriteSchema)
                Return Deflate(ms.ToArray)
            End Using
        Catch ex As Exception
            ErrorLog(ex)
            Return New Byte() {}
        End Try
    End Function

    Public Function DecompressDataTable(ByVal bData() As Byte) As DataTable
        Dim dt As New DataTable
        Try
            Dim bXml() As Byte = Inflate(bData)
            If bXml.Length > 0 Then
                Using ms As New MemoryStream(bXml)
                    dt.ReadXml(ms)
                End Using
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return dt
    End Function

    Friend Shared Function Deflate(ByVal bData() As Byte) As Byte()
        Using msOut As New MemoryStream
            Using zip As New DeflateStream(msOut, CompressionMode.Compress, True)
                zip.Write(bData, 0, bData.Length)
            End Using
            Return msOut.ToArray
        End Using
    End Function

    Friend Shared Function Inflate(ByVal bData() As Byte) As Byte()
        Using msIn As New MemoryStream(bData)
            Using zip As New DeflateStream(msIn, CompressionMode.Decompress)
                Using msOut As New MemoryStream
                    zip.CopyTo(msOut)
                    Return msOut.ToArray
                End Using
            End Using
        End Using
    End Function

    Public Function ReadFromBin(ByVal sFileName As String) As Byte()
        Try
            Return File.ReadAllBytes(FixPath(sFileName))
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes sData to the file: bOverWrite True starts the file afresh, False appends to it.
    ''' </summary>
    Public Sub WriteToFile(ByVal sFileName As String, ByVal sData As String, ByVal bOverWrite As Boolean)
        Try
            sFileName = FixPath(sFileName)
            Dim sDir As String = Path.GetDirectoryName(sFileName)
            If sDir <> "" AndAlso Not Directory.Exists(sDir) Then Directory.CreateDirectory(sDir)
            If bOverWrite Then
                File.WriteAllText(sFileName, sData)
            Else
                File.AppendAllText(sFileName, sData)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the records with the binary formatter; clsSettings.ReadBinaryFile reads them back.
    ''' </summary>
    Public Sub Serialize2File(ByVal arrRec As ArrayList, ByVal sFileName As String)
        Try
            Using fs As New FileStream(FixPath(sFileName), FileMode.Create)
                Dim oFormatter As New BinaryFormatter
                oFormatter.Serialize(fs, arrRec)
            End Using
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Friend Function Deserialize4File(ByVal sFileName As String) As ArrayList
        Using fs As New FileStream(FixPath(sFileName), FileMode.Open, FileAccess.Read)
            Dim oFormatter As New BinaryFormatter
            Return CType(oFormatter.Deserialize(fs), ArrayList)
        End Using
    End Function
End Class
