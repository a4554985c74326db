Imports System.Collections
Imports System.Net.Sockets
Imports ClassLibrary.mdlCommon
Imports xHawkEyeStructures.mdlScansData

Public Class clsFilePacketsScans
    Private Structure stFilePacket
        Dim al As ArrayList
        Dim sl As SortedList
    End Structure
    Public Event DownloadFailure(ByVal socClient As Socket, ByVal sFile As String)
    Private m_ht As New Hashtable()
    Private m_bInProcess As Boolean
    Private m_alQueue As ArrayList
    Private m_Path As String
    Private m_iBytesRecd As Integer = 0

    Public Property Path() As String
        Get
            Return m_Path
        End Get
        Set(ByVal value As String)
            m_Path = value
        End Set
    End Property
    Sub New()
        m_ht = New Hashtable()
        m_alQueue = New ArrayList()
    End Sub
    Public ReadOnly Property BytesRecd() As Integer
        Get
            Return m_iBytesRecd
        End Get
    End Property
    Public Function Add(ByVal stFileData As FileDataScan) As Boolean
        Try
            System.Threading.Monitor.Enter(m_alQueue)
            If m_alQueue.Count = 0 Then
                ProcessFilePkt(stFileData)
            Else
                m_alQueue.Add(stFileData)
            End If
            System.Threading.Monitor.Exit(m_alQueue)
        Catch ex As Exception
            ErrorLog(ex)
            m_bInProcess = False
        End Try
    End Function
    Private Sub ProcessFilePkt(ByVal stFileData As FileDataScan)
        Try
            If m_ht.Contains(stFileData.FileName) = True Then
                Dim stOneFilePacket As stFilePacket = CType(m_ht.Item(stFileData.FileName), stFilePacket)
                stOneFilePacket.al.Add(stFileData)
                If stOneFilePacket.sl.Contains(stFileData.SeqNo) = False Then
                    stOneFilePacket.sl.Add(stFileData.SeqNo, stFileData.FileContent)
                Else
                    stOneFilePacket.sl.Item(stFileData.SeqNo) = stFileData.FileContent
                End If
                m_ht.Item(stFileData.FileName) = stOneFilePacket
            Else
                Dim stOneFilePacket As New stFilePacket
                stOneFilePacket.al = New ArrayList()
                stOneFilePacket.sl = New SortedList()
                stOneFilePacket.al.Add(stFileData)
                If stOneFilePacket.sl.Contains(stFileData.SeqNo) = False Then
                    stOneFilePacket.sl.Add(stFileData.SeqNo, stFileData.FileContent)
                Else
                    stOneFilePacket.sl.Item(stFileData.SeqNo) = stFileData.FileContent
                End If
                m_ht.Add(stFileData.FileName, stOneFilePacket)
            End If
            m_iBytesRecd = m_iBytesRecd + stFileData.NoOfBytes
            ProcessQueue()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub ProcessQueue()
        Try
            If m_alQueue.Count > 0 Then
                System.Threading.Monitor.Enter(m_alQueue)
                Dim stFileData As FileDataScan = CType(m_alQueue.Item(0), FileDataScan)
                m_alQueue.RemoveAt(0)
                System.Threading.Monitor.Exit(m_alQueue)
                ProcessFilePkt(stFileData)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Function WriteFile(ByVal SocketID As Integer, ByVal stFileData As FileDataScan) As Boolean
        Try
            Dim aSeq As String() = New String() {}
            Dim bytes As Byte() = GetAllBytes(stFileData.FileName, aSeq)
            If bytes.Length > 0 Then
                ReDim Preserve bytes(stFileData.FileSize - 1)
                Dim sFile As String = m_Path + "\" + stFileData.FileName
                If IsInsideFolder(sFile) Then
                    If IO.File.Exists(sFile) = True Then
                        IO.File.Delete(sFile)
                    End If
                    Try
                        IO.File.WriteAllBytes(sFile, bytes)
                    Catch ex As Exception
                        If IO.File.Exists(sFile) = True Then
                            IO.File.Delete(sFile)
                        End If
                    End Try
                End If
            Else
                'Here If NO files should be downloaded again.
            End If
        Catch ex As Exception
            ErrorLog(ex)
        Finally
            Clear(stFileData.FileName)
        End Try
    End Function
    Private Function IsInsideFolder(ByVal sFile As String) As Boolean
        Dim sBase As String = IO.Path.GetFullPath(m_Path + "\")
        Dim sFull As String = IO.Path.GetFullPath(sFile)
        Return sFull.StartsWith(sBase, StringComparison.OrdinalIgnoreCase) AndAlso sFull.Length > sBase.Length
    End Function
    Public Function GetAllBytes(ByVal sFile As String, ByRef aSeq As String()) As Byte()
        GetAllBytes = New Byte() {}
        Try
            System.Threading.Monitor.Enter(m_ht)
            Dim stOneFilePacket As stFilePacket
            If m_ht.Contains(sFile) = True Then
                stOneFilePacket = CType(m_ht.Item(sFile), stFilePacket)
                If stOneFilePacket.sl IsNot Nothing AndAlso stOneFilePacket.sl.Count > 0 Then
                    ReDim aSeq(stOneFilePacket.al.Count - 1)
                    Dim bytes As Byte()
                    For i As Integer = 0 To stOneFilePacket.al.Count - 1
                        If i <> ClassLibrary.mdlCommon.Conv2Int(stOneFilePacket.sl.GetKey(i)) Then
                            Return New Byte() {}
                        End If
                        bytes = CType(stOneFilePacket.sl.GetByIndex(i), Byte())
                        GetAllBytes = ClientServer.mdlCommon.AddUp(GetAllBytes, bytes)
                        aSeq(i) = i.ToString + ", " + stOneFilePacket.sl.GetKey(i).ToString + ", " + bytes.Length.ToString()
                    Next
                End If
            End If
            System.Threading.Monitor.Exit(m_ht)
        Catch ex As Exception
            ErrorLog(ex)
            m_bInProcess = False
        End Try
    End Function
    Public Function Clear(ByVal sFile As String) As Boolean
        Try
            If m_ht.Contains(sFile) = True Then
                m_ht.Remove(sFile)
            End If
            m_iBytesRecd = 0
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
End Class
