' Holds shared format strings, integer codes and status enums, plus helpers for downloaded files.
' The helpers rewrite line endings in place, move an uploaded file into a dated sibling folder,
' and unzip an archive while reporting which path to read next. Every helper logs failures through
' ErrorLog instead of throwing them.
Imports System.IO
Imports C1.C1Zip
Imports System.Math
Imports ClassLibrary

Public Module mdlCommon
    Public nsecurrurl1 As Date
    ''' <summary>
    ''' These are two-section .NET formats: positive values get a trailing space and negatives
    ''' appear in parentheses without a sign, and the percent format multiplies by 100.
    ''' </summary>
    Public Const cNUMFORMAT As String = "#0 ;(#0)"
    Public Const cAMTFORMAT As String = "##,##0.00 ;(##,##0.00)"
    Public Const cPERFORMAT As String = "#0% ;(#0.00%)"

    Public Const cNSECASH As Integer = 0
    Public Const cNSEFNO As Integer = 1
    Public Const cBSECASH As Integer = 2
    Public Const cNSECURR As Integer = 3
    Public Const cSPANOld As Integer = 4
    Public Const cSPAN As Integer = 5

    Public g_bCompletedLevel As Integer
    Enum SysOrUser
        User = 0
        System_DontDwnld = 1
        System_Dwnld = 2
    End Enum

    Enum FileStatus
        NotAvailable = 0
        FileInDownloadProcess = 1
        Available = 2
        ErrorInFile = 3
        Uploaded = 4
    End Enum

    ''' <summary>
    ''' Reads the whole file, closes it, then reopens it for writing; converting LF to CRLF can only
    ''' lengthen the text, so writing from the start overwrites all the old content.
    ''' </summary>
    Public Sub PrepareVarMargin(ByVal sFileName As String)
        Try
            Dim fs As New FileStream(sFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim sr As New StreamReader(fs)
            Dim sText As String

            sText = sr.ReadToEnd()
            sr.Close()
            fs.Close()

            fs = New FileStream(sFileName, FileMode.Open, FileAccess.Write, FileShare.ReadWrite)
            Dim sw As New StreamWriter(fs)
            sText = sText.Replace(vbLf, vbCrLf)
            sw.Write(sText)
            sw.Close()
            fs.Close()


        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    Public Sub MoveFile(ByVal objUploadData As clsUploadData)
        Try
            Dim sDestFilePath, sExpiryDir As String
            If objUploadData.ShortPath.StartsWith("\Data Upload") Then
                sDestFilePath = objUploadData.Folder
                ' InStrRev searches backward from the second-to-last character, so a trailing
                ' backslash on Folder is passed over and the parent folder is kept with its
                ' backslash, e.g. "C:\A\B\" gives "C:\A\".
                sExpiryDir = sDestFilePath.Substring(0, InStrRev(sDestFilePath, "\", sDestFilePath.Length - 1))
                sDestFilePath = sExpiryDir & Now.ToString("dd-MMM-yy") & "\"
                If Not Directory.Exists(sDestFilePath) Then
                    Directory.CreateDirectory(sDestFilePath)
                End If
                sDestFilePath = sDestFilePath & objUploadData.FileName

                'Copy File to Another Folder
                System.IO.File.Copy(objUploadData.FullPath, sDestFilePath, True)
                ' The source is deleted only after the copy succeeds; a failed copy jumps to the
                ' Catch and leaves the original in place.
                System.IO.File.Delete(objUploadData.FullPath)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns sFileName unchanged when it is not a zip; otherwise every entry is extracted to
    ''' sNewFilePath, which becomes the return value once any entry is processed.
    ''' </summary>
    Public Function UncompressFileifRequired(ByVal sFileName As String, ByVal sNewFilePath As String) As String
        Dim sRet As String = sFileName
        Try
            If C1.C1Zip.C1ZipFile.IsZipFile(sFileName) Then
                Dim oZip As New C1ZipFile
                Dim ent As C1ZipEntry

                oZip.Open(sFileName)
                For Each ent In oZip.Entries
                    oZip.Entries.Extract(ent.FileName, sNewFilePath)
                    sRet = sNewFilePath
                Next
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return sRet

    End Function

End Module
