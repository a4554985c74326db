Option Explicit On
Option Strict On
Imports System.Runtime.InteropServices
Imports ClientServer, ClassLibrary
''' <summary>
''' Defines one fixed-size, byte-packed chunk record for moving a file in pieces, with a 50-byte
''' name, a 10000-byte content block, sequence number, file size, byte count and a completion flag.
''' </summary>
Public Module mdlScansData

    ''' <summary>
    ''' Pack 1 leaves no padding: 50 + 10000 + 4 + 4 + 2 + 1 = 10061 bytes per chunk.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure FileDataScan
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _FileName() As Byte
        Public Property FileName() As String
            Get
                Return Byte2String(_FileName)
            End Get
            Set(ByVal value As String)
                ' Padding to 51 characters and removing from index 50 always leaves exactly 50
                ' characters, so ASCII encoding yields the 50 bytes that SizeConst expects; for
                ' example, "a.txt" gains 45 trailing spaces and a 60-character name keeps only its
                ' first 50.
                _FileName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10000)> Public FileContent() As Byte
        Public SeqNo As Integer
        Public FileSize As Integer
        Public NoOfBytes As Short
        ''' <summary>
        ''' A Byte rather than a Boolean keeps the flag at one byte in the packed layout, the final
        ''' byte of the 10061.
        ''' </summary>
        Private _DownloadComplete As Byte
        Public Property DownloadComplete() As Boolean
            Get
                ' Only a stored 1 reads as True; any other byte reads as False.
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
End Module
