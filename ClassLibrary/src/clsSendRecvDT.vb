Imports System.IO

''' <summary>
''' Turns a table into bytes or ByteData packets for the socket, and gathers received packets
''' back into the table.
''' </summary>
Public Class clsSendRecvDT
    Public Const PACKET_SIZE As Integer = 8000

    Private m_lstPackets As New List(Of ByteData)

    ''' <summary>
    ''' The table as XML with its schema; bCompress shrinks it with Deflate.
    ''' </summary>
    Public Function dt2bytes(ByVal dt As DataTable, ByVal bCompress As Boolean) As Byte()
        Try
            If bCompress Then Return New clsFileIO().CompressDataTable(dt)
            If String.IsNullOrEmpty(dt.TableName) Then dt.TableName = "Table"
            Using ms As New MemoryStream
                dt.WriteXml(ms, XmlWriteMode.WriteSchema)
                Return ms.ToArray
            End Using
        Catch ex As Exception
            ErrorLog(ex)
            Return New Byte() {}
        End Try
    End Function

    Public Function ds2bytes(ByVal ds As DataSet) As Byte()
        Return New clsFileIO().CompressDataSet(ds)
    End Function

    ''' <summary>
    ''' The table cut into 8000-byte packets. As the senders do, the cut runs while the offset is
    ''' at or below the length, so a length that is a multiple of 8000 ends with an empty packet
    ''' that carries SendComp.
    ''' </summary>
    Public Function dt2byteData(ByVal dt As DataTable, ByVal bCompress As Boolean) As ByteData()
        Dim lstData As New List(Of ByteData)
        Try
            Dim bData() As Byte = dt2bytes(dt, bCompress)
            If bData.Length = 0 Then Return lstData.ToArray
            Dim iStart As Integer = 0
            Dim iSeqNo As Integer = 0
            Do While iStart <= bData.Length
                Dim oPacket As New ByteData
                Dim bContent(PACKET_SIZE - 1) As Byte
                oPacket.TotalSize = bData.Length
                oPacket.NoOfBytes = CShort(Math.Min(PACKET_SIZE, bData.Length - iStart))
                Array.Copy(bData, iStart, bContent, 0, oPacket.NoOfBytes)
                oPacket.Content = bContent
                oPacket.SeqNo = iSeqNo
                iSeqNo += 1
                iStart += PACKET_SIZE
                oPacket.SendComp = iStart > bData.Length
                lstData.Add(oPacket)
            Loop
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return lstData.ToArray
    End Function

    Public Sub Add(ByVal oPacket As ByteData)
        m_lstPackets.Add(oPacket)
    End Sub

    ''' <summary>
    ''' The table from the packets added so far, joined in SeqNo order; bCompressed must match the
    ''' flag the sender gave dt2bytes.
    ''' </summary>
    Public Function GetDT(ByVal bCompressed As Boolean) As DataTable
        Dim dt As New DataTable
        Try
            Using ms As New MemoryStream
                For Each oPacket As ByteData In m_lstPackets.OrderBy(Function(p) p.SeqNo)
                    If oPacket.Content IsNot Nothing AndAlso oPacket.NoOfBytes > 0 Then
                        ms.Write(oPacket.Content, 0, oPacket.NoOfBytes)
                    End If
                Next
                If ms.Length = 0 Then Return dt
                If bCompressed Then Return New clsFileIO().DecompressDataTable(ms.ToArray)
                ms.Position = 0
                dt.ReadXml(ms)
            End Using
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return dt
    End Function

    Public Sub Clear()
        m_lstPackets.Clear()
    End Sub
End Class
