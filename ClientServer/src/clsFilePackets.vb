''' <summary>
''' Collects the FileData chunks of files sent in pieces, by FileName and SeqNo, and joins them
''' back into the whole file.
''' </summary>
Public Class clsFilePackets
    ''' <summary>
    ''' FileName -> SortedList of SeqNo -> FileContent.
    ''' </summary>
    Private m_ht As New Hashtable()

    ''' <summary>
    ''' Keeps the chunk's content under its file and sequence number; a chunk sent again replaces
    ''' the one held.
    ''' </summary>
    Public Sub Add(ByVal stFileData As FileData)
        SyncLock m_ht
            Dim sl As SortedList = CType(m_ht.Item(stFileData.FileName), SortedList)
            If sl Is Nothing Then
                sl = New SortedList()
                m_ht.Add(stFileData.FileName, sl)
            End If
            sl.Item(stFileData.SeqNo) = stFileData.FileContent
        End SyncLock
    End Sub

    ''' <summary>
    ''' The file's chunks joined in SeqNo order (each whole FileContent; callers cut the result to
    ''' FileSize). A file with a missing sequence number, or none held, gives an empty array.
    ''' aSeq gets one line per chunk: "index, SeqNo, length".
    ''' </summary>
    Public Function GetAllBytes(ByVal sFile As String, ByRef aSeq As String()) As Byte()
        GetAllBytes = New Byte() {}
        SyncLock m_ht
            Dim sl As SortedList = CType(m_ht.Item(sFile), SortedList)
            If sl Is Nothing OrElse sl.Count = 0 Then Exit Function
            ReDim aSeq(sl.Count - 1)
            For i As Integer = 0 To sl.Count - 1
                If CInt(sl.GetKey(i)) <> i Then Return New Byte() {}
                Dim bytes() As Byte = CType(sl.GetByIndex(i), Byte())
                GetAllBytes = AddUp(GetAllBytes, bytes)
                aSeq(i) = i.ToString & ", " & sl.GetKey(i).ToString & ", " & If(bytes Is Nothing, 0, bytes.Length).ToString
            Next
        End SyncLock
    End Function

    ''' <summary>
    ''' Forgets the chunks held for the file.
    ''' </summary>
    Public Sub Clear(ByVal sFile As String)
        SyncLock m_ht
            m_ht.Remove(sFile)
        End SyncLock
    End Sub
End Class
