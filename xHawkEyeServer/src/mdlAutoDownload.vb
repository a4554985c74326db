' Routes a downloaded SPAN margin file to the refresh and read steps for its exchange segment, and
' logs each successful upload to a daily import log. It also offers two helpers that fill
' placeholders in text templates. ProcessSPANImport first checks the spread setup, then runs a
' segment-specific exposure-margin update and passes the file to a reader with a two-letter
' segment code. AssignDt expands date-format tokens, and AssignUsr substitutes a user ID.
Imports xHawkEyeStructures.Custom
Public Module mdlAutoDownload

    ''' <summary>
    ''' The path is built once, when the module initializes, so a process that runs past midnight
    ''' keeps writing to the first day's file.
    ''' </summary>
    Public m_ReadDailyImportLog As New ClassLibrary.clsWriteLog(Application.StartupPath & "\logs\ReadDailyImport_" & Now.ToString("yyyyMMdd") & ".txt")


    ''' <summary>
    ''' Returns False for an unlisted segment. After a logged exception it also returns False, the
    ''' Boolean default, because no value is returned.
    ''' </summary>
    Public Function ProcessSPANImport(ByVal iSeg As ExchSegment, ByVal FullFilePath As String, ByVal sFileType As String) As Boolean
        Try
            ChkSpanSpreadExists()
            Select Case iSeg
                Case ExchSegment.NSEFO
                    Call UpdateExposureMargin()
                    Call ReadSpanFile(FullFilePath, Nothing, "SN", iSeg)  'Read SPAN Files
                    Dim frmS As New frmTradesImport
                Case ExchSegment.NSECURR
                    Call UpdateExposureMarginNSECurr()
                    Call ReadSpanFile(FullFilePath, Nothing, "SC", iSeg)  'Read SPAN Files
                Case ExchSegment.MCX
                    Call UpdateExposureMarginMCX()
                    Call ReadSpanFile(FullFilePath, Nothing, "MC", iSeg)  'Read SPAN Files
                Case ExchSegment.MCXSX
                    Call UpdateExposureMarginNSECurr()
                    Call ReadSpanFile(FullFilePath, Nothing, "TX", iSeg)  'Read SPAN Files
                Case ExchSegment.NCDEX
                    Call SPANDet2Memory()
                    Call UpdateExposureMarginNCDEX()
                    Call ReadSpanFile(FullFilePath, Nothing, "NX", iSeg)  'Read SPAN Files
                Case ExchSegment.BSECURR
                    Call UpdateExposureMarginNSECurr()
                    Call ReadSpanFile(FullFilePath, Nothing, "BU", iSeg)  'Read SPAN Files
                Case ExchSegment.BSEFO
                    Call UpdateExposureMarginBSE()
                    Call ReadSpanFile(FullFilePath, Nothing, "BF", iSeg)  'Read SPAN Files
                ' NGCOMM and BullionIndia skip the exposure-margin update and go to the common
                ' reader with an empty third argument.
                Case ExchSegment.NGCOMM
                    Call ReadSpanFileNEWCOMMON(FullFilePath, iSeg, "", "NG", Nothing)
                Case ExchSegment.BullionIndia

                    Call ReadSpanFileNEWCOMMON(FullFilePath, iSeg, "", "BM", Nothing)
                Case Else
                    MsgBox("Invalid Option")
                    Return False
            End Select
            ' sFileType only labels this log line.
            m_ReadDailyImportLog.Add("Span Uploaded for " & sFileType.ToString & " at" & Now.TimeOfDay.ToString)
            Return True
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function
    Public Function AssignDt(ByVal sText As String, ByVal dt As DateTime) As String
        Try
            ' The capturing group keeps each <<...>> token as its own array element, between the
            ' plain text pieces.
            Dim sArr() As String = Text.RegularExpressions.Regex.Split(sText, "(<<.*?>>)")
            For i As Integer = 0 To sArr.Length - 1
                If sArr(i).StartsWith("<<") Then
                    ' The token's inner text is used as a DateTime format string, and the result
                    ' is uppercased, so <<MMM>> yields a capitalised month abbreviation. A bad
                    ' format throws and makes the function return an empty string.
                    sArr(i) = dt.ToString(Text.RegularExpressions.Regex.Replace(sArr(i), "<<|>>", "")).ToUpper
                End If
            Next
            Return String.Join("", sArr)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    Public Function AssignUsr(ByVal sText As String, ByVal sUsr As String) As String
        Try
            ' Only the exact uppercase [USERID] is replaced, because the default comparison is
            ' binary.
            Return Replace(sText, "[USERID]", sUsr)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
End Module
