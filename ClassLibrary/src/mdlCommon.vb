Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' What every part of the product shares: the error log, the safe conversions and the date
''' numbers sent to clients and kept in the database.
''' </summary>
Public Module mdlCommon

    Private ReadOnly m_oLogLock As New Object

    ''' <summary>
    ''' One packet of a large table sent in pieces: TotalSize is the whole payload, NoOfBytes the
    ''' valid bytes of the 8000-byte Content, SeqNo counts from 0 and SendComp marks the last one.
    ''' Its layout is part of the wire format (also embedded in ByteDatanew under Pack 2).
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure ByteData
        Public TotalSize As Integer
        Public SeqNo As Integer
        Public NoOfBytes As Short
        <MarshalAs(UnmanagedType.I1)> Public SendComp As Boolean
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=clsSendRecvDT.PACKET_SIZE)> Public Content() As Byte
    End Structure

    ''' <summary>
    ''' The change password request of a client.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> Public Structure ChangePasswordRequest
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SizeConst20)> Private _LoginID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SizeConst20)> Private _OldPassword() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SizeConst20)> Private _NewPassword() As Byte
        Public Property LoginID() As String
            Get
                Return Byte2String(_LoginID).Trim.Replace(vbNullChar, "")
            End Get
            Set(ByVal value As String)
                _LoginID = String2Bytes(value, SizeConst20)
            End Set
        End Property
        Public Property OldPassword() As String
            Get
                Return Byte2String(_OldPassword).Trim.Replace(vbNullChar, "")
            End Get
            Set(ByVal value As String)
                _OldPassword = String2Bytes(value, SizeConst20)
            End Set
        End Property
        Public Property NewPassword() As String
            Get
                Return Byte2String(_NewPassword).Trim.Replace(vbNullChar, "")
            End Get
            Set(ByVal value As String)
                _NewPassword = String2Bytes(value, SizeConst20)
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' The answer to ChangePasswordRequest: ReturnStatus is non-zero when the password was changed.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> Public Structure ChangePasswordResponse
        Public ReturnStatus As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SizeConst100)> Private _Message() As Byte
        Public Property Message() As String
            Get
                Return Byte2String(_Message).Trim.Replace(vbNullChar, "")
            End Get
            Set(ByVal value As String)
                _Message = String2Bytes(value, SizeConst100)
            End Set
        End Property
    End Structure

