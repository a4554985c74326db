' Shows a chosen data report in a C1FlexGrid. On load, the combo box is filled from the active
' rows of the DISPLAYDATA table. Show looks up the chosen row, runs the stored procedure it names,
' and rebuilds the grid's columns and rows from the returned table. A second path builds fixed
' layouts: each Fill function passes a name/caption array to DrawGrid and copies a table in by
' position, while GetData maps the same report-key constants to SQL text. Menu items export the
' grid or the last procedure result and open a find panel whose Next and Previous buttons resume
' from positions that each search stores in form fields.
Imports System.Windows.Forms
Imports ClassLibrary
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.Utilities
Imports C1.Win.C1FlexGrid
Imports System.Reflection
Imports System.ComponentModel

Public Class frmDisplayData

#Region "Declaration"
    Private Const cLoginID As String = "LoginID"
    Private Const cBranchID As String = "BranchID"
    Private Const cBranchName As String = "BranchName"
    Private Const cAddress As String = "Address"
    Private Const cPhoneNo As String = "PhoneNo"
    Private Const cAreaID As String = "AreaID"
    Private Const cBankName As String = "BankName"
    Private Const cBankACno As String = "BankAccount No"
    Private Const cSegment As String = "Segment"
    Private Const cCustomerID As String = "CustomerID"

    ''' <summary>
    ''' Report keys. Each Fill function passes its key to DrawGrid, and GetData uses the same
    ''' strings as Select Case labels to pick its query, so a changed value must match in both
    ''' places.
    ''' </summary>
    Private Const cNseBseMapping As String = "NSE BSE MAPPING"
    Private Const cStoredProcedureLog As String = "LOG STORED PROCEDURE"
    Private Const cSPANData As String = "SPAN"
    Private Const cScripISINMaster As String = "SCRIP NOT IN ISIN MASTER"
    Private Const cScripNotUpdated As String = "SCRIP NOT AVAILABLE"
    Private Const cClient As String = "CUSTOMER MASTER"
    Private Const cBranch As String = "BRANCH MASTER"
    Private Const cHeirarchyMissing As String = "HEIRARCHY MISSING"
    Private Const cVarMarginNse As String = "VARMARGINNSE"
    Private Const cVarMarginBse As String = "VARMARGINBSE"
    Private Const cDealerTerminal As String = "Dealer TerminalID Mapping"


    ''' <summary>
    ''' Holds the DISPLAYDATA row picked in btnShow_Click; only DisplayTitle and DisplayProcName are
    ''' filled there.
    ''' </summary>
    Private Structure StDisplayData
        Public Srno As Integer
        Public DisplayName As String
        Public DisplayTitle As String
        Public DisplayProcName As String
    End Structure
    Private iIndex As Integer = 1
    Dim arrOldValues() As String
    Dim dvScrips As New DataView

    ''' <summary>
    ''' A value-type structure kept at form level; each Show overwrites its two text fields.
    ''' </summary>
    Dim l_DisplayData As New StDisplayData
    ''' <summary>
    ''' Last table returned by the display procedure. mnuSaveTxt exports this table rather than the
    ''' grid, so until Show has run a procedure it is the empty table created here.
    ''' </summary>
    Private dtFile As New DataTable
    ''' <summary>
    ''' Name of the control the grid's context menu was last opened on, or "" after an error while
    ''' opening.
    ''' </summary>
    Private sCallerGridforMenu As String = ""
    ''' <summary>
    ''' Keyword of the last Find. Next and Previous reuse it, so new text typed in xtbFind has no
    ''' effect on them until Find is pressed again.
    ''' </summary>
    Private sKeyword As String
    ''' <summary>
    ''' Where SearchGridNext resumes: the row of the last match and the column after it. The column
    ''' can equal Cols.Count, and then the scan moves straight to column 0 of the following row.
    ''' </summary>
    Private iNRowIdex, iNColIdex As Integer
    ''' <summary>
    ''' Where SearchGridPrev resumes: the column before the last match, or the last column when the
    ''' match was in column 0. These are set only by SearchGridNext and SearchGridPrev.
    ''' </summary>
    Private iPColIdex, iPRowIdex As Integer
    Dim iPreC As Integer
    Dim iPreR As Integer
    ''' <summary>
    ''' Set by SearchGrid to the cell of the first match of a Find.
    ''' </summary>
    Dim iPCol As Integer = 0
    Dim iPRow As Integer = 1
#End Region

#Region "Close Button"
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
#End Region

    Private Sub frmDisplayData_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Chr(27) is the Escape key, which closes the form.
        If e.KeyChar = Chr(27) Then
            Me.Close()
        End If
    End Sub


    ''' <summary>
    ''' Turns the main window's display-data menu item back on. The Try keeps a failure there from
    ''' stopping the close; the error is only logged.
    ''' </summary>
    Private Sub frmDisplayData_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            g_oMDIRiskPert.mnuRep_DispData.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


#Region "Form Load"
    ''' <summary>
    ''' Lists every active DISPLAYDATA row in cmbSelect as a clsValDescPair whose value is srno and
    ''' whose text is DISPLAYNAME. btnShow_Click later reads that value back to find the row again.
    ''' </summary>
    Private Sub frmDisplayData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim ado As New clsADO
            Dim strsql As String = "SELECT * FROM DISPLAYDATA WTIH(NOLOCK) WHERE ISACTIVE=1"
            Dim dt As New DataTable
            dt = ado.GetDataTable(strsql, mdlCommon.g_sConnStr)
            ' When GetDataTable gives Nothing, the combo box stays empty and Show has nothing to
            ' select.
            If Not IsNothing(dt) Then
                For Count As Integer = 0 To dt.Rows.Count - 1
                    cmbSelect.Items.Add(New clsValDescPair(dt.Rows(Count)("srno").ToString(), dt.Rows(Count)("DISPLAYNAME").ToString()))
                Next
            End If

            ' The flag is compared as the text "True". FindString matches the first item whose
            ' text begins with "FNO" and returns -1 when none does. In that case nothing is
            ' selected and the exception that follows in the Show handler is caught and logged
            ' there.
            If mg13status = "True" Then
                cmbSelect.SelectedIndex = cmbSelect.FindString("FNO")
                ' PerformClick runs btnShow_Click at once, so the report appears as the form
                ' opens.
                btnShow.PerformClick()
            End If
        Catch ex As Exception
            ErrorLog(ex)

        End Try

    End Sub
#End Region

#Region "Functions/Sub"


    ''' <summary>
    ''' Exports the grid as displayed, with its captions and current rows, through clsSaveExcel.
    ''' </summary>
    Private Sub mnuSaveExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSaveExcel.Click
        Try
            Dim saveGrid As New clsSaveExcel()
            saveGrid.SaveExcel(c1fgDisplayData)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same export as the Excel item, but written as CSV.
    ''' </summary>
    Private Sub mnuSaveCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSaveCSV.Click
        Try
            Dim saveGrid As New clsSaveExcel()
            saveGrid.SaveCSV(c1fgDisplayData)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuSaveTxt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSaveTxt.Click

        Try
            Dim saveGrid As New clsSaveExcel()
            Dim FileName As String = System.Windows.Forms.Application.StartupPath & "\DownLoads\ODIN" & Now.ToString("yyyyMMdd") & ".txt"
            ' Writes dtFile, the raw table from the last Show. Column order and values therefore
            ' come from the stored procedure, not from the grid captions.
            saveGrid.GenerateCommaSep(dtFile, False, False)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fixed six-column layout for the key cNseBseMapping. Each arrCol row holds a column Name in
    ''' index 0 and a header Caption in index 1, both consumed by DrawGrid. The data is then copied
    ''' by column position, so dt must hold at least six columns in the order GetData selects them.
    ''' </summary>
    Private Function FillScripNseBseMapping(ByVal dt As DataTable) As Boolean

        Try
            ' VB array bounds are inclusive, so (5, 1) gives six columns with two entries each.
            Dim arrCol(5, 1) As Object

            arrCol(0, 0) = "ISIN"
            arrCol(0, 1) = "ISIN"
            arrCol(1, 0) = "NSE Symbol"
            arrCol(1, 1) = "NSE Symbol"
            arrCol(2, 0) = "NSE Series"
            arrCol(2, 1) = "NSE Series"
            arrCol(3, 0) = "BSE Name"
            arrCol(3, 1) = "BSE Name"
            arrCol(4, 0) = "BSE Code"
            arrCol(4, 1) = "Bse Code"
            arrCol(5, 0) = "Active"
            arrCol(5, 1) = "Active"
            DrawGrid(arrCol, cNseBseMapping)
            ' With a Nothing table the grid keeps only the header row left by DrawGrid.
            If Not dt Is Nothing Then
                With c1fgDisplayData
                    If Not dt Is Nothing Then


                        .ContextMenuStrip = cmnuClntDisplay
                        ' Painting is suspended during the bulk copy and turned back on once all
                        ' rows are written.
                        .Redraw = False
                        ' One header row plus one row per record; for example, 40 records give 41
                        ' grid rows, with record i written to grid row i + 1.
                        .Rows.Count = dt.Rows.Count + 1
                        For count = 0 To dt.Rows.Count - 1
                            ' The copy is by ordinal. A table with fewer columns throws inside the
                            ' loop; the exception is logged and the grid is left partly filled
                            ' with Redraw still off.
                            .Rows(count + 1).Item(0) = dt.Rows(count).Item(0)
                            .Rows(count + 1).Item(1) = dt.Rows(count).Item(1)
                            .Rows(count + 1).Item(2) = dt.Rows(count).Item(2)
                            .Rows(count + 1).Item(3) = dt.Rows(count).Item(3)
                            .Rows(count + 1).Item(4) = dt.Rows(count).Item(4)
                            .Rows(count + 1).Item(5) = dt.Rows(count).Item(5)
                        Next

                        .Redraw = True
                        ' Fits every column to its content, with 6 as the extra space added to
                        ' each width.
                        .AutoSizeCols(0, .Cols.Count - 1, 6)

                    End If

                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Three-column layout for the stored-procedure log. The columns are filled by position from
    ''' GetData's cStoredProcedureLog query: name, run time and remarks.
    ''' </summary>
    Private Function FillStoreProcedure(ByVal dt As DataTable) As Boolean

        Try
            Dim arrCol(2, 1) As Object

            arrCol(0, 0) = "Proc Name"
            arrCol(0, 1) = "Stored PROC Name"
            arrCol(1, 0) = "Process Runat"
            arrCol(1, 1) = "Process RunAt"
            arrCol(2, 0) = "Remarks"
            arrCol(2, 1) = "Remarks"

            DrawGrid(arrCol, cStoredProcedureLog)
            If Not dt Is Nothing Then
                With c1fgDisplayData
                    If Not dt Is Nothing Then

                        .ContextMenuStrip = cmnuClntDisplay
                        .Redraw = False
                        .Rows.Count = dt.Rows.Count + 1
                        For count = 0 To dt.Rows.Count - 1
                            .Rows(count + 1).Item(0) = dt.Rows(count).Item(0)
                            .Rows(count + 1).Item(1) = dt.Rows(count).Item(1)
                            .Rows(count + 1).Item(2) = dt.Rows(count).Item(2)

                        Next

                        .Redraw = True
                        ' Here the extra space added to each column width is 3.
                        .AutoSizeCols(0, .Cols.Count - 1, 3)

                    End If

                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Three-column layout for the key cScripISINMaster. It matches the ScripCode, ScripCodeNse and
    ''' SymbolSeries columns that GetData returns for that key.
    ''' </summary>
    Private Function FillISINMaster(ByVal dt As DataTable) As Boolean

        Try
            Dim arrCol(2, 1) As Object

            arrCol(0, 0) = "Scrip Code"
            arrCol(0, 1) = "Scrip Code"
            arrCol(1, 0) = "ScripCodeNSE"
            arrCol(1, 1) = "ScripCodeNSe"
            arrCol(2, 0) = "SymbolSeries"
            arrCol(2, 1) = "SymbolSeries"

            DrawGrid(arrCol, cScripISINMaster)
            If Not dt Is Nothing Then
                With c1fgDisplayData
                    If Not dt Is Nothing Then

                        .ContextMenuStrip = cmnuClntDisplay
                        .Redraw = False
                        .Rows.Count = dt.Rows.Count + 1
                        For count = 0 To dt.Rows.Count - 1
                            .Rows(count + 1).Item(0) = dt.Rows(count).Item(0)
                            .Rows(count + 1).Item(1) = dt.Rows(count).Item(1)
                            .Rows(count + 1).Item(2) = dt.Rows(count).Item(2)
                        Next

                        .Redraw = True
                        .AutoSizeCols(0, .Cols.Count - 1, 3)

                    End If

                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Five-column layout for the key cScripNotUpdated. The fourth and fifth columns take Series
    ''' and Expiry from GetData's query for that key.
    ''' </summary>
    Private Function FillScripMaster(ByVal dt As DataTable) As Boolean

        Try
            Dim arrCol(4, 1) As Object

            arrCol(0, 0) = "Scrip Code"
            arrCol(0, 1) = "Scrip Code"
            arrCol(1, 0) = "ScripCodeNSE"
            arrCol(1, 1) = "ScripCodeNSe"
            arrCol(2, 0) = "SymbolSeries"
            arrCol(2, 1) = "SymbolSeries"
            arrCol(3, 0) = "Series"
            arrCol(3, 1) = "Series"
            arrCol(4, 0) = "Expiry"
            arrCol(4, 1) = "Expiry"

            DrawGrid(arrCol, cScripNotUpdated)
            If Not dt Is Nothing Then
                With c1fgDisplayData
                    If Not dt Is Nothing Then

                        .ContextMenuStrip = cmnuClntDisplay
                        .Redraw = False
                        .Rows.Count = dt.Rows.Count + 1
                        For count = 0 To dt.Rows.Count - 1
                            .Rows(count + 1).Item(0) = dt.Rows(count).Item(0)
                            .Rows(count + 1).Item(1) = dt.Rows(count).Item(1)
                            .Rows(count + 1).Item(2) = dt.Rows(count).Item(2)
                            .Rows(count + 1).Item(3) = dt.Rows(count).Item(3)
                            .Rows(count + 1).Item(4) = dt.Rows(count).Item(4)
                        Next

                        .Redraw = True
                        .AutoSizeCols(0, .Cols.Count - 1, 6)

                    End If

                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Eight-column layout for the key cSPANData. Its columns line up one for one with the eight
    ''' span columns GetData selects.
    ''' </summary>
    Private Function FillSPAN(ByVal dt As DataTable) As Boolean

        Try
            Dim arrCol(7, 1) As Object

            arrCol(0, 0) = "Scrip Name"
            arrCol(0, 1) = "ScripName"
            arrCol(1, 0) = "LotSize"
            arrCol(1, 1) = "LotSize"
            arrCol(2, 0) = "ClosePrice"
            arrCol(2, 1) = "ClosePrice"
            arrCol(3, 0) = "NonSpreadMarginShare"
            arrCol(3, 1) = "NonSpreadMarginShare"
            arrCol(4, 0) = "NonSpreadMarginLot"
            arrCol(4, 1) = "NonSpreadMarginLot"
            arrCol(5, 0) = "NonSpreadPercentMargin"
            arrCol(5, 1) = "NonSpreadPercentMargin"
            arrCol(6, 0) = "ExpMargin"
            arrCol(6, 1) = "ExpMargin"
            arrCol(7, 0) = "Total"
            arrCol(7, 1) = "Total"

            DrawGrid(arrCol, cSPANData)
            If Not dt Is Nothing Then
                With c1fgDisplayData
                    If Not dt Is Nothing Then

                        .ContextMenuStrip = cmnuClntDisplay
                        .Redraw = False
                        .Rows.Count = dt.Rows.Count + 1
                        For count = 0 To dt.Rows.Count - 1
                            .Rows(count + 1).Item(0) = dt.Rows(count).Item(0)
                            .Rows(count + 1).Item(1) = dt.Rows(count).Item(1)
                            .Rows(count + 1).Item(2) = dt.Rows(count).Item(2)
                            .Rows(count + 1).Item(3) = dt.Rows(count).Item(3)
                            .Rows(count + 1).Item(4) = dt.Rows(count).Item(4)
                            .Rows(count + 1).Item(5) = dt.Rows(count).Item(5)
                            .Rows(count + 1).Item(6) = dt.Rows(count).Item(6)
                            .Rows(count + 1).Item(7) = dt.Rows(count).Item(7)
                        Next

                        .Redraw = True
                        .AutoSizeCols(0, .Cols.Count - 1, 8)

                    End If

                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    'Procedure to bind varmargin data
    Private Function FillVarMarginNse(ByVal dt As DataTable) As Boolean

        Try
            ' Eight columns for the key cVarMarginNse. The first column holds SecSymbol, which
            ' GetData selects under that name, while the grid column is named "Scrip Name".
            Dim arrCol(7, 1) As Object

            arrCol(0, 0) = "Scrip Name"
            arrCol(0, 1) = "ScripName"
            arrCol(1, 0) = "Series"
            arrCol(1, 1) = "Series"
            arrCol(2, 0) = "ISIN"
            arrCol(2, 1) = "ISIN"
            arrCol(3, 0) = "Secvar"
            arrCol(3, 1) = "Secvar"
            arrCol(4, 0) = "IndexVar"
            arrCol(4, 1) = "IndexVar"
            arrCol(5, 0) = "VarMargin"
            arrCol(5, 1) = "VarMargin"
            arrCol(6, 0) = "AdHocMargin"
            arrCol(6, 1) = "AdHocMargin"
            arrCol(7, 0) = "TotalVarMarginRate"
            arrCol(7, 1) = "TotalVarMarginRate"

            DrawGrid(arrCol, cVarMarginNse)
            If Not dt Is Nothing Then
                With c1fgDisplayData
                    If Not dt Is Nothing Then

                        .ContextMenuStrip = cmnuClntDisplay
                        .Redraw = False
                        .Rows.Count = dt.Rows.Count + 1
                        For count = 0 To dt.Rows.Count - 1
                            .Rows(count + 1).Item(0) = dt.Rows(count).Item(0)
                            .Rows(count + 1).Item(1) = dt.Rows(count).Item(1)
                            .Rows(count + 1).Item(2) = dt.Rows(count).Item(2)
                            .Rows(count + 1).Item(3) = dt.Rows(count).Item(3)
                            .Rows(count + 1).Item(4) = dt.Rows(count).Item(4)
                            .Rows(count + 1).Item(5) = dt.Rows(count).Item(5)
                            .Rows(count + 1).Item(6) = dt.Rows(count).Item(6)
                            .Rows(count + 1).Item(7) = dt.Rows(count).Item(7)
                        Next

                        .Redraw = True
                        .AutoSizeCols(0, .Cols.Count - 1, 8)

                    End If

                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Ten-column layout for the key cVarMarginBse. The last column, "Var+ELM", receives
    ''' LatestVaRELM, the tenth column of GetData's query.
    ''' </summary>
    Private Function FillVarMarginBse(ByVal dt As DataTable) As Boolean

        Try
            ' Bounds (9, 1) give ten columns with a name and a caption each.
            Dim arrCol(9, 1) As Object

            arrCol(0, 0) = "Scrip Code"
            arrCol(0, 1) = "Scrip Code"
            arrCol(1, 0) = "ScripName"
            arrCol(1, 1) = "Scrip Name"
            arrCol(2, 0) = "BOD"
            arrCol(2, 1) = "BOD"
            arrCol(3, 0) = "I"
            arrCol(3, 1) = "I"
            arrCol(4, 0) = "II"
            arrCol(4, 1) = "II"
            arrCol(5, 0) = "III"
            arrCol(5, 1) = "III"
            arrCol(6, 0) = "IV"
            arrCol(6, 1) = "IV"
            arrCol(7, 0) = "EOD"
            arrCol(7, 1) = "EOD"
            arrCol(8, 0) = "ELM"
            arrCol(8, 1) = "ELM"
            arrCol(9, 0) = "Var+ELM"
            arrCol(9, 1) = "Var+ELM"

            DrawGrid(arrCol, cVarMarginBse)
            If Not dt Is Nothing Then
                With c1fgDisplayData
                    If Not dt Is Nothing Then

                        .ContextMenuStrip = cmnuClntDisplay
                        .Redraw = False
                        .Rows.Count = dt.Rows.Count + 1
                        For count = 0 To dt.Rows.Count - 1
                            .Rows(count + 1).Item(0) = dt.Rows(count).Item(0)
                            .Rows(count + 1).Item(1) = dt.Rows(count).Item(1)
                            .Rows(count + 1).Item(2) = dt.Rows(count).Item(2)
                            .Rows(count + 1).Item(3) = dt.Rows(count).Item(3)
                            .Rows(count + 1).Item(4) = dt.Rows(count).Item(4)
                            .Rows(count + 1).Item(5) = dt.Rows(count).Item(5)
                            .Rows(count + 1).Item(6) = dt.Rows(count).Item(6)
                            .Rows(count + 1).Item(7) = dt.Rows(count).Item(7)
                            .Rows(count + 1).Item(8) = dt.Rows(count).Item(8)
                            .Rows(count + 1).Item(9) = dt.Rows(count).Item(9)
                        Next

                        .Redraw = True
                        .AutoSizeCols(0, .Cols.Count - 1, 8)

                    End If

                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' Single-column layout for the key cClient. A (0, 1) array makes DrawGrid create exactly one
    ''' column.
    ''' </summary>
    Private Function FillClient(ByVal dt As DataTable) As Boolean

        Try
            ' Upper bound 0 means one column entry, not zero.
            Dim arrCol(0, 1) As Object

            arrCol(0, 0) = "Client Code"
            arrCol(0, 1) = "Client Code"

            DrawGrid(arrCol, cClient)
            If Not dt Is Nothing Then
                With c1fgDisplayData
                    If Not dt Is Nothing Then

                        .ContextMenuStrip = cmnuClntDisplay
                        .Redraw = False
                        .Rows.Count = dt.Rows.Count + 1
                        For count = 0 To dt.Rows.Count - 1
                            .Rows(count + 1).Item(0) = dt.Rows(count).Item(0)

                        Next

                        .Redraw = True
                        .AutoSizeCols(0, .Cols.Count - 1, 1)

                    End If

                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Two-column layout for the key cDealerTerminal: TerminalID, then DealerID.
    ''' </summary>
    Private Function FillDealerData(ByVal dt As DataTable) As Boolean

        Try
            Dim arrCol(1, 1) As Object

            arrCol(0, 0) = "TerminalID"
            arrCol(0, 1) = "TerminalID"
            arrCol(1, 0) = "DealerID"
            arrCol(1, 1) = "DealerID"

            DrawGrid(arrCol, cDealerTerminal)
            If Not dt Is Nothing Then
                With c1fgDisplayData
                    If Not dt Is Nothing Then

                        .ContextMenuStrip = cmnuClntDisplay
                        .Redraw = False
                        .Rows.Count = dt.Rows.Count + 1
                        For count = 0 To dt.Rows.Count - 1
                            .Rows(count + 1).Item(0) = dt.Rows(count).Item(0)
                            .Rows(count + 1).Item(1) = dt.Rows(count).Item(1)
                        Next

                        .Redraw = True
                        .AutoSizeCols(0, .Cols.Count - 1, 1)

                    End If

                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    'Shifted to server
    Private Function DrawGrid(ByVal arrCol(,) As Object, _
ByVal sTableName As String) As Boolean

        ' Rebuilds the grid's shape from arrCol. The column count is the first dimension's upper
        ' bound plus one, and the rows are cut back to the single header row, which discards any
        ' earlier data. Each Fill function calls this first and then sets the row count itself. An
        ' exception is logged and returns False.
        Dim count As Short
        Try
            With c1fgDisplayData
                ' Example: arrCol(7, 1) has upper bound 7, so the grid gets 8 columns.
                .Cols.Count = arrCol.GetUpperBound(0) + 1
                .Rows.Count = 1
                .DrawMode = DrawModeEnum.OwnerDraw

                For count = 0 To arrCol.GetUpperBound(0)
                    ' Name is the key the grid uses to look a column up, and Caption is the text
                    ' shown in the header row.
                    .Cols(count).Name = arrCol(count, 0)
                    .Cols(count).Caption = arrCol(count, 1)
                Next


            End With
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try

    End Function

#End Region

#Region "Grid Control"
    ''' <summary>
    ''' Records which control the context menu was opened on, using SourceControl's Name. When
    ''' SourceControl is Nothing, the previous value is kept.
    ''' </summary>
    Private Sub cmnuClntDisplay_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmnuClntDisplay.Opening
        Try

            Dim conMenu As ContextMenuStrip
            conMenu = CType(sender, ContextMenuStrip)
            If Not IsNothing(conMenu.SourceControl) Then
                sCallerGridforMenu = conMenu.SourceControl.Name
            End If
        Catch ex As Exception
            sCallerGridforMenu = ""
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Maps a report key to a fixed query and returns its result. An unknown key returns Nothing
    ''' without touching the database, and so does any exception, which is logged.
    ''' </summary>
    Public Function GetData(ByVal sTableName As String) As DataTable
        Try
            Dim ado As New clsADO
            Dim strsql As String = ""
            Select Case sTableName
                Case cNseBseMapping
                    ' The six columns come back in the order FillScripNseBseMapping copies them by
                    ' position.
                    strsql = "SELECT ISIN,NSESymbol,Series,BSESymbol,ScripCode,Active" & _
                              " FROM ScripNseBseMapping WITH(NOLOCK)"
                Case cStoredProcedureLog
                    ' ORDER BY 2 sorts on ProcessRunat, so TOP 200 keeps the 200 latest runs,
                    ' newest first. The table is read from the DBLog database through a three-part
                    ' name.
                    strsql = "SELECT TOP 200 Proc_Name ProcessName,ProcessRunat, Remarks FROM DBLog..Log_StoredProcedure WITH(NOLOCK)" & _
                              " Order By 2 Desc "
                Case cScripISINMaster
                    ' Two sets from ClientPositionDaily are joined with UNION ALL. The first holds
                    ' rows whose ScripCode is absent from the mapping's ScripCode list; the second
                    ' holds rows whose ScripCodeNse is absent from its NSESymbol list. GROUP BY on
                    ' all three columns then folds duplicates, so a scrip caught by both tests
                    ' appears once.
                    strsql = " SELECT T.ScripCode,T.ScripCodeNse,T.SymbolSeries" & _
                             " FROM ( " & _
                             " SELECT distinct(ScripCode),ScripCodeNse,SymbolSeries" & _
                             " FROM ClientPositionDaily WITH(NOLOCK)" & _
                             " WHERE ScripCode NOT IN ( SELECT distinct ScripCode FROM ScripNseBseMapping WITH(NOLOCK) )" & _
                             " UNION ALL " & _
                             " SELECT distinct(ScripCode),ScripCodeNse,SymbolSeries" & _
                             " FROM ClientPositionDaily WITH(NOLOCK) " & _
                             " WHERE ScripCodeNSE NOT IN ( SELECT distinct NSESymbol FROM ScripNseBseMapping WITH(NOLOCK) ) " & _
                             " ) AS T " & _
                             " GROUP BY T.ScripCode,T.ScripCodeNse,T.SymbolSeries " & _
                             " ORDER BY 1 "
                Case cScripNotUpdated
                    ' Three checks are joined: Type A, B, TN or TB with a non-numeric ScripCodeNSE
                    ' missing from Scripmaster names with Exch 'N' and ExchType 'C'; Type A, B or
                    ' TB with a numeric ScripCode missing from Scripmaster codes with Exch 'B';
                    ' and Type F or TD whose SymbolSeries is missing from names with Exch 'N' and
                    ' ExchType 'D'. The final GROUP BY removes repeats across the checks.
                    strsql = "SELECT T.ScripCode ScripCode ,T.ScripCodeNse ScripCodeNSe,T.SymbolSeries SymbolSeries ,T.Series Series ,T.Expiry Expiry" & _
                     " FROM ( " & _
                     " SELECT Distinct ScripCode,ScripCodeNse,SymbolSeries,Series,Expiry" & _
                     " From ClientPositiondaily WITH(NOLOCK) " & _
                     " WHERE ScripCodeNSE NOT IN  (SELECT Distinct(Name) FROM Scripmaster WITH(NOLOCK) WHERE Exch='N' and ExchType IN ('C') ) " & _
                     " AND isNumeric(ScripCodeNSE)=0" & _
                     " AND Type IN ('A','B','TN','TB') " & _
                     " UNION ALL " & _
                     " SELECT Distinct ScripCode,ScripCodeNse,SymbolSeries,Series,Expiry" & _
                     " From ClientPositiondaily WITH(NOLOCK)  " & _
                     " WHERE ScripCode NOT IN  (SELECT Distinct(ScripCode) FROM Scripmaster WITH(NOLOCK) WHERE Exch='B' ) " & _
                     " AND isNumeric(ScripCode)=1" & _
                     " AND Type IN ('A','B','TB') " & _
                     " UNION ALL " & _
                     " SELECT Distinct ScripCode,ScripCodeNse,SymbolSeries,Series,Expiry" & _
                     " from ClientPositiondaily WITH(NOLOCK) " & _
                     " WHERE SymbolSeries NOT IN  " & _
                     " (SELECT Distinct(Name) FROM Scripmaster WITH(NOLOCK) WHERE Exch='N' and ExchType IN ('D') )" & _
                     " AND isNumeric(ScripCodeNSE)=0" & _
                     " AND Type IN ('F','TD') " & _
                     " ) AS T  " & _
                     " GROUP BY T.ScripCode,T.ScripCodeNse,T.SymbolSeries,T.Series,T.Expiry "

                Case cSPANData
                    ' ORDER BY 1 sorts the rows by ScripName.
                    strsql = " SELECT ScripName,LotSize,ClosePrice,NonSpreadMarginShare,NonSpreadMarginLot,NonSpreadPercentMargin,ExpMargin,Total FROM span WITH(NOLOCK) " & _
            " ORDER BY 1 "
                Case cClient
                    ' The NOT IN test compares ClientCode as stored. LTrim only shapes the
                    ' returned value, and Distinct applies to the trimmed result.
                    strsql = " SELECT Distinct LTrim(ClientCode) from ClientPositiondaily WITH (NOLOCK) WHERE ClientCode NOT IN " & _
                             " ( SELECT Distinct ClientCode FROM CustomerMaster WITH (NOLOCK)) Order By 1 "

                Case cHeirarchyMissing
                    ' Returns entities at depth 0 whose ParentId is an empty string.
                    strsql = " SELECT EntityId FROM EntityMaster WITH (NOLOCK) WHERE Depth=0 AND ParentId='' "

                Case cVarMarginNse
                    strsql = " SELECT SecSymbol, Series,ISIN, SecVar,IndexVar,VarMargin,AdhocMargin, TotalVarMarginRate FROM VarMargin WITH (NOLOCK)"


                Case cVarMarginBse
                    ' LIKE '5%' keeps only scrip codes that begin with the character 5.
                    strsql = " SELECT scrip_code,scripname,BOD,I,II,III,IV,EOD,ELM,LatestVaRELM FROM varMarginBse WITH(NOLOCK) WHERE Scrip_Code Like '5%'"
                Case cDealerTerminal
                    strsql = " SELECT TerminalID, DealerID FROM DealerTerminalIDMapping WITH(NOLOCK) "

                ' Reaching this branch means the function returns Nothing below without running a
                ' query.
                Case Else
                    strsql = ""
            End Select
            If strsql <> "" Then
                Return ado.GetDataTable(strsql, mdlCommon.g_sConnStr)
            End If
            Return Nothing
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Starts a new search from row 1, column 0, which skips the header row. On a match, Next is
    ''' enabled and Previous is disabled, because nothing lies before the first match.
    ''' </summary>
    Private Sub btnFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFind.Click
        Try
            sKeyword = xtbFind.Text
            ' More than one row means at least one data row exists below the header.
            If c1fgDisplayData.Rows.Count > 1 Then
                If Trim(sKeyword) <> "" Then
                    If SearchGrid(sKeyword, 1, 0) = False Then
                        MsgBox("Item Not Found", , "")
                    Else
                        btnNext.Enabled = True
                        btnPrevious.Enabled = False
                        btnNext.Focus()
                    End If
                Else
                    MsgBox("Input is Blank")
                End If
            Else
                MsgBox("There is no Row")
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Enables Previous before searching, since after any step forward there is at least one
    ''' earlier match to go back to.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            btnPrevious.Enabled = True
            SearchGridNext(sKeyword, iNRowIdex, iNColIdex)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Re-enables Next, then searches backward from the positions left by the last match.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            btnNext.Enabled = True
            SearchGridPrev(sKeyword, iPRowIdex, iPColIdex)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Scans the grid row by row from (iRowIndex, iColIndex). Only the first row starts at
    ''' iColIndex; later rows start at column 0. The first matching cell is selected, and the resume
    ''' positions for Next are stored.
    ''' </summary>
    Private Function SearchGrid(ByVal sKeyword As String, ByVal iRowIndex As Integer, ByVal iColIndex As Integer) As Boolean
        Dim iRow, iCol As Integer
        iCol = iColIndex
        Try
            For iRow = iRowIndex To c1fgDisplayData.Rows.Count - 1
                For iCol = iColIndex To c1fgDisplayData.Cols.Count - 1
                    ' A cell matches when its text contains the keyword as typed, in all upper
                    ' case or in all lower case. For example, "abc" finds "xABC" and "abc" but not
                    ' "Abc".
                    If CStr(c1fgDisplayData(iRow, iCol)).Contains(sKeyword) Or CStr(c1fgDisplayData(iRow, iCol)).Contains(sKeyword.ToUpper) Or CStr(c1fgDisplayData(iRow, iCol)).Contains(sKeyword.ToLower) Then
                        Dim oRange As CellRange = (c1fgDisplayData.GetCellRange(iRow, iCol))
                        c1fgDisplayData.Select(oRange)
                        ' Resuming one column to the right keeps Next from finding the same cell
                        ' again.
                        iNColIdex = iCol + 1
                        iNRowIdex = iRow
                        iPCol = iCol
                        iPRow = iRow
                        Return True
                    End If
                Next
                ' After the first row, every further row is scanned from column 0.
                iColIndex = 0
            Next

            Return False

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Continues the forward scan from the stored Next position. On a match it updates both the
    ''' Next and Previous positions and returns at once.
    ''' </summary>
    Private Sub SearchGridNext(ByVal sKeyword As String, ByVal iRowIndex As Integer, ByVal iColIndex As Integer)
        Dim flg_found As Boolean = False
        Dim iRow, iCol As Integer
        iCol = iColIndex
        Try
            For iRow = iRowIndex To c1fgDisplayData.Rows.Count - 1
                For iCol = iColIndex To c1fgDisplayData.Cols.Count - 1
                    If CStr(c1fgDisplayData(iRow, iCol)).Contains(sKeyword) Or CStr(c1fgDisplayData(iRow, iCol)).Contains(sKeyword.ToUpper) Or CStr(c1fgDisplayData(iRow, iCol)).Contains(sKeyword.ToLower) Then
                        Dim oRange As CellRange = (c1fgDisplayData.GetCellRange(iRow, iCol))
                        c1fgDisplayData.Select(oRange)
                        ' Same resume rule as in SearchGrid: the next search starts just right of
                        ' this match.
                        iNColIdex = iCol + 1
                        iNRowIdex = iRow
                        ' When the match is in column 0, the previous-search column wraps to the
                        ' last column, so the backward search starts on the row above.
                        If iCol > 0 Then
                            iPColIdex = iCol - 1
                        Else
                            iPColIdex = c1fgDisplayData.Cols.Count - 1
                        End If
                        ' The backward search begins on this row unless the column wrapped, as
                        ' described above.
                        iPRowIdex = iRow
                        flg_found = True
                        Exit Sub
                    End If
                Next
                iColIndex = 0
            Next

            ' Reached only when no match remains, because a match leaves the Sub early. Next stays
            ' disabled until Previous or a new Find enables it again.
            If flg_found = False Then
                btnNext.Enabled = False
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Scans backward, moving right to left within each row and upward to row 1, so the header is
    ''' never searched. Example with four columns: a match at (5, 0) leaves iPColIdex = 3 and
    ''' iPRowIdex = 5. Because 3 is the last column, the row drops to 4, and the scan starts at (4,
    ''' 3).
    ''' </summary>
    Private Sub SearchGridPrev(ByVal sKeyword As String, ByVal iRowIndex As Integer, ByVal iColIndex As Integer)
        Dim IRow, iCol As Integer
        Dim flg_found As Boolean = False
        iCol = iColIndex
        iPreR = iRowIndex
        ' A start column below the last column is used as given. The last column marks a wrap from
        ' column 0, so the row is moved up one while the column stays at the last column.
        If iColIndex < c1fgDisplayData.Cols.Count - 1 Then
            iPreC = iColIndex + 1
        Else
            iPreC = 0
            iRowIndex = iRowIndex - 1
        End If
        Try
            For IRow = iRowIndex To 1 Step -1
                For iCol = iColIndex To 0 Step -1

                    If CStr(c1fgDisplayData(IRow, iCol)).Contains(sKeyword) Or CStr(c1fgDisplayData(IRow, iCol)).Contains(sKeyword.ToUpper) Or CStr(c1fgDisplayData(IRow, iCol)).Contains(sKeyword.ToLower) Then
                        Dim oRange As CellRange = (c1fgDisplayData.GetCellRange(IRow, iCol))
                        c1fgDisplayData.Select(oRange)
                        ' A match in column 0 wraps the next backward start to the last column, as
                        ' in SearchGridNext.
                        If iCol > 0 Then
                            iPColIdex = iCol - 1
                        Else
                            iPColIdex = c1fgDisplayData.Cols.Count - 1
                        End If
                        If IRow > 0 Then
                            iPRowIdex = IRow
                        End If
                        ' After stepping back, Next resumes just right of this match.
                        iNColIdex = iCol + 1
                        iNRowIdex = IRow
                        flg_found = True
                        Exit Sub
                    End If
                Next
                ' Each row above is scanned from its last column leftward.
                iColIndex = c1fgDisplayData.Cols.Count - 1
            Next

            ' No earlier match was found: Previous is turned off and focus moves to Next.
            If Not flg_found Then
                btnPrevious.Enabled = False
                btnNext.Focus()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the find panel with prompt text already in the box. That text is an ordinary value, so
    ''' pressing Find without replacing it searches for the prompt itself.
    ''' </summary>
    Private Sub mnuFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFind.Click
        Try
            pnlFind.Visible = True
            pnlFind.Enabled = True
            xtbFind.Text = "Enter Any Input"
            xtbFind.Focus()
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Hides the panel and disables both step buttons. The stored positions are kept, but the
    ''' buttons stay off until a successful Find enables Next again.
    ''' </summary>
    Private Sub btnHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHide.Click
        Try
            btnNext.Enabled = False
            btnPrevious.Enabled = False
            pnlFind.Visible = False
            pnlFind.Enabled = False
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region

#Region "Function to fill data in grid from the table passed "
    ''' <summary>
    ''' The order matters: CreateGridFromTable first sets the columns and cuts the grid to its
    ''' header, and FillGridfromTable then writes the rows. Filling first would be wiped by the
    ''' header reset. With a Nothing table the first step throws and is logged, leaving the old
    ''' columns in place.
    ''' </summary>
    Private Sub FillDatafromTable(ByVal dt2Fill As DataTable)
        Try
            CreateGridFromTable(dt2Fill)
            FillGridfromTable(dt2Fill)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies every cell by column index, with grid row = table row + 1, and then makes the grid
    ''' read-only. The read-only setting applies even when the table is Nothing.
    ''' </summary>
    Private Sub FillGridfromTable(ByVal dt2Fill As DataTable)

        Dim iCount, iCol As Integer
        Try
            If Not dt2Fill Is Nothing Then
                With c1fgDisplayData
                    If Not dt2Fill Is Nothing Then

                        .ContextMenuStrip = cmnuClntDisplay
                        .Redraw = False

                        ' For example, 25 records give 26 rows, because row 0 is the header.
                        .Rows.Count = dt2Fill.Rows.Count + 1

                        For iCount = 0 To dt2Fill.Rows.Count - 1
                            For iCol = 0 To dt2Fill.Columns.Count - 1
                                .Rows(iCount + 1).Item(iCol) = dt2Fill.Rows(iCount).Item(iCol)
                            Next
                        Next

                        .Redraw = True
                        ' Fits every column to its content, adding 8 as extra space to each width.
                        .AutoSizeCols(0, c1fgDisplayData.Cols.Count - 1, 8)

                    End If

                End With
            End If
            c1fgDisplayData.AllowEditing = False
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one grid column per DataColumn and uses the column name as both Name and Caption, so
    ''' the header shows the procedure's own column names. It also cuts the grid back to the header
    ''' row.
    ''' </summary>
    Private Sub CreateGridFromTable(ByVal dt2Fill As DataTable)
        Dim iCount As Integer
        Try
            With c1fgDisplayData
                .Cols.Count = dt2Fill.Columns.Count
                .Rows.Count = 1
                .DrawMode = DrawModeEnum.OwnerDraw

                For iCount = 0 To dt2Fill.Columns.Count - 1
                    .Cols(iCount).Name = dt2Fill.Columns(iCount).ColumnName
                    .Cols(iCount).Caption = dt2Fill.Columns(iCount).ColumnName
                Next

            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the grid to its header, then re-reads the selected DISPLAYDATA row by srno. It shows
    ''' that row's DisplayTitle in the label and runs the parameterless stored procedure named in
    ''' DISPLAYPROCNAME. The result is both displayed and kept in dtFile for the text export. With
    ''' an empty procedure name, the grid keeps its old columns but no data rows, and dtFile is left
    ''' unchanged.
    ''' </summary>
    Private Sub btnShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShow.Click
        Try
            Cursor = Cursors.WaitCursor
            '' For Display Purpose.
            Dim dt As New DataTable
            Dim dt2 As DataTable

            c1fgDisplayData.Rows.Count = 1
            Dim ado As New clsADO
            Dim dtDisplayData As New DataTable
            Dim _srno As Integer = 0
            ' The pair's value is converted to an Integer, so srno is appended to the SQL as a
            ' number.
            _srno = CType(cmbSelect.SelectedItem, clsValDescPair).Value
            Dim strsql As String = "SELECT * FROM DISPLAYDATA with(nolock) where isActive = 1 and srno=" & _srno

            dtDisplayData = ado.GetDataTable(strsql, mdlCommon.g_sConnStr)

            ' Only Nothing is checked here. If the row has no match, for example because it was
            ' deactivated after the form loaded, Rows(0) throws; the exception is logged, and the
            ' Catch restores the cursor.
            If Not IsNothing(dtDisplayData) Then

                l_DisplayData.DisplayTitle = dtDisplayData.Rows(0).Item("DisplayTitle").ToString
                l_DisplayData.DisplayProcName = dtDisplayData.Rows(0).Item("DISPLAYPROCNAME").ToString
                lblDetails.Text = l_DisplayData.DisplayTitle

                If l_DisplayData.DisplayProcName <> "" Then
                    ' The procedure name is set on this clsADO instance first. GetDataTableFromSP
                    ' takes only the connection string, so it runs the command built here.
                    ado.BuildNewSQLCommand(l_DisplayData.DisplayProcName)
                    dt2 = ado.GetDataTableFromSP(mdlCommon.g_sConnStr)
                    FillDatafromTable(dt2)
                    ' dtFile is replaced only when a procedure actually ran.
                    dtFile = dt2
                End If

            End If
            Cursor = Cursors.Default
        Catch ex As Exception
            ErrorLog(ex)
            ' Restores the cursor on the error path too, so a failed Show does not leave the wait
            ' cursor showing.
            Cursor = Cursors.Default
        End Try
        Exit Sub
    End Sub

#End Region

End Class
