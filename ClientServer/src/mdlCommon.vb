Imports System.Runtime.InteropServices

''' <summary>
''' The byte routines shared by the server and its clients: structures to and from wire bytes, and
''' joining and cutting byte arrays.
''' </summary>
Public Module mdlCommon

    ''' <summary>
    ''' Copies the bytes into a new structure of the given type, field by field as its layout says.
    ''' A buffer shorter than the structure leaves the remaining fields zero; extra bytes are ignored.
    ''' </summary>
    Public Function Bytes2Struct(ByVal aBytes() As Byte, ByVal oType As Type) As Object
        Dim iSize As Integer = Marshal.SizeOf(oType)
        Dim aBuff(Math.Max(iSize, aBytes.Length) - 1) As Byte
        Array.Copy(aBytes, aBuff, aBytes.Length)
        Dim hBuff As GCHandle = GCHandle.Alloc(aBuff, GCHandleType.Pinned)
        Try
            Return Marshal.PtrToStructure(hBuff.AddrOfPinnedObject(), oType)
        Finally
            hBuff.Free()
        End Try
    End Function

    ''' <summary>
    ''' The structure's bytes as it is laid out for the wire (Marshal.SizeOf bytes).
    ''' </summary>
    Public Function Struct2Bytes(ByVal oStruct As Object) As Byte()
        Dim aBytes(Marshal.SizeOf(oStruct) - 1) As Byte
        Dim hBuff As GCHandle = GCHandle.Alloc(aBytes, GCHandleType.Pinned)
        Try
            Marshal.StructureToPtr(oStruct, hBuff.AddrOfPinnedObject(), False)
        Finally
            hBuff.Free()
        End Try
        Return aBytes
    End Function

    ''' <summary>
    ''' A new array holding the first array followed by the second.
    ''' </summary>
    Public Function AddUp(ByVal aBytes1() As Byte, ByVal aBytes2() As Byte) As Byte()
        If aBytes1 Is Nothing Then aBytes1 = New Byte() {}
        If aBytes2 Is Nothing Then aBytes2 = New Byte() {}
        Dim abytResult(aBytes1.Length + aBytes2.Length - 1) As Byte
        Array.Copy(aBytes1, 0, abytResult, 0, aBytes1.Length)
        Array.Copy(aBytes2, 0, abytResult, aBytes1.Length, aBytes2.Length)
        Return abytResult
    End Function

    ''' <summary>
    ''' The array without its first iCount bytes.
    ''' </summary>
    Public Function ChopOff(ByVal aBytes() As Byte, ByVal iCount As Integer) As Byte()
        Dim abytResult(aBytes.Length - iCount - 1) As Byte
        Array.Copy(aBytes, iCount, abytResult, 0, abytResult.Length)
        Return abytResult
    End Function

    ''' <summary>
    ''' Removes as many leading bytes from the first array as the second array holds.
    ''' </summary>
    Public Function ChopOff(ByVal aBytes1() As Byte, ByVal aBytes2() As Byte) As Byte()
        Return ChopOff(aBytes1, aBytes2.Length)
    End Function

    ''' <summary>
    ''' ASCII text of the bytes; Nothing gives an empty string.
    ''' </summary>
    Public Function Bytes2Str(ByVal aBytes() As Byte) As String
        If aBytes Is Nothing Then Return String.Empty
        Return System.Text.Encoding.ASCII.GetString(aBytes)
    End Function

    ''' <summary>
    ''' A dotted IPv4 address as the UInteger that New IPAddress(Long) turns back into it
    ''' ("127.0.0.1" gives &amp;H0100007F). Text that is no IPv4 address gives 0.
    ''' </summary>
    Public Function GetIPAddress(ByVal sIP As String) As UInteger
        Dim oIP As System.Net.IPAddress = Nothing
        If sIP Is Nothing OrElse Not System.Net.IPAddress.TryParse(sIP.Trim, oIP) OrElse oIP.AddressFamily <> System.Net.Sockets.AddressFamily.InterNetwork Then Return 0
        Return BitConverter.ToUInt32(oIP.GetAddressBytes(), 0)
    End Function

End Module
