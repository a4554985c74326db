' Packs a DataTable into a compact byte array and back again. The table is written as XML with its
' schema and then deflated; the reverse inflates the bytes and reads the XML into a new table.
' ReadFullStream drains the inflating stream for DecompressDataSet. Errors are logged through
' ClassLibrary.ErrorLog, so callers get an empty array or an empty table instead of an exception.
Imports System.IO

Public Class clsCompDecomp

    Public Function CompressDataTable(ByVal dt As DataTable) As Byte()

        Try
            dt.RemotingFormat = SerializationFormat.Binary

            Dim ms As New MemoryStream
            Dim compressedBytes As Byte()
            ' WriteXml refuses a table without a name, so an unnamed table is named first; this
            ' changes the caller's table.
            If String.IsNullOrEmpty(dt.TableName) Then dt.TableName = "Table"
            ' Including the schema lets ReadXml rebuild the columns on a fresh DataTable.
            dt.WriteXml(ms, XmlWriteMode.WriteSchema)
            compressedBytes = ms.ToArray()
            Dim outStream As New MemoryStream()
            Dim zipStream As New System.IO.Compression.DeflateStream(outStream, System.IO.Compression.CompressionMode.Compress)
            Try
                zipStream.Write(compressedBytes, 0, compressedBytes.Length)
                zipStream.Flush()
                ' Closing the deflate stream writes its final block, and reading outStream earlier
                ' would give incomplete data; MemoryStream.ToArray still works after the stream is
                ' closed.
                zipStream.Close()
            Catch ex As Exception
                ClassLibrary.ErrorLog(ex)
            End Try
            Return outStream.ToArray
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
            Return New Byte() {}
        End Try
    End Function
    Public Function DecompressDataSet(ByVal bytes As Byte()) As DataTable
        Dim dt As New DataTable
        Try
            Dim dsStream As New MemoryStream(bytes)
            Dim decompressedBytes As Byte()
            dsStream.Seek(0, SeekOrigin.Begin)
            ' Passing True for leaveOpen keeps dsStream open when the inflater closes.
            Dim zipStreamIn As New System.IO.Compression.DeflateStream(dsStream, System.IO.Compression.CompressionMode.Decompress, True)
            decompressedBytes = ReadFullStream(zipStreamIn)
            zipStreamIn.Flush()
            zipStreamIn.Close()
            ' If ReadFullStream returned Nothing, this constructor throws, and the empty table is
            ' returned after logging.
            Dim zipStreamOut As New MemoryStream(decompressedBytes)
            zipStreamOut.Seek(0, SeekOrigin.Begin)

            dt.RemotingFormat = SerializationFormat.Binary
            ' Empty input inflates to zero bytes, so the table comes back with no columns.
            If zipStreamOut.Length > 0 Then
                dt.ReadXml(zipStreamOut)
            End If
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
        Return dt
    End Function

    Private Function ReadFullStream(ByVal stream As System.IO.Stream) As Byte()
        Try

            Using writeStream As New System.IO.MemoryStream

                Dim iBytesRead As Integer
                ' The 32768 is an upper bound, so the buffer holds 32769 bytes.
                Dim buffer As Byte() = New Byte(32768) {}

                Do

                    iBytesRead = stream.Read(buffer, 0, buffer.Length)
                    If iBytesRead <= 0 Then

                        Return writeStream.ToArray()

                    End If

                    writeStream.Write(buffer, 0, iBytesRead)

                Loop

            End Using

        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
        ' Reached only after an exception, in which case callers receive Nothing.
        Return Nothing
    End Function
End Class
