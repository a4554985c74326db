' Builds a bulk portfolio text file with one row for every client, from a segment, scrip, expiry,
' call/put, strike, side and rate chosen on the form. The combo boxes cascade. Load fills the
' segments, and the segment fills the scrips (for CASH the BSE/NSE choice can replace them). The
' scrip fills the expiries and the default lot, and for OPTIONS the call/put choice fills the
' strikes. The form-level fields ScripName and BuySell carry picks from those handlers into Save,
' so scrip and side must be chosen before saving. Save checks the input, derives the quantity and
' codes, runs one SQL batch whose branch matches the segment, and writes the rows as comma- or
' pipe-separated text.
Imports ClassLibrary
Imports ClassLibrary.mdlCommon
Imports System.IO
Public Class frmBulkPortfolioFile

    ''' <summary>
    ''' Writer used by Save to put the generated text into the output file.
    ''' </summary>
    Dim objFileIO As New ClassLibrary.clsFileIO
    ''' <summary>
    ''' Description of the picked scrip, set by the scrip handler and pasted into Save's SQL.
    ''' Clearing the scrip list does not reset it.
    ''' </summary>
    Dim ScripName As String
    ''' <summary>
    ''' Description of the picked expiry. Inside Save the local Integer named expiry shadows this
    ''' field, because VB names ignore case, so Save reads the combo's Value instead.
    ''' </summary>
    Dim Expiry As String
    ''' <summary>
    ''' 0 until a side is picked, then 1 for Buy and 2 for anything else. Save puts it straight into
    ''' the SQL text.
    ''' </summary>
    Dim BuySell As Integer = 0
    ''' <summary>
    ''' Enables the menu entry for this form again when it closes, so the form can be opened from
    ''' the menu once more.
    ''' </summary>
    Private Sub frmBulkPortfolioFile_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Try
                g_oMDIRiskPert.mnuFile_BulkPortfolioFile.Enabled = True
            Catch ex As Exception
                ErrorLog(ex)
            End Try
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the segments allowed for the current client type. The CALL/PUT and BSE/NSE lists are
    ''' filled only when at least one segment comes back, so an empty result leaves all three combos
    ''' empty.
    ''' </summary>
    Private Sub frmBulkPortfolioFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim p_oFuncRes As New ClassLibrary.mdlStructure.FuncResponse
            Dim p_dtGetSegment As New DataTable
            Dim p_iRowIndex As Integer
            Dim Value As String = gblVar.ClientType
            Dim oData As New clsADO

            With oData
                .BuildNewSQLCommand("Proc_GetSeg")
                ' The parameter is trimmed, but the SWA test below compares the untrimmed value.
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientType", Value.Trim, ParameterDirection.Input)
                p_dtGetSegment = .GetDataTableFromSP(g_sConnStr)
            End With
            If Not p_dtGetSegment.Rows.Count = 0 Then
                For p_iRowIndex = 0 To p_dtGetSegment.Rows.Count - 1
                    cmbSegment.Items.Add(New ClassLibrary.clsValDescPair(p_dtGetSegment.Rows(p_iRowIndex).Item("Seg").ToString, p_dtGetSegment.Rows(p_iRowIndex).Item("Seg").ToString))
                Next
                cmbCallPut.Items.Add("CALL")
                cmbCallPut.Items.Add("PUT")
                cmbSegType.Items.Add("BSE")
                cmbSegType.Items.Add("NSE")

            End If
            ' For SWA clients the lot label reads Multiplier. The segment handler keeps this label
            ' for every segment except CASH.
            If Value = "SWA" Then
                lblMktLot.Text = "Multiplier"
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the expiry list for the picked scrip and segment, and puts the scrip's market lot in
    ''' txtQty as the default multiplier for Save.
    ''' </summary>
    Private Sub cmbScripNames_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbScripNames.SelectedIndexChanged
        Try
            'this function call when the Click on the scripnames the bind the value on the expirydate
            Dim p_oFuncRes As New ClassLibrary.mdlStructure.FuncResponse
            Dim p_dtExpiry As New DataTable
            Dim p_iRowIndex As Integer
            ScripName = DirectCast(cmbScripNames.SelectedItem, ClassLibrary.clsValDescPair).Description
            Dim data As String = ""

            ' Throws when no segment is selected. The Catch logs it and the expiries stay cleared
            ' from the segment change.
            data = cmbSegment.SelectedItem.ToString

            'this function call for the to get the expiry date for the scrip 

            Dim oData As New clsADO
            With oData
                .BuildNewSQLCommand("Proc_ADM_GetExpiry")
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@Name", ScripName.Trim, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", data.Trim, ParameterDirection.Input)

                p_dtExpiry = .GetDataTableFromSP(g_sConnStr)


            End With
            ' Cleared before refilling, so expiries of an earlier scrip do not pile up.
            cmbExpiry.Items.Clear()
            If Not IsNothing(p_dtExpiry) Then
                For p_iRowIndex = 0 To p_dtExpiry.Rows.Count - 1
                    ' Value holds ExpiryInN, which Save and the strike lookup convert with CInt.
                    ' Description holds the readable expiry text.
                    cmbExpiry.Items.Add(New ClassLibrary.clsValDescPair(p_dtExpiry.Rows(p_iRowIndex).Item("ExpiryInN").ToString, p_dtExpiry.Rows(p_iRowIndex).Item("expiry").ToString))
                Next
            End If

            Dim objclsADO As New clsADO
            Dim p_dtMktLot As New DataTable
            Dim iRowCount As Integer = 0
            Dim Mktlot As Integer
            With objclsADO

                .BuildNewSQLCommand("PROC_GetMktLot")
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", ScripName.Trim, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", data.Trim, ParameterDirection.Input)
                p_dtMktLot = .GetDataTableFromSP(g_sConnStr)
                If Not IsNothing(p_dtMktLot) Then
                    ' Only the first row is read. An empty table throws here and the Catch logs
                    ' it, so txtQty keeps its previous value.
                    Mktlot = CInt(p_dtMktLot.Rows(0).Item("mktlot"))
                End If

                ' For CASH the quantity is typed into txtMktLot (labelled Qty), so txtQty is
                ' blanked. Otherwise it holds the lot that Save multiplies by txtMktLot, for
                ' example lot 50 and 2 typed gives 100.
                If cmbSegment.SelectedItem.ToString = "CASH" Then
                    txtQty.Text = ""
                Else
                    txtQty.Text = CStr(Mktlot)
                End If
            End With

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the description only. Save and the strike lookup read the numeric Value from the combo
    ''' itself.
    ''' </summary>
    Private Sub cmbExpiry_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbExpiry.SelectedIndexChanged
        Try
            Expiry = DirectCast(cmbExpiry.SelectedItem, ClassLibrary.clsValDescPair).Description


        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Checks the inputs, derives the expiry number, option code, quantity and exchange code, and
    ''' runs one SQL batch. The rows returned become the file's contents. Any exception, such as a
    ''' missing selection cast to a type, ends the handler through the Catch, so no file is written
    ''' and no success message appears.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim objclsADO As clsADO
        Try
            ' For CASH only the scrip, the side and the rate (a plain positive number) are checked;
            ' its quantity and BSE/NSE choice are read further down without checks.
            If cmbSegment.SelectedItem.ToString <> "CASH" Then
                Dim rate As Double = 0
                ' Call/put and strike are not checked here. For OPTIONS a missing choice throws
                ' later and is only logged.
                If cmbSegment.Text = "" Or cmbScripNames.Text = "" Or cmbExpiry.Text = "" Or cmbBuySell.Text = "" Then
                    MsgBox("Select Proper Value...!!!", MsgBoxStyle.Information)
                    Exit Sub
                ElseIf Conv2Dbl(txtRate.Text) <= 0 Or txtRate.Text = "." Or txtRate.Text = "" Then
                    MsgBox("Enter Proper Rate...!!!", MsgBoxStyle.Information)
                    txtRate.Text = ""
                    txtRate.Focus()
                    Exit Sub
                ElseIf txtMktLot.Text = "" Or Conv2Dbl(txtMktLot.Text) <= 0 Or txtMktLot.Text = "." Then
                    MsgBox("Enter Proper Qty...!!!", MsgBoxStyle.Information)
                    txtMktLot.Text = ""
                    txtMktLot.Focus()
                    Exit Sub
                End If
            Else
                Dim rate As Double = 0
                If cmbScripNames.Text = "" Or cmbBuySell.Text = "" Then
                    MsgBox("Select Proper Value...!!!", MsgBoxStyle.Information)
                    Exit Sub
                ElseIf Not Double.TryParse(txtRate.Text, System.Globalization.NumberStyles.AllowDecimalPoint, System.Globalization.CultureInfo.InvariantCulture, rate) OrElse rate <= 0 Then
                    MsgBox("Enter Proper Rate...!!!", MsgBoxStyle.Information)
                    txtRate.Text = ""
                    txtRate.Focus()
                    Exit Sub
                End If
            End If


            objclsADO = New clsADO
            ' The name adds the current time as yyyyMMddHHmmss, so saves made in different seconds
            ' get different files.
            Dim filePath As String = System.Windows.Forms.Application.StartupPath + "\Output Files\BulkPortFolio" + Now.ToString("yyyyMMddHHmmss") + ".txt"
            Dim expiry As Integer = 0
            Dim lot As Integer = 0
            Dim Segment As String = ""
            Dim callput As String = ""
            Dim iStrikeRate As Double = 0
            Dim instrumentName As String = ""
            Dim gstr As String

            Segment = cmbSegment.SelectedItem.ToString()
            If Segment <> "CASH" Then
                ' CASH has no expiry and passes 0. The other segments need an expiry selected or
                ' the cast throws.
                expiry = CInt(DirectCast(cmbExpiry.SelectedItem, clsValDescPair).Value)
            Else
                expiry = 0
            End If


            If Segment = "OPTIONS" Then
                callput = cmbCallPut.SelectedItem.ToString
                ' CALL becomes CE. Any other text, including an empty selection, becomes PE.
                If callput = "CALL" Then
                    callput = "CE"
                Else
                    callput = "PE"
                End If
                ' The strike is parsed from the combo text with CDbl, which uses the current
                ' culture.
                iStrikeRate = CDbl(cmbStrikePrice.SelectedItem.ToString)
            Else
                callput = ""

            End If
            Dim dtRefNO As New System.Data.DataTable
            Dim rateType As String = ""
            If cmbSegment.SelectedItem.ToString = "CASH" Then
                ' For CASH the typed quantity is used as is. BSE maps to B and anything else to N.
                ' With no exchange picked, the ToString call throws.
                lot = CInt(txtMktLot.Text)
                If cmbSegType.SelectedItem.ToString = "BSE" Then
                    rateType = "B"
                Else
                    rateType = "N"
                End If

            Else
                ' MCX uses the typed value alone. FUTURES and OPTIONS multiply it by the lot in
                ' txtQty, for example 3 × 75 = 225.
                If cmbSegment.SelectedItem.ToString = "MCX" Then
                    lot = CInt(txtMktLot.Text)
                Else
                    lot = (CInt(txtMktLot.Text) * CInt(txtQty.Text))

                End If


            End If
            ' Single quotes are doubled because these values are pasted inside quoted SQL
            ' literals.
            Dim sqlScripName As String = ScripName.Replace("'", "''")
            Dim sqlSegment As String = Segment.Replace("'", "''")
            If Segment = "FUTURES" Then
                Dim dtInstrument As New DataTable
                ' For FUTURES the instrument comes from the first matching scrip row with an empty
                ' CPTYPE, and for OPTIONS from one with a non-empty CPTYPE. No match throws at
                ' Rows(0) and aborts the save.
                Dim strInstrument As String = "Select InstrumentName from Scripmaster where CPTYPE='' AND name ='" & sqlScripName & "'"
                With objclsADO
                    dtInstrument = .GetDataTable(strInstrument, g_sConnStr)
                    instrumentName = dtInstrument.Rows(0).Item("InstrumentName").ToString
                End With
            ElseIf Segment = "OPTIONS" Then
                Dim dtInstrument As New DataTable
                Dim strInstrument As String = "Select InstrumentName from Scripmaster where CPTYPE<>'' AND name ='" & sqlScripName & "'"
                With objclsADO
                    dtInstrument = .GetDataTable(strInstrument, g_sConnStr)
                    instrumentName = dtInstrument.Rows(0).Item("InstrumentName").ToString
                End With

            Else
                instrumentName = ""
            End If

            ' One T-SQL batch holds all four segment branches, and SQL Server runs only the IF
            ' whose literal matches the segment. Each branch selects one row per client in
            ' MyClients, numbered in descending ClientCode order where Row_Number is used. The
            ' column layout differs per branch because each segment has its own file layout.
            Dim filterstr1 As String = ""
            filterstr1 = "BEGIN" & Environment.NewLine
            ' SQL Server ignores trailing spaces when comparing strings, so the extra space before
            ' the closing quote still matches. The combo's upper-case FUTURES matches 'Futures'
            ' only under a case-insensitive collation, and the same holds for the other branches.
            filterstr1 += "IF  '" & sqlSegment & " ' ='Futures' " & Environment.NewLine
            filterstr1 += "BEGIN " & Environment.NewLine
            filterstr1 += "SELECT Row_Number() OVER ( Order by ClientCode Desc ) AS Refno,'O','U',1,0," & BuySell & ", " & Environment.NewLine
            ' NIFTY gets FUTIDX and any other scrip FUTSTK. dbo.ntod turns the expiry number into
            ' a date, and style 106 gives "dd mon yyyy", which has its spaces removed.
            filterstr1 += "  (CASE WHEN '" & sqlScripName.Trim & "'='NIFTY' THEN 'FUTIDX' ELSE 'FUTSTK' END)," & Environment.NewLine
            filterstr1 += "  '" & sqlScripName.Trim & "' ,Replace(convert(varchar,dbo.ntod('" & expiry & "'),106),' ',''),'','',1,'','',''," & Environment.NewLine
            filterstr1 += "  '" & txtRate.Text.ToString & "','','" & lot & "' ,'','',2,ClientCode,'','',1,'HO' " & Environment.NewLine
            filterstr1 += "  FROM MyClients WITH(NOLOCK) " & Environment.NewLine
            filterstr1 += "END " & Environment.NewLine
            filterstr1 += "IF '" & sqlSegment & "' ='Cash' " & Environment.NewLine
            filterstr1 += "BEGIN " & Environment.NewLine
            ' NSE cash rows are numbered and carry EQ with the rate as typed. The disclosed
            ' quantity is ceiling(lot × 0.1), so a lot of 25 gives 3.
            filterstr1 += " IF '" & rateType & "' ='N' " & Environment.NewLine
            filterstr1 += "  BEGIN " & Environment.NewLine
            filterstr1 += " SELECT Row_Number() OVER (ORDER BY ClientCode DESC) AS Refno,1,'" & BuySell & "','" & sqlScripName.Trim & "' ,'EQ', " & Environment.NewLine
            filterstr1 += "    1,'','','','" & txtRate.Text.ToString & "','','" & lot & "',ceiling(" & lot & " *0.1),'',2,ClientCode,'','',1,'HO' " & Environment.NewLine
            filterstr1 += "    FROM MyClients WITH(NOLOCK) " & Environment.NewLine
            filterstr1 += "  END " & Environment.NewLine
            filterstr1 += "  ELSE " & Environment.NewLine
            filterstr1 += "  BEGIN " & Environment.NewLine
            ' BSE cash rows map side 1 to B and any other value, including 0, to S. The rate is
            ' unquoted and multiplied by 100, so 12.5 becomes 1250.
            filterstr1 += "    SELECT (CASE WHEN '" & BuySell & "' =1 THEN 'B' ELSE 'S' END),'" & lot & "'  ,ceiling(" & lot & " * 0.1),'" & sqlScripName.Trim & "' ," & txtRate.Text.ToString & " *100,ClientCode, " & Environment.NewLine
            filterstr1 += "   'EOSESS','CLIENT','L',1,'','HO' " & Environment.NewLine
            filterstr1 += "    FROM MyClients WITH(NOLOCK) " & Environment.NewLine
            filterstr1 += "  END " & Environment.NewLine
            filterstr1 += "END " & Environment.NewLine
            filterstr1 += "IF '" & sqlSegment & " ' ='Options' " & Environment.NewLine
            filterstr1 += "BEGIN  " & Environment.NewLine
            filterstr1 += " SELECT Row_Number() OVER ( Order by ClientCode Desc ) AS Refno,'O','U',1,0,'" & BuySell & "', " & Environment.NewLine
            ' Options rows use OPTIDX for NIFTY and OPTSTK otherwise, and add the strike and the
            ' CE/PE code from above.
            filterstr1 += " (CASE WHEN '" & sqlScripName.Trim & "' ='NIFTY' THEN 'OPTIDX' ELSE 'OPTSTK' END),'" & sqlScripName.Trim & "' , " & Environment.NewLine
            filterstr1 += " REPLACE(convert(varchar,DBO.NTOD(" & expiry & "),106),' ',''),'" & iStrikeRate & "' ,'" & callput & "' ,1,'','','', " & Environment.NewLine
            filterstr1 += " " & txtRate.Text.ToString & ",''," & lot & ",'','',2,ClientCode,'','',2,'HO' " & Environment.NewLine
            filterstr1 += " FROM MyClients WITH(NOLOCK) " & Environment.NewLine
            filterstr1 += "END " & Environment.NewLine
            filterstr1 += "IF '" & sqlSegment & "' ='MCX' " & Environment.NewLine
            filterstr1 += "BEGIN  " & Environment.NewLine
            filterstr1 += " SELECT Row_Number() OVER ( Order by ClientCode Desc ) AS Refno,'O','U',1,0," & BuySell & ", " & Environment.NewLine
            ' MCX rows always carry FUTCOM and take the expiry the same way as futures.
            filterstr1 += " 'FUTCOM','" & sqlScripName.Trim & "' ,REPLACE(convert(varchar,DBO.NTOD(" & expiry & "),106),' ',''),'','',1,'','','', " & Environment.NewLine
            filterstr1 += " '" & txtRate.Text.ToString & "' ,''," & lot & ",'','',2,ClientCode,2,'','HO'  " & Environment.NewLine
            filterstr1 += " FROM MyClients WITH(NOLOCK) " & Environment.NewLine
            filterstr1 += "END" & Environment.NewLine
            filterstr1 += "END"

            ' Returns whichever branch's per-client rows ran.
            dtRefNO = objclsADO.GetDataTable(filterstr1, g_sConnStr)


            ' Only BSE cash is written pipe-separated. Every other segment and exchange goes
            ' through GenerateCSV.
            If cmbSegment.SelectedItem.ToString <> "CASH" Then
                gstr = GenerateCSV(dtRefNO, False, False)
            Else
                If cmbSegType.SelectedItem.ToString = "BSE" Then
                    gstr = GeneratePipeSep(dtRefNO, False, False)
                Else
                    gstr = GenerateCSV(dtRefNO, False, False)
                End If

            End If


            ' The success message is reached only after the file write returns without throwing.
            objFileIO.WriteToFile(filePath, gstr, True)
            MsgBox("File Created for Bulk Portfolio Successfully !!!", MsgBoxStyle.Information)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' An empty selection throws on ToString. The Catch logs it and BuySell keeps its last value.
    ''' </summary>
    Private Sub cmbBuySell_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBuySell.SelectedIndexChanged
        Try
            If cmbBuySell.SelectedItem.ToString = "Buy" Then
                BuySell = 1
            Else
                BuySell = 2
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resets every list that depends on the segment, sets which controls apply to it, and reloads
    ''' the scrips for the new segment.
    ''' </summary>
    Private Sub cmbSegment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSegment.SelectedIndexChanged
        Try
            cmbScripNames.Items.Clear()
            cmbExpiry.Items.Clear()
            cmbStrikePrice.Items.Clear()
            cmbCallPut.SelectedIndex = -1
            cmbSegType.SelectedIndex = -1
            cmbSegType.Enabled = False
            Dim data As String = ""

            data = cmbSegment.SelectedItem.ToString

            ' Everything is enabled first and then narrowed. CASH turns off expiry, call/put and
            ' strike and turns on BSE/NSE, while FUTURES and MCX turn off only call/put and
            ' strike.
            cmbExpiry.Enabled = True
            cmbCallPut.Enabled = True
            cmbStrikePrice.Enabled = True

            If cmbSegment.SelectedItem.ToString = "CASH" Then
                cmbExpiry.Enabled = False
                cmbCallPut.Enabled = False
                cmbStrikePrice.Enabled = False
                cmbSegType.Enabled = True
                lblMktLot.Text = "Qty"
            Else
                ' SWA clients keep the Multiplier label set at load.
                If gblVar.ClientType <> "SWA" Then
                    lblMktLot.Text = "Mkt Lot"
                End If

            End If

            If cmbSegment.SelectedItem.ToString = "FUTURES" Then
                cmbCallPut.Enabled = False
                cmbStrikePrice.Enabled = False
            End If
            If cmbSegment.SelectedItem.ToString = "MCX" Then
                cmbCallPut.Enabled = False
                cmbStrikePrice.Enabled = False
            End If
            Dim p_oFuncRes As New ClassLibrary.mdlStructure.FuncResponse
            Dim p_dtScrip As New DataTable
            Dim p_iRowIndex As Integer
            Dim oData As New clsADO
            With oData
                .BuildNewSQLCommand("Proc_GetScrip")
                ' For CASH this loads the segment's list. Choosing BSE later replaces it with the
                ' BSE-specific list.
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", data.Trim, ParameterDirection.Input)
                p_dtScrip = .GetDataTableFromSP(g_sConnStr)
            End With
            If Not IsNothing(p_dtScrip) Then
                For p_iRowIndex = 0 To p_dtScrip.Rows.Count - 1
                    cmbScripNames.Items.Add(New ClassLibrary.clsValDescPair(p_dtScrip.Rows(p_iRowIndex).Item("Name").ToString, p_dtScrip.Rows(p_iRowIndex).Item("Name").ToString))
                Next
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only for OPTIONS. It lists strikes for the scrip, expiry and CE/PE side, so the expiry
    ''' must be picked before call/put or the cast throws and the error is only logged.
    ''' </summary>
    Private Sub cmbCallPut_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCallPut.SelectedIndexChanged
        Try
            If cmbSegment.SelectedItem.ToString = "OPTIONS" Then
                Dim expiry As Integer = 0
                Dim p_sCallType As String
                p_sCallType = cmbCallPut.SelectedItem.ToString
                expiry = CInt(DirectCast(cmbExpiry.SelectedItem, clsValDescPair).Value)
                ' This local shadows the ScripName field and is taken from the combo's text rather
                ' than the stored description.
                Dim ScripName As String = cmbScripNames.SelectedItem.ToString
                cmbStrikePrice.Items.Clear()

                If p_sCallType = "CALL" Then
                    p_sCallType = "CE"
                Else
                    p_sCallType = "PE"

                End If

                Dim p_oFuncRes As New ClassLibrary.mdlStructure.FuncResponse
                Dim p_dtStrike As New DataTable
                Dim p_iRowIndex As Integer
                Dim oData As New clsADO
                With oData
                    .BuildNewSQLCommand("Proc_GetStrikeRate")
                    .AddParameterToSQLCommand(SqlDbType.VarChar, "@CPType", p_sCallType.Trim, ParameterDirection.Input)
                    ' Sent as an Int because the combo Value is the numeric ExpiryInN.
                    .AddParameterToSQLCommand(SqlDbType.Int, "@Expiry", expiry, ParameterDirection.Input)
                    .AddParameterToSQLCommand(SqlDbType.VarChar, "@ScripName", ScripName, ParameterDirection.Input)

                    p_dtStrike = .GetDataTableFromSP(g_sConnStr)
                End With
                If Not IsNothing(p_dtStrike) Then
                    For p_iRowIndex = 0 To p_dtStrike.Rows.Count - 1
                        cmbStrikePrice.Items.Add(New ClassLibrary.clsValDescPair(p_dtStrike.Rows(p_iRowIndex).Item("StrikeRate").ToString, p_dtStrike.Rows(p_iRowIndex).Item("StrikeRate").ToString))
                    Next
                End If

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' BSE replaces the scrip list with the BSE-only procedure, which takes no parameters. NSE, or
    ''' any other choice, reloads the list for the current segment.
    ''' </summary>
    Private Sub cmbSegType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSegType.SelectedIndexChanged
        Try
            If cmbSegType.SelectedItem.ToString = "BSE" Then
                cmbScripNames.Items.Clear()
                Dim p_oFuncRes As New ClassLibrary.mdlStructure.FuncResponse
                Dim p_dtScrip As New DataTable
                Dim p_iRowIndex As Integer
                Dim oData As New clsADO
                With oData
                    .BuildNewSQLCommand("Proc_GetScripBSE")
                    p_dtScrip = .GetDataTableFromSP(g_sConnStr)
                End With
                If Not IsNothing(p_dtScrip) Then
                    For p_iRowIndex = 0 To p_dtScrip.Rows.Count - 1
                        cmbScripNames.Items.Add(New ClassLibrary.clsValDescPair(p_dtScrip.Rows(p_iRowIndex).Item("Name").ToString, p_dtScrip.Rows(p_iRowIndex).Item("Name").ToString))
                    Next
                End If
            Else
                cmbScripNames.Items.Clear()
                Dim data As String = ""

                data = cmbSegment.SelectedItem.ToString


                Dim p_oFuncRes As New ClassLibrary.mdlStructure.FuncResponse
                Dim p_dtScrip As New DataTable
                Dim p_iRowIndex As Integer
                Dim oData As New clsADO
                With oData
                    .BuildNewSQLCommand("Proc_GetScrip")
                    .AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", data.Trim, ParameterDirection.Input)
                    p_dtScrip = .GetDataTableFromSP(g_sConnStr)
                End With
                If Not IsNothing(p_dtScrip) Then
                    For p_iRowIndex = 0 To p_dtScrip.Rows.Count - 1
                        cmbScripNames.Items.Add(New ClassLibrary.clsValDescPair(p_dtScrip.Rows(p_iRowIndex).Item("Name").ToString, p_dtScrip.Rows(p_iRowIndex).Item("Name").ToString))
                    Next
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
