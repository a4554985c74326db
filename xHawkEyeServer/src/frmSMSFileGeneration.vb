Public Class frmSMSFileGeneration
    Private objFileIO As New ClassLibrary.clsFileIO
    ''' <summary>
    ''' Comma-joined Values of the checked segments, rebuilt in ccbSegments_TextChanged and left
    ''' empty until an item is checked.
    ''' </summary>
    Private m_sSegment As String


#Region " Enum for Exchanges"

    ''' <summary>
    ''' No values are given, so the members run from 0 (NSECASH) to 6 (NCDEX), and these numbers
    ''' become the Value of each checklist pair.
    ''' </summary>
    Enum ExchangeSMS
        NSECASH
        BSECASH
        NSEFNO
        NSESX
        MCX
        MCXSX
        NCDEX
    End Enum

#End Region


#Region " Events "

    Private Sub btnFilePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilePath.Click
        Try
            Dim objFBD As New FolderBrowserDialog
            If objFBD.ShowDialog() = Windows.Forms.DialogResult.OK Then
                xtbFilePath.Text = objFBD.SelectedPath
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Try
            Dim objADO As ClassLibrary.clsADO
            Dim dt As DataTable
            Dim str As String
            Dim oFromDate As DateTime
            Dim objADO1 As ClassLibrary.clsADO
            Dim dt1 As DataTable
            Dim str1 As String
            Dim dtMCXSMS As DataTable
            Dim resto As String
            If ccbSegments.CheckedItems.Count > 0 Then
                ' The text boxes are compared to 0 by implicit conversion, so non-numeric text
                ' throws and ends in the Catch below. Hours "0" with minutes "30" passes, while
                ' "0" and "0" shows the message.
                If XtbHr.Text <> 0 OrElse XtbMin.Text <> 0 Then
                    btnStart.Enabled = False
                    btnStop.Enabled = True

                    objADO = New ClassLibrary.clsADO
                    objADO1 = New ClassLibrary.clsADO
                    oFromDate = Date.Now

                    ' The second-resolution timestamp gives each run new file names, so timer runs
                    ' only overwrite earlier files if they land in the same second.
                    Dim path As String = xtbFilePath.Text & "\" & "LorsaDexSMSWithMobile_" & Now().ToString("ddMMyyyy_HHmmss") & ".csv"
                    Dim path1 As String = xtbFilePath.Text & "\" & "LorsaDexSMSWithoutMobile_" & Now().ToString("ddMMyyyy_HHmmss") & ".csv"

                    dtMCXSMS = New DataTable
                    objADO.BuildNewSQLCommand("PROC_SMSDATAMCXSUMMARY")
                    dtMCXSMS = objADO.GetDataTableFromSP(g_sConnStr)

                    dt = New DataTable
                    ' The same command object is reused after the MCX summary call, so the
                    ' @Segment parameter is added after the new command is built.
                    objADO.BuildNewSQLCommand("PROC_OnlineSMSFileGeneration")
                    objADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", m_sSegment, ParameterDirection.Input)


                    dt = objADO.GetDataTableFromSP(g_sConnStr)
                    'CSV part
                    str = mdlFileGen.GenerateCommaSep(dt, False, False)
                    objFileIO.WriteToFile(path, str, True)

                    dt1 = New DataTable
                    objADO1.BuildNewSQLCommand("PROC_OLSMSFileGenerationWithoutMobile")

                    objADO1.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", m_sSegment, ParameterDirection.Input)
                    dt1 = objADO1.GetDataTableFromSP(g_sConnStr)

                    'CSV part
                    str1 = mdlFileGen.GenerateCommaSep(dt1, False, False)
                    objFileIO.WriteToFile(path1, str1, True)

                    ' Example: 120 rows with mobile and 15 without gives "Clients With Mobile No.
                    ' :120" and "Clients Without Mobile No. :15" on separate lines under the date.
                    resto = "Date :" & Now() & vbCrLf & " Clients With Mobile No. :" & dt.Rows.Count & vbCrLf & " Clients Without Mobile No. :" & dt1.Rows.Count
                    lblRecordsStatus.Text = resto

                    ' Runs only after both files are written, because an exception from either
                    ' file step jumps to the Catch and skips it.
                    objADO.BuildNewSQLCommand("Proc_SMSUpdateSenton")

                    dt = objADO.GetDataTableFromSP(g_sConnStr)

                    Timer1.Enabled = True
                    ' Hours and minutes are converted to milliseconds. For example, 1 hour 30
                    ' minutes gives (3600 + 1800) * 1000 = 5,400,000.
                    Timer1.Interval = (XtbHr.Text * 60 * 60 + XtbMin.Text * 60) * 1000
                    Timer1.Start()

                Else
                    MsgBox("Interval Should be greater than 0")
                End If
            Else
                MsgBox("Segment cannot be empty")
            End If

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            MsgBox("Failed to Generate file")
            ' Timer1 is not stopped here, so if it was already running, the next tick retries the
            ' whole run.
            btnStart.Enabled = True
        End Try
    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Try
            btnStart.Enabled = True
            btnStop.Enabled = False

            Timer1.Stop()
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmSMSFileGeneration_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' Restores the parent menu entry for this form and persists the folder so the next
            ' Load reuses it.
            g_oMDIRiskPert.mnuTools_OnlineSMSFileGeneration.Enabled = True
            g_oUserINFO.WriteValue("SMSFilePath", xtbFilePath.Text)
            g_oUserINFO.SaveToFile(bisEncrypted)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmSMSFileGeneration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim strPath As String = Application.StartupPath & "\Output Files"
            If System.IO.Directory.Exists(strPath) = False Then
                System.IO.Directory.CreateDirectory(strPath)
            End If
            ' A saved folder takes priority. Otherwise the "Output Files" folder under the startup
            ' path, created above if missing, is used.
            If Not g_oUserINFO.ReadValue("SMSFilePath").ToString() = "" Then
                xtbFilePath.Text = g_oUserINFO.ReadValue("SMSFilePath").ToString()
            Else
                xtbFilePath.Text = strPath
            End If
            btnStop.Enabled = False
            ccbSegments.Items.AddRange(GetSegments())
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the pairs from GetAlSegments one at a time into an array grown by one element each
    ''' step, keeping their order.
    ''' </summary>
    Public Function GetSegments() As Object()
        Try
            Dim oObjs As Object()

            oObjs = GetAlSegments()
            Dim oRet As Object() = New Object() {}

            For i As Integer = 0 To oObjs.Length - 1
                ReDim Preserve oRet(oRet.Length)
                oRet(oRet.Length - 1) = oObjs(i)
            Next

            Return oRet
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New Object() {}
        End Try
    End Function

    Public Function GetAlSegments() As Object()
        Try
            Return New Object() {New ClassLibrary.clsValDescPair(ExchangeSMS.NSECASH, "NSECASH"), New ClassLibrary.clsValDescPair(ExchangeSMS.BSECASH, "BSECASH"), New ClassLibrary.clsValDescPair(ExchangeSMS.NSEFNO, "NSEFNO"), New ClassLibrary.clsValDescPair(ExchangeSMS.NSESX, "NSESX"), New ClassLibrary.clsValDescPair(ExchangeSMS.MCX, "MCX"), New ClassLibrary.clsValDescPair(ExchangeSMS.MCXSX, "MCXSX"), New ClassLibrary.clsValDescPair(ExchangeSMS.NCDEX, "NCDEX")}
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return New String() {}
        End Try
    End Function

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            btnStart.Enabled = True
            ' PerformClick does nothing on a disabled button, so Start is re-enabled first, and
            ' the Click handler disables it again during the run.
            btnStart.PerformClick()
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub ccbSegments_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ccbSegments.TextChanged
        Try


            ' When the last item is unchecked, Item(0) throws and is logged, so m_sSegment keeps
            ' its old value. Start still refuses to run because no items are checked.
            m_sSegment = CType(ccbSegments.CheckedItems.Item(0), ClassLibrary.clsValDescPair).Value

            For i As Integer = 1 To ccbSegments.CheckedItems.Count - 1
                m_sSegment &= "," & CType(ccbSegments.CheckedItems.Item(i), ClassLibrary.clsValDescPair).Value
            Next

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

#End Region

End Class
