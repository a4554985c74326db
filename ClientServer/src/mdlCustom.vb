Imports System.Runtime.InteropServices

Public Module mdlCustom

    ''' <summary>
    ''' One chunk of a file or a compressed table sent in pieces. Senders fill FileContent with
    ''' 10000 bytes, of which NoOfBytes are data; the chunk with DownloadComplete ends the file, and
    ''' FileSize is the whole file's length. Pack 1: 50 + 10000 + 4 + 4 + 2 + 1 = 10061 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Public Structure FileData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _FileName() As Byte
        Public Property FileName() As String
            Get
                Return Bytes2Str(_FileName).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                _FileName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10000)> Public FileContent() As Byte
        Public SeqNo As Integer
        Public FileSize As Integer
        Public NoOfBytes As Short
        Private _DownloadComplete As Byte
        Public Property DownloadComplete() As Boolean
            Get
                Return _DownloadComplete = 1
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _DownloadComplete = 1
                Else
                    _DownloadComplete = 0
                End If
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Version and last write time of a file the server hands out (clsListener1.getFileDetails).
    ''' </summary>
    Public Structure FileDet
        Public Version As String
        Private _ModfDate As Double
        ' The date travels as an OLE date (8 bytes, as a marshalled Date would).
        Property ModfDate As Date
            Get
                Return Date.FromOADate(_ModfDate)
            End Get
            Set(value As Date)
                _ModfDate = value.ToOADate
            End Set
        End Property
    End Structure

    Public Enum eOSBit
        Bit32 = 32
        Bit64 = 64
    End Enum

End Module
