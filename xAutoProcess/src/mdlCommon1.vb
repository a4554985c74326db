' Reads download settings from the database and builds the names and addresses of files to fetch.
' The lookups call a stored procedure, pass @Seg only when the procedure declares it, and read the
' first returned row; CreateURL caches the looked-up base address in its ByRef argument.
' getNextSeqNo turns the last recorded file name into a code that CreateSpanFlNm turns into a
' dated name. SetGlobalProxyVar fills the shared gblVar and needs gblVar.ConnStr set first.
Imports ClassLibrary
Imports xHawkEyeStructures.Custom
Imports xHawkEyeDataLayer

Public Module mdlCommon1
    ''' <summary>
    ''' GlobalVars is a structure held in a module field, so assignments such as gblVar.ProxyIP =
    ''' ... change this one shared copy directly.
    ''' </summary>
    Public gblVar As GlobalVars
    Public g_bislastFileDnloaded As Boolean = False

    Enum eAutoProcessType
        FNOSPAN = 0
    End Enum

    Public Structure GlobalVars
        Dim UserID As String
        Dim ConnStr As String
        Dim DwnldPath As String
        Dim ProxyIP As String
        Dim ProxyPort As Integer
        Dim ProxyUserName As String
        Dim ProxyPwd As String
    End Structure


    ''' <summary>
    ''' Returns the FName column of the first row, or an empty string when no row comes back or the
    ''' call fails, since errors are logged and swallowed.
    ''' </summary>
    Public Function GetNextFile2Download(ByVal sExch As String, ByVal sConStr As String, ByVal Seg As ExchSegment) As String
        Dim sRet As String = ""
        Try
            Dim objData As clsADO
            Dim sSP As String
            Dim dtb As DataTable

            objData = New clsADO
            sSP = "Proc_GetNextFile2Dn"
            objData.BuildNewSQLCommand(sSP)

            objData.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exch", sExch, ParameterDirection.Input)


            ' @Seg is added only if isParameterExists reports that the procedure declares it, so
            ' the same call works whether or not the procedure has that parameter.
            If isParameterExists("Proc_GetNextFile2Dn", "@Seg", sConStr) Then objData.AddParameterToSQLCommand(SqlDbType.Int, "@Seg", Seg, ParameterDirection.Input)


            dtb = objData.GetDataTableFromSP(sConStr)

            If Not IsNothing(dtb) AndAlso dtb.Rows.Count >= 1 Then
                sRet = dtb.Rows(0)("FName")
            End If


        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return sRet
    End Function

    ''' <summary>
    ''' sUsrName and sPwd are set only when a row comes back; otherwise they keep the caller's
    ''' values. If reading a later column fails, the URL already read is still returned.
    ''' </summary>
    Public Function GetURL(ByRef sUsrName As String, ByRef sPwd As String, ByVal sExch As String, ByVal sConStr As String, ByVal Seg As ExchSegment) As String
        Dim sRet As String = ""
        Try
            Dim objData As clsADO
            Dim sSP As String
            Dim dtb As DataTable

            objData = New clsADO
            sSP = "Proc_GetURL"
            objData.BuildNewSQLCommand(sSP)

            objData.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exch", sExch, ParameterDirection.Input)


            If isParameterExists("Proc_GetURL", "@Seg", sConStr) Then objData.AddParameterToSQLCommand(SqlDbType.Int, "@Seg", Seg, ParameterDirection.Input)


            dtb = objData.GetDataTableFromSP(sConStr)

            If Not IsNothing(dtb) AndAlso dtb.Rows.Count >= 1 Then
                sRet = dtb.Rows(0)("URL")
                sUsrName = dtb.Rows(0)("UsrName")
                sPwd = dtb.Rows(0)("Pwd")
            End If


        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return sRet
    End Function

    ''' <summary>
    ''' An empty sWebUrl triggers the lookup, and the result is written back through ByRef so later
    ''' calls with the same variable skip it. The file name is appended with no separator, e.g. base
    ''' "A/" and "f.zip" give "A/f.zip".
    ''' </summary>
    Public Function CreateURL(ByVal sFlDn As String, ByRef sWebUrl As String, ByRef sUsrName As String, ByRef sPwd As String, ByVal sExch As String, ByVal sConStr As String, ByVal Seg As ExchSegment) As String
        Dim sRet As String = ""
        Try

            If sWebUrl = "" Then sWebUrl = GetURL(sUsrName, sPwd, sExch, sConStr, Seg)
            sRet = sWebUrl & sFlDn


        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return sRet
    End Function

    ''' <summary>
    ''' Steps back recursively over weekends to the nearest earlier weekday. From a Monday, Sunday
    ''' recurses to Saturday, which yields Friday; from a Tuesday the result is Monday. Only
    ''' Saturday and Sunday are skipped.
    ''' </summary>
    Private Function getPreviousDay(ByVal dtCurrDate As Date) As String
        Dim sD As String = dtCurrDate.ToString("yyyyMMdd")
        Try
            If dtCurrDate.AddDays(-1).DayOfWeek = DayOfWeek.Saturday OrElse dtCurrDate.AddDays(-1).DayOfWeek = DayOfWeek.Sunday Then

                sD = getPreviousDay(dtCurrDate.AddDays(-1))
            Else
                sD = dtCurrDate.AddDays(-1).ToString("yyyyMMdd")
            End If

        Catch Ex As Exception
            ErrorLog(Ex)
        End Try
        Return sD
    End Function

    ''' <summary>
    ''' -1 names the previous weekday's .s.zip file and -2 names today's. Any other value names
    ''' today's .i file with the number unpadded, e.g. 3 gives ".i3.zip".
    ''' </summary>
    Private Function CreateSpanFlNm(ByVal iNxtSeq As Integer) As String
        Dim sRet As String = ""
        Try
            Dim sYYYYMMDD As String
            If iNxtSeq = -1 Then
                sYYYYMMDD = getPreviousDay(Now)
                sRet = "nsccl." & sYYYYMMDD & ".s.zip"
            ElseIf iNxtSeq = -2 Then
                sYYYYMMDD = Now.ToString("yyyyMMdd")
                sRet = "nsccl." & sYYYYMMDD & ".s.zip"
            Else
                sYYYYMMDD = Now.ToString("yyyyMMdd")
                sRet = "nsccl." & sYYYYMMDD & ".i" & iNxtSeq & ".zip"
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return sRet
    End Function

    ''' <summary>
    ''' An empty name yields -1, which CreateSpanFlNm maps to the previous weekday's .s.zip. A name
    ''' without ".i" yields 1, which starts today's .i series.
    ''' </summary>
    Private Function getNextSeqNo(ByVal sSpanflNm As String) As Integer
        Dim iRet As Integer = 1
        Try
            If sSpanflNm = "" Then
                iRet = -1
            ElseIf Not sSpanflNm.IndexOf(".i") = -1 Then
                ' Reads the characters between ".i" and the next dot. For example,
                ' "x.i01.zip" and "x.i1.zip" read "1" and return 2. A non-digit makes CInt throw, and the
                ' default of 1 is returned.
                Dim iSeqStart As Integer = sSpanflNm.IndexOf(".i") + 2
                ' If no dot follows ".i", IndexOf returns -1 and the length goes negative, so
                ' Substring throws and the default 1 is returned.
                iRet = CInt(sSpanflNm.Substring(iSeqStart, sSpanflNm.IndexOf(".", iSeqStart) - iSeqStart)) + 1
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return iRet
    End Function

    ''' <summary>
    ''' sLastSpanFlNm is set only when a row is returned. The message takes the name from the column
    ''' at index 1 and a date from index 2, so it depends on the column order the procedure returns.
    ''' </summary>
    Public Function getLastSpanStatus(ByRef sLastSpanFlNm As String, ByVal sExch As String, ByVal sConStr As String, ByVal seg As ExchSegment) As String
        Dim sRetMsg As String = "NO Span Details Found"

        Try
            Dim objData As clsADO
            Dim sSP, sQry As String
            Dim dtb As DataTable

            objData = New clsADO
            sQry = " SELECT Top 1 FType,FName,DataDt FROM UploadFileName WITH(NOLOCK) WHERE FType='SPAN' ORDER BY DataDt Desc "

            sSP = "Proc_getLastSpanStatus"

            objData.BuildNewSQLCommand(sSP)
            objData.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exch", sExch, ParameterDirection.Input)
            If isParameterExists("Proc_getLastSpanStatus", "@Seg", sConStr) Then objData.AddParameterToSQLCommand(SqlDbType.Int, "@Seg", seg, ParameterDirection.Input)

            dtb = objData.GetDataTableFromSP(sConStr)
            If Not IsNothing(dtb) AndAlso dtb.Rows.Count >= 1 Then
                sLastSpanFlNm = dtb.Rows(0)("FName")
                Dim dt As Date = dtb.Rows(0)(2)
                sRetMsg = "LastSPAN :" & dtb.Rows(0)(1).ToString & " Date :" & dt.ToString("dd-MMM-yyyy hh:mm:ss tt").Trim & ""
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return sRetMsg
    End Function

    ''' <summary>
    ''' Prefixes the timestamp with no separator and writes to a log named by today's date in the
    ''' Logs folder under the startup path.
    ''' </summary>
    Public Sub MaintainLog(ByVal sMsg As String)
        Dim objFile As clsFileIO
        Try
            objFile = New clsFileIO
            With objFile
                sMsg = Now.ToString("dd-MMM-yyyy hh:mm:ss") & sMsg
                Call .WriteToFile(Application.StartupPath & "\" & "Logs\" & "AutoProcess" & Format(Now, "yyyyMMdd") & ".log", sMsg & vbCrLf, False)
            End With
            objFile = Nothing
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub SetGlobalProxyVar()
        Try
            MaintainLog("Assigning Proxy Details")
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand("PROC_GetInternetSetting")
            Dim tbl As DataTable = objADO.GetDataTableFromSP(gblVar.ConnStr)
            If Not tbl Is Nothing AndAlso tbl.Rows.Count > 0 Then
                gblVar.ProxyIP = tbl.Rows(0)("ProxyIP").ToString
                gblVar.ProxyPort = Conv2Int(tbl.Rows(0)("ProxyPort"))
                gblVar.ProxyUserName = tbl.Rows(0)("ProxyUserName").ToString
                gblVar.ProxyPwd = tbl.Rows(0)("ProxyPwd").ToString
                MaintainLog("Proxy Details Used. ProxyIP:" & gblVar.ProxyIP & ",ProxyPort:" & gblVar.ProxyPort & ",ProxyUserName:" & gblVar.ProxyUserName & ",ProxyPwd:" & "****")
            End If
            ' DwnldPath is set even when no proxy row exists; in that case the proxy fields keep
            ' their earlier values.
            gblVar.DwnldPath = Application.StartupPath & "\SPAN"

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Module
