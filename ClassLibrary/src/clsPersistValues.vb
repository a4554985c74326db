Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' A settings file of KEY=VALUE lines (ServerConfig.cfg, Pointer.cfg). The file is read when the
''' object is made; SaveToFile writes it back, in plain text or encrypted. Either form is read.
''' </summary>
Public Class clsPersistValues
    ' An encrypted file is this marker followed by the Base64 of the AES IV and cipher text.
    Private Const ENC_MARKER As String = "ENC:"
    Private Const ENC_PASSPHRASE As String = "clsPersistValues.ServerConfig"
    Private Shared ReadOnly m_bSalt() As Byte = Encoding.ASCII.GetBytes("xHE.cfg.salt")

    Private m_sFileName As String
    Private m_lstKeys As New List(Of String)
    Private m_htValues As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal sFileName As String)
        m_sFileName = sFileName
        Try
            Dim sPath As String = FixPath(sFileName)
            If Not File.Exists(sPath) Then Exit Sub
            Dim sText As String = File.ReadAllText(sPath)
            If sText.StartsWith(ENC_MARKER) Then
                sText = Decrypt(sText.Substring(ENC_MARKER.Length).Trim)
            End If
            For Each sLine As String In sText.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim iPos As Integer = sLine.IndexOf("="c)
                If iPos <= 0 Then Continue For
                Dim sKey As String = sLine.Substring(0, iPos).Trim
                If Not m_htValues.ContainsKey(sKey) Then m_lstKeys.Add(sKey)
                m_htValues(sKey) = sLine.Substring(iPos + 1)
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The value stored under sKey; "" when the key is not in the file.
    ''' </summary>
    Public Function ReadValue(ByVal sKey As String) As String
        Dim sValue As String = ""
        If m_htValues.TryGetValue(sKey, sValue) Then Return sValue
        Return ""
    End Function

    ''' <summary>
    ''' Sets the value in memory; SaveToFile writes it.
    ''' </summary>
    Public Sub WriteValue(ByVal sKey As String, ByVal oValue As Object)
        If Not m_htValues.ContainsKey(sKey) Then m_lstKeys.Add(sKey)
        m_htValues(sKey) = Conv2Str(oValue)
    End Sub

    Public Sub SaveToFile(ByVal bEncrypted As Boolean)
        Try
            Dim sbText As New StringBuilder
            For Each sKey As String In m_lstKeys
                sbText.Append(sKey & "=" & m_htValues(sKey) & vbCrLf)
            Next
            Dim sText As String = sbText.ToString
            If bEncrypted Then sText = ENC_MARKER & Encrypt(sText)
            File.WriteAllText(FixPath(m_sFileName), sText)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Shared Function CreateAes() As Aes
        Dim oAes As Aes = Aes.Create
        Using oKey As New Rfc2898DeriveBytes(ENC_PASSPHRASE, m_bSalt, 1000)
            oAes.Key = oKey.GetBytes(32)
        End Using
        Return oAes
    End Function

    Private Shared Function Encrypt(ByVal sText As String) As String
        Using oAes As Aes = CreateAes()
            oAes.GenerateIV()
            Dim bPlain() As Byte = Encoding.UTF8.GetBytes(sText)
            Using oEnc As ICryptoTransform = oAes.CreateEncryptor
                Dim bCipher() As Byte = oEnc.TransformFinalBlock(bPlain, 0, bPlain.Length)
                Return Convert.ToBase64String(oAes.IV.Concat(bCipher).ToArray)
            End Using
        End Using
    End Function

    Private Shared Function Decrypt(ByVal sBase64 As String) As String
        Dim bData() As Byte = Convert.FromBase64String(sBase64)
        Using oAes As Aes = CreateAes()
            oAes.IV = bData.Take(16).ToArray
            Using oDec As ICryptoTransform = oAes.CreateDecryptor
                Return Encoding.UTF8.GetString(oDec.TransformFinalBlock(bData, 16, bData.Length - 16))
            End Using
        End Using
    End Function
End Class