#Region "Error log"
    ''' <summary>
    ''' Appends the error with its stack to Logs\ErrLogyyyyMMdd.txt under the start-up folder, the
    ''' file the server's Error Log window shows.
    ''' </summary>
    Public Sub ErrorLog(ByVal ex As Exception)
        If ex Is Nothing Then Exit Sub
        WriteErrLog(ex.ToString)
    End Sub

    Public Sub ErrorLog(ByVal sMsg As String)
        WriteErrLog(sMsg)
    End Sub

    Private Sub WriteErrLog(ByVal sText As String)
        Try
            Dim sPath As String = FixPath(Application.StartupPath & "\Logs")
            SyncLock m_oLogLock
                If Not Directory.Exists(sPath) Then Directory.CreateDirectory(sPath)
                File.AppendAllText(FixPath(sPath & "\ErrLog" & Format(Now, "yyyyMMdd") & ".txt"), _
                                   Now.ToString("dd-MMM-yyyy HH:mm:ss.fff") & " | " & sText & vbCrLf)
            End SyncLock
        Catch
            ' The error log has nowhere left to report its own failure.
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' The product writes Windows paths; on a system whose separator is "/" they are turned round, and each part takes
    ''' the case of a file or folder that exists.
    ''' </summary>
    Friend Function FixPath(ByVal sPath As String) As String
        If sPath Is Nothing OrElse IO.Path.DirectorySeparatorChar = "\"c Then Return sPath
        sPath = sPath.Replace("\"c, IO.Path.DirectorySeparatorChar)
        If File.Exists(sPath) OrElse Directory.Exists(sPath) Then Return sPath
        ' Windows paths ignore case (the code writes both Logs\ and logs\): each part takes the case of one that exists.
        Dim asParts() As String = sPath.Split(IO.Path.DirectorySeparatorChar)
        Dim sDone As String = asParts(0)
        For i As Integer = 1 To asParts.Length - 1
            Dim sNext As String = sDone & IO.Path.DirectorySeparatorChar & asParts(i)
            If asParts(i) <> "" AndAlso Directory.Exists(If(sDone = "", "/", sDone)) AndAlso Not File.Exists(sNext) AndAlso Not Directory.Exists(sNext) Then
                For Each sEntry As String In Directory.GetFileSystemEntries(If(sDone = "", "/", sDone))
                    If String.Equals(IO.Path.GetFileName(sEntry), asParts(i), StringComparison.OrdinalIgnoreCase) Then
                        sNext = sDone & IO.Path.DirectorySeparatorChar & IO.Path.GetFileName(sEntry)
                        Exit For
                    End If
                Next
            End If
            sDone = sNext
        Next
        Return sDone
    End Function

#Region "Conversions"
    Private Function IsEmptyValue(ByVal oValue As Object) As Boolean
        Return oValue Is Nothing OrElse IsDBNull(oValue) OrElse (TypeOf oValue Is String AndAlso CStr(oValue).Trim = "")
    End Function

    Public Function Conv2Str(ByVal oValue As Object) As String
        Try
            If oValue Is Nothing OrElse IsDBNull(oValue) Then Return ""
            Return CStr(oValue)
        Catch ex As Exception
            Return oValue.ToString
        End Try
    End Function

    Public Function Conv2Int(ByVal oValue As Object) As Integer
        Try
            If IsEmptyValue(oValue) Then Return 0
            Return CInt(oValue)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Function Conv2Int16(ByVal oValue As Object) As Short
        Try
            If IsEmptyValue(oValue) Then Return 0
            Return CShort(oValue)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Function Conv2Int64(ByVal oValue As Object) As Long
        Try
            If IsEmptyValue(oValue) Then Return 0
            Return CLng(oValue)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Function Conv2Lng(ByVal oValue As Object) As Long
        Return Conv2Int64(oValue)
    End Function

    Public Function Conv2UInt(ByVal oValue As Object) As UInteger
        Try
            If IsEmptyValue(oValue) Then Return 0
            Return CUInt(oValue)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Function Conv2UShort(ByVal oValue As Object) As UShort
        Try
            If IsEmptyValue(oValue) Then Return 0
            Return CUShort(oValue)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Function Conv2Sng(ByVal oValue As Object) As Single
        Try
            If IsEmptyValue(oValue) Then Return 0
            Return CSng(oValue)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Function Conv2Dbl(ByVal oValue As Object) As Double
        Try
            If IsEmptyValue(oValue) Then Return 0
            Return CDbl(oValue)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Function DBNull2Dbl(ByVal oValue As Object) As Double
        Return Conv2Dbl(oValue)
    End Function

    ''' <summary>
    ''' A value that is no date gives the zero Date.
    ''' </summary>
    Public Function Conv2Date(ByVal oValue As Object) As Date
        Try
            If IsEmptyValue(oValue) Then Return Date.MinValue
            Return CDate(oValue)
        Catch ex As Exception
            Return Date.MinValue
        End Try
    End Function

    ''' <summary>
    ''' ASCII bytes of a fixed-width wire field to text; NULs are kept for the caller to strip.
    ''' </summary>
    Public Function Byte2String(ByVal bytes() As Byte) As String
        If bytes Is Nothing Then Return ""
        Return System.Text.Encoding.ASCII.GetString(bytes)
    End Function

    ''' <summary>
    ''' Text to a fixed-width ASCII field, padded with spaces and cut to iSize.
    ''' </summary>
    Friend Function String2Bytes(ByVal sValue As String, ByVal iSize As Integer) As Byte()
        If sValue Is Nothing Then sValue = ""
        Return System.Text.Encoding.ASCII.GetBytes(sValue.PadRight(iSize).Substring(0, iSize))
    End Function
#End Region

#Region "Colours and fonts"
    ''' <summary>
    ''' Lets the user pick a colour, starting from clrCurrent; Cancel gives clrCurrent back.
    ''' </summary>
    Public Function GetColor(ByVal clrCurrent As Color) As Color
        Try
            Using oDialog As New ColorDialog
                oDialog.Color = clrCurrent
                oDialog.FullOpen = True
                If oDialog.ShowDialog = DialogResult.OK Then Return oDialog.Color
            End Using
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return clrCurrent
    End Function

    ''' <summary>
    ''' Lets the user pick a font, starting from fntCurrent; Cancel gives fntCurrent back.
    ''' </summary>
    Public Function GetFont(ByVal fntCurrent As Font) As Font
        Try
            Using oDialog As New FontDialog
                oDialog.Font = fntCurrent
                If oDialog.ShowDialog = DialogResult.OK Then Return oDialog.Font
            End Using
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return fntCurrent
    End Function

    ''' <summary>
    ''' The colour with alpha dAlpha (0 to 255).
    ''' </summary>
    Public Function WithOpacity(ByVal dAlpha As Double, ByVal clr As Color) As Color
        Return Color.FromArgb(CInt(dAlpha), clr)
    End Function

    ''' <summary>
    ''' The colour fully opaque.
    ''' </summary>
    Public Function WithoutOpacity(ByVal clr As Color) As Color
        Return Color.FromArgb(255, clr)
    End Function
#End Region

#Region "Date numbers"
    Private ReadOnly m_dtBase1980 As New Date(1980, 1, 1)

    ''' <summary>
    ''' A date as a number for the clients and the database: the whole seconds since 01-Jan-1980,
    ''' the unit of SecondsFrom1980 (the server writes a D2N value back through
    ''' SecondsFrom1980ToDt). N2D turns it back.
    ''' </summary>
    Public Function D2N(ByVal oDate As Object) As Long
        Return SecondsFrom1980(oDate)
    End Function

    Public Function N2D(ByVal oNumber As Object) As Date
        Return SecondsFrom1980ToDt(oNumber)
    End Function

    ''' <summary>
    ''' A date as the whole seconds since 01-Jan-1980 00:00, the exchanges' time unit.
    ''' </summary>
    Public Function SecondsFrom1980(ByVal oDate As Object) As Long
        Try
            If IsEmptyValue(oDate) Then Return 0
            Return CLng(Math.Floor((CDate(oDate) - m_dtBase1980).TotalSeconds))
        Catch ex As Exception
            ErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Function SecondsFrom1980ToDt(ByVal oSeconds As Object) As Date
        Try
            Return m_dtBase1980.AddSeconds(Conv2Int64(oSeconds))
        Catch ex As Exception
            ErrorLog(ex)
            Return m_dtBase1980
        End Try
    End Function
#End Region

End Module
