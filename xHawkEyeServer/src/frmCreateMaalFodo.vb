' Collects settings for creating a MaalFodo file and passes them to creation routines, with the
' layout chosen by gblVar.ClientType. For clients other than MIRETOR, pnlCALLEREN takes a
' percentage, a creator and a trade time, and the click routes these by the trade-time value. For
' MIRETOR, pnlElmeVex gathers a type, a percent range and a segment into a stElmeVexMaalPhodo for
' CreateMaalFodoValtavo. On load the combos are filled from the two value/description arrays, and
' the handlers read each selected clsValDescPair's Value back.
Imports ClassLibrary
Imports xHawkEyeServer.mdlCommon
Imports xHawkEyeServer.mdlMaalPhodo
Public Class frmCreateMaalFodo

    ''' <summary>
    ''' The second column is the value the handlers read back: 0, 1 and 5 pick the normal, intraday
    ''' and five-day paths. For the MIRETOR setup, 6 and 7 are cast to eCustomerType as the segment.
    ''' </summary>
    Dim arrTradeTime(,) As Object = New Object(,) {{"Normal", 0}, {"Intraday", 1}, {"Fiveday", 5}, {"NEAT", 6}, {"BSE", 7}}


    ''' <summary>
    ''' Value 0 or 1 is cast to eMaalPhodoType on the click; cmbNbType_SelectedIndexChanged enables
    ''' the percent range only for 0.
    ''' </summary>
    Dim arrMaalFodoType(,) As Object = New Object(,) {{"Normal", 0}, {"T-30", 1}}


    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub btnMaalFodo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMaalFodo.Click
        Try
            If gblVar.ClientType <> "MIRETOR" Then
                Dim bstTradeTime As Integer
                ' Only an empty box is rejected; the text goes to the creation routines unparsed.
                If xtbPercent.Text = "" Then
                    MsgBox("Enter Some Percentage")
                    Exit Sub
                End If
                ' With no trade time selected, SelectedItem is Nothing, so reading Value throws
                ' and the catch shows the error message.
                bstTradeTime = CInt(CType(cmbTradeTime.SelectedItem, ClassLibrary.clsValDescPair).Value)

                If (bstTradeTime = 0) Then
                    pgb.Visible = True
                ElseIf (bstTradeTime = 1) Then
                    ' The same bstTradeTime that chose this branch is passed on, so the routine
                    ' receives 1 here and 5 below.
                    CreateMaalFodoIntra(xtbPercent.Text, xtbMaalPhodoCreatedby.Text, bstTradeTime)
                    pgb.Visible = True
                ElseIf (bstTradeTime = 5) Then
                    CreateMaalFodo5Day(xtbPercent.Text, xtbMaalPhodoCreatedby.Text, bstTradeTime)
                    pgb.Visible = True
                End If
            Else
                Dim stElmevex As New stElmeVexMaalPhodo
                ' cmbNbType and cmbSegment have no default selection, so nothing chosen throws
                ' here or below and lands in the catch.
                stElmevex.MaalPhodoType = CType(CType(cmbNbType.SelectedItem, ClassLibrary.clsValDescPair).Value, eMaalPhodoType)

                ' A blank box leaves that field at its default in stElmevex.
                If xtbPercFrom.Text <> "" Then
                    ' Non-numeric text makes CSng throw, which also ends in the catch's message.
                    stElmevex.PercFrom = CSng(xtbPercFrom.Text)
                End If
                If xtbPercTo.Text <> "" Then
                    stElmevex.Percto = CSng(xtbPercTo.Text)
                End If
                ' The segment values 6 and 7 are converted to Integer first, then cast to
                ' eCustomerType.
                stElmevex.Segment = CType(CInt(CType(cmbSegment.SelectedItem, ClassLibrary.clsValDescPair).Value), eCustomerType)

                CreateMaalFodoValtavo(stElmevex)
            End If

        Catch ex As Exception
            MsgBox(" Unable to Process Square Off File request")
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmCreateMaalFodo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' Both menu entries are enabled again as the form closes, whatever path the user took.
            g_oMDIRiskPert.mnuMaalPhodo_EvlaLia.Enabled = True
            g_oMDIRiskPert.mnuMaalPhodo_CreateMaalFodoFile.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmCreateMaalFodo_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            ' Disposing after close releases the form's controls, so a later use needs a new
            ' instance.
            Me.Dispose()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub frmCreateMaalFodo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try


            pnlElmeVex.Visible = gblVar.ClientType = "MIRETOR"
            pnlCALLEREN.Visible = Not (gblVar.ClientType = "MIRETOR")


            ' The designer places pnlElmeVex at Top 77, below the 73-pixel client height, so
            ' whichever panel is shown is moved up to 10 to be visible.
            If pnlCALLEREN.Visible Then
                pnlCALLEREN.Top = 10
            End If

            If pnlElmeVex.Visible Then
                pnlElmeVex.Top = 10
            End If

            If gblVar.ClientType = "MIRETOR" Then
                If cmbNbType.Visible Then
                    ' Both rows of arrMaalFodoType are added, so the type combo offers Normal (0)
                    ' and T-30 (1).
                    For indCounter As Integer = 0 To arrMaalFodoType.GetUpperBound(0)
                        cmbNbType.Items.Add(New ClassLibrary.clsValDescPair(arrMaalFodoType(indCounter, 1), CStr(arrMaalFodoType(indCounter, 0)).Trim))
                    Next
                End If
                If cmbSegment.Visible Then
                    ' Starting at row 3 skips the trade-time rows, so the segment combo offers
                    ' only NEAT (6) and BSE (7).
                    For indCounter As Integer = 3 To arrTradeTime.GetUpperBound(0)
                        cmbSegment.Items.Add(New ClassLibrary.clsValDescPair(arrTradeTime(indCounter, 1), CStr(arrTradeTime(indCounter, 0)).Trim))
                    Next
                End If
            Else
                If cmbTradeTime.Visible Then
                    ' Rows 0 to 2 give Normal, Intraday and Fiveday; the segment rows are kept out
                    ' of this combo.
                    For indCounter As Integer = 0 To 2
                        cmbTradeTime.Items.Add(New ClassLibrary.clsValDescPair(arrTradeTime(indCounter, 1), CStr(arrTradeTime(indCounter, 0)).Trim))
                    Next
                End If
            End If



        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub cmbNbType_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbNbType.SelectedIndexChanged
        Try

            ' Choosing T-30 (value 1) disables both boxes and sets each to "0", so the click sends
            ' PercFrom 0 and Percto 0; choosing Normal enables them, sets PercFrom to 100 and
            ' leaves PercTo's text as it was.
            xtbPercFrom.Enabled = CInt(CType(cmbNbType.SelectedItem, ClassLibrary.clsValDescPair).Value) = 0
            xtbPercTo.Enabled = xtbPercFrom.Enabled

            If xtbPercFrom.Enabled Then
                xtbPercFrom.Text = CStr(100)
            Else
                xtbPercFrom.Text = "0"
            End If
            If Not xtbPercTo.Enabled Then
                xtbPercTo.Text = "0"
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
