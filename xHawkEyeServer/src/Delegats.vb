' Declares callback signatures for reporting download progress and completion. Each passes a key,
' a message and a process name along with the event data.
Imports System
Imports System.Net


Public Delegate Sub DownloadProgressChangeHandler(ByVal sender As Object, ByVal e As Net.DownloadProgressChangedEventArgs, ByVal key As String, ByVal msg As String, ByVal ProcessName As String)
Public Delegate Sub DownloadCompleteHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs, ByVal key As String, ByVal msg As String, ByVal ProcessName As String)

''' <summary>
''' The FTP pair replaces the WebClient event arguments with an expected size and a count of
''' received bytes.
''' </summary>
Public Delegate Sub DownloadCompleteHandlerFTP(ByVal sender As Object, ByVal ActualSize As Long, ByVal Recdbytes As Long, ByVal key As String, ByVal msg As String, ByVal ProcessName As String)
Public Delegate Sub DownloadProgressChangeHandlerFTP(ByVal sender As Object, ByVal ActualSize As Long, ByVal Recdbytes As Long, ByVal key As String, ByVal msg As String, ByVal ProcessName As String)
