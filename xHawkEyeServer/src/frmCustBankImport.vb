' Imports a comma-separated file of customer bank details into the Customer_BankMaster table. The
' user picks a .csv file, and the Import button passes its path to UploadCustBankDtls. That method
' reads the whole file and turns each line into a row of a DataTable laid out by CreateDt4Upload.
' It then hands the table, with a TRUNCATE statement, to clsADO.ReplaceTable. The load handler
' lists the field order the parser expects, and closing the form turns the client bank menu item
' back on.
Imports ClassLibrary.mdlCommon
Imports System.Windows.Forms
Imports System.IO

Public Class frmCustBankImport

    Private Sub frmCustBankImport_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Runs on every close, whether from the Close button or the window's own close box.
            g_oMDIRiskPert.mnuMast_AdDelModClBnk.Enabled = True 'Modify Client Bank detail menu
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmCustBankImport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The order listed here is the field order the parser reads by position, from field 0
            ' (client code) to field 7 (segment).
            lstFileInfo.Items.Add("File details: Customer bank details")
            lstFileInfo.Items.Add("Columns:")
            lstFileInfo.Items.Add("ClientCode")
            lstFileInfo.Items.Add("Account No")
            lstFileInfo.Items.Add("Bank account type")
            lstFileInfo.Items.Add("Bank name")
            lstFileInfo.Items.Add("Branch code")
            lstFileInfo.Items.Add("Bank Code")
            lstFileInfo.Items.Add("A-Add,D-Delete")
            lstFileInfo.Items.Add("Segment")

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnOpenFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpenFile.Click
        Try
            Dim ofFILE As New OpenFileDialog
            ofFILE.Filter = "*.csv|*.csv"
            ofFILE.ShowDialog()
            ' Only the path is kept here; the file is not opened until Import is pressed.
            xtbFileName.Text = ofFILE.FileName.Trim
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Try
            UploadCustBankDtls(xtbFileName.Text.Trim, ",")

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub UploadCustBankDtls(ByVal m_sFileName As String, ByVal m_sSplitBy As String)
        Try
            'Variables declaration
            Dim m_oFST As FileStream = New FileStream(m_sFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim m_oSR As StreamReader = New StreamReader(m_oFST)
            Dim m_sText As String = m_oSR.ReadToEnd()
            m_oFST.Close()
            ' Lines are split on CR+LF only, so a file with bare LF line ends is read as a single
            ' line.
            Dim m_asText() As String = Split(m_sText, vbCrLf)
            Dim m_oADO As New clsADO
            Dim m_sSQLstring As String = ""
            Dim m_sExecSQLstring As String = ""
            Dim m_bDumpCheck As Boolean = False
            Dim dt As DataTable = New DataTable  'create datatable
            Dim dr As DataRow
            Dim i As Integer 'just a counter variable
            Dim m_sLineItem() As String

            CreateDt4Upload(dt)

            If m_asText.Length <> 0 Then

                'Loop for actual data and inserting into datatable
                For i = 0 To m_asText.GetUpperBound(0)
                    m_sLineItem = Split(m_asText(i), m_sSplitBy)
                    ' Lines with fewer than two fields are skipped, such as the empty piece after
                    ' a final line break. A line with two to seven fields makes the index reads
                    ' below throw, which jumps to the handler and shows the error message. Every
                    ' line with eight or more fields is imported, including a header line if the
                    ' file has one; fields past the eighth are ignored.
                    If m_sLineItem.GetUpperBound(0) > 0 Then
                        dr = dt.NewRow()

                        dr("ClientCode") = m_sLineItem(0).Trim
                        dr("AccNo") = m_sLineItem(1).Trim
                        dr("BankaccountType") = m_sLineItem(2).Trim
                        dr("Bank Name") = m_sLineItem(3).Trim
                        dr("BrCode") = m_sLineItem(4).Trim
                        dr("BankCode") = m_sLineItem(5).Trim
                        ' Field 6 is the A-Add/D-Delete flag listed on load; it is stored as given
                        ' in the Active column.
                        dr("Active") = m_sLineItem(6).Trim
                        dr("Segment") = m_sLineItem(7).Trim
                        dr("DateAdded") = D2N(Date.Now)

                        dt.Rows.Add(dr)
                    End If
                Next
                m_oFST.Close()

                'Delete Existing data 
                m_sExecSQLstring = "TRUNCATE TABLE Customer_BankMaster"
                ' This runs only after every line has parsed, so a parse error never empties the
                ' table. The truncate and the copy run in one transaction, so a failed copy keeps
                ' the old rows.
                'Bulkcopy to sql table
                m_bDumpCheck = m_oADO.ReplaceTable(m_sExecSQLstring, dt, "Customer_BankMaster", g_sConnStr, 300, 500)

                ' The success message appears only when ReplaceTable returns True; a False return
                ' ends with no message.
                If m_bDumpCheck = True Then
                    Dim up As New clsUploadData
                    up = Me.xtbFileName.Tag 'for upload history
                    MsgBox("Uploaded successfully")
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
            MsgBox(" Error in uploading file.")
        End Try
    End Sub

    ''' <summary>
    ''' Adds the nine columns by name to the caller's table; with no type given, each column gets
    ''' the default String type.
    ''' </summary>
    Private Sub CreateDt4Upload(ByVal dt As DataTable)
        Try
            ' This order differs from the file order, with Segment first. Rows are filled by
            ' column name, so the file's field order still holds.
            Dim m_asColArray() As Object = New Object() {"Segment", "ClientCode", "AccNo", "BankAccountType", "Bank Name", "BrCode", "BankCode", "Active", "DateAdded"}
            For i As Integer = 0 To m_asColArray.GetUpperBound(0)
                dt.Columns.Add(m_asColArray(i).ToString)
            Next i
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Class
