' Declares the callback signatures for download progress, completion, status text and missing
' files. Each one carries a string key that tells the receiver which download raised it.
Imports xHawkEyeStructures.Custom
Imports System.Net
Imports System.ComponentModel

Public Delegate Sub DownloadProgressChangeHandler(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs, ByVal key As String)
Public Delegate Sub DownloadCompleteHandler(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs, ByVal key As String)
Public Delegate Sub EchoStatusHandler(ByVal key As String, ByVal sMsg As String)
Public Delegate Sub FileNotFoundFTPHandler(ByVal key As String, ByVal sMsg As String)
Public Delegate Sub DownloadProgressChangeFTPHandler(ByVal Key As String, ByVal value As Integer, ByVal TotBytes As Long, ByVal BytesRecd As Long)
Public Delegate Sub DownloadCompleteFTPHandler(ByVal key As String, ByVal sFile As String)
