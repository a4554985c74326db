' Stand-in for the WinSCP .NET assembly (it drives the WinSCP program, which can't run here). Holds
' only what AutoDownload clsWinScp calls: Session (Open, FileExists, ListDirectory, GetFiles,
' Close, Abort and its events), SessionOptions, the Protocol/FtpSecure/TransferMode enums,
' TransferOptions and the results. FTP and FTPS transfers are done by the FluentFTP package.
Imports System.IO
Imports FluentFTP

Namespace WinSCP

    Public Enum Protocol
        Ftp
    End Enum

    Public Enum FtpSecure
        None
        Implicit
    End Enum

    Public Enum TransferMode
        Binary
    End Enum

    Public Class SessionOptions
        Public Property Protocol() As Protocol = Protocol.Ftp
        Public Property HostName() As String = ""
        Public Property UserName() As String = ""
        Public Property Password() As String = ""
        Public Property FtpSecure() As FtpSecure = FtpSecure.None
        ''' <summary>0 means the protocol's usual port.</summary>
        Public Property PortNumber() As Integer
    End Class

    Public Class TransferOptions
        Public Property TransferMode() As TransferMode = TransferMode.Binary
    End Class

    Public Class FailedEventArgs
        Inherits EventArgs
        Public Property [Error]() As Exception
    End Class

    Public Class OutputDataReceivedEventArgs
        Inherits EventArgs
        Public Property Data() As String
    End Class

    ''' <summary>FileProgress and OverallProgress are fractions (0 to 1) of the current file and of the whole operation; CPS is the speed in bytes per second.</summary>
    Public Class FileTransferProgressEventArgs
        Inherits EventArgs
        Public Property FileName() As String
        Public Property FileProgress() As Double
        Public Property OverallProgress() As Double
        Public Property CPS() As Integer
    End Class

    Public Class TransferEventArgs
        Inherits EventArgs
        Public Property FileName() As String
        Public Property Destination() As String
        Public Property [Error]() As Exception
    End Class

    Public Class RemoteFileInfo
        Public Property Name() As String
        Public Property FullName() As String
        Public Property IsDirectory() As Boolean
    End Class

    Public Class RemoteDirectoryInfo
        Private m_lstFiles As New List(Of RemoteFileInfo)
        Public ReadOnly Property Files() As List(Of RemoteFileInfo)
            Get
                Return m_lstFiles
            End Get
        End Property
    End Class

    Public Class TransferOperationResult
        Private m_lstTransfers As New List(Of TransferEventArgs)
        Public ReadOnly Property Transfers() As List(Of TransferEventArgs)
            Get
                Return m_lstTransfers
            End Get
        End Property

        ''' <summary>Throws the first transfer's error, if any transfer failed.</summary>
        Public Sub Check()
            For Each oTransfer As TransferEventArgs In m_lstTransfers
                If oTransfer.Error IsNot Nothing Then Throw New SessionRemoteException(oTransfer.Error.Message, oTransfer.Error)
            Next
        End Sub
    End Class

    Public Class SessionRemoteException
        Inherits Exception
        Public Sub New(ByVal sMessage As String, ByVal oInner As Exception)
            MyBase.New(sMessage, oInner)
        End Sub
    End Class

    Public Class Session
        Implements IDisposable

        Private m_oClient As FtpClient

        Public Event Failed(ByVal sender As Object, ByVal e As FailedEventArgs)
        Public Event FileTransferProgress(ByVal sender As Object, ByVal e As FileTransferProgressEventArgs)
        Public Event FileTransferred(ByVal sender As Object, ByVal e As TransferEventArgs)
        Public Event OutputDataReceived(ByVal sender As Object, ByVal e As OutputDataReceivedEventArgs)

        Public Sub Open(ByVal oOptions As SessionOptions)
            Try
                Dim iPort As Integer = oOptions.PortNumber
                If iPort = 0 Then iPort = If(oOptions.FtpSecure = FtpSecure.Implicit, 990, 21)
                m_oClient = New FtpClient(oOptions.HostName, oOptions.UserName, oOptions.Password, iPort)
                If oOptions.FtpSecure = FtpSecure.Implicit Then m_oClient.Config.EncryptionMode = FtpEncryptionMode.Implicit
                ' The server's replies and commands are passed on line by line as session output.
                m_oClient.LegacyLogger = Sub(eLevel As FtpTraceLevel, sLine As String) RaiseEvent OutputDataReceived(Me, New OutputDataReceivedEventArgs With {.Data = sLine})
                m_oClient.Connect()
            Catch ex As Exception
                RaiseFailed(ex)
                Throw
            End Try
        End Sub

        Public Function FileExists(ByVal sPath As String) As Boolean
            Try
                Return Client.FileExists(sPath)
            Catch ex As Exception
                RaiseFailed(ex)
                Throw
            End Try
        End Function

        Public Function ListDirectory(ByVal sPath As String) As RemoteDirectoryInfo
            Try
                Dim oDir As New RemoteDirectoryInfo
                For Each oItem As FtpListItem In Client.GetListing(sPath)
                    oDir.Files.Add(New RemoteFileInfo With {.Name = oItem.Name, .FullName = oItem.FullName, .IsDirectory = (oItem.Type = FtpObjectType.Directory)})
                Next
                Return oDir
            Catch ex As Exception
                RaiseFailed(ex)
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Downloads one remote file. A local path ending in a separator is a folder that takes
        ''' the remote file's name. bRemove deletes the remote file once it is down.
        ''' </summary>
        Public Function GetFiles(ByVal sRemotePath As String, ByVal sLocalPath As String, ByVal bRemove As Boolean, ByVal oOptions As TransferOptions) As TransferOperationResult
            Dim oResult As New TransferOperationResult
            Dim sLocalFile As String = sLocalPath
            If sLocalPath.EndsWith("\") OrElse sLocalPath.EndsWith("/") Then
                sLocalFile = Path.Combine(sLocalPath, sRemotePath.Substring(sRemotePath.LastIndexOf("/") + 1))
            End If
            Dim oTransfer As New TransferEventArgs With {.FileName = sRemotePath, .Destination = sLocalFile}
            Try
                Dim eStatus As FtpStatus = Client.DownloadFile(sLocalFile, sRemotePath, FtpLocalExists.Overwrite, FtpVerify.None,
                    Sub(p As FtpProgress) RaiseEvent FileTransferProgress(Me, New FileTransferProgressEventArgs With {.FileName = sRemotePath, .FileProgress = p.Progress / 100, .OverallProgress = p.Progress / 100, .CPS = CInt(p.TransferSpeed)}))
                If eStatus <> FtpStatus.Success Then Throw New IOException("Download of " & sRemotePath & " failed.")
                If bRemove Then Client.DeleteFile(sRemotePath)
            Catch ex As Exception
                oTransfer.Error = ex
                RaiseFailed(ex)
            End Try
            oResult.Transfers.Add(oTransfer)
            RaiseEvent FileTransferred(Me, oTransfer)
            Return oResult
        End Function

        Public Sub Close()
            If m_oClient Is Nothing Then Return
            Try
                If m_oClient.IsConnected Then m_oClient.Disconnect()
            Finally
                m_oClient.Dispose()
                m_oClient = Nothing
            End Try
        End Sub

        ''' <summary>Drops the connection at once, breaking off a running transfer.</summary>
        Public Sub Abort()
            If m_oClient Is Nothing Then Throw New InvalidOperationException("Session is not opened")
            m_oClient.Dispose()
            m_oClient = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Private ReadOnly Property Client() As FtpClient
            Get
                If m_oClient Is Nothing Then Throw New InvalidOperationException("Session is not opened")
                Return m_oClient
            End Get
        End Property

        Private Sub RaiseFailed(ByVal ex As Exception)
            RaiseEvent Failed(Me, New FailedEventArgs With {.Error = ex})
        End Sub
    End Class

End Namespace
