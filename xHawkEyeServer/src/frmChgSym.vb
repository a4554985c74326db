' Renames a symbol through the stored procedure Proc_ChgSymb, limited to the segments checked in a
' combo box. Load fills that combo with all segments. The click handler packs the checked items
' into a bit mask with GetSegPerm and Convert2UInt16, then sends it with the old and new symbol
' and shows the procedure's message. Closing re-enables a menu item on the parent window. Errors
' are logged, and the click handler also shows a generic message.
Imports ClassLibrary
Imports System.Data
Imports xHawkEyeStructures
Imports System.Data.SqlClient

Public Class frmChgSym

    Private m_ConnStr As String
    Property ConnStr() As String
        Get
            Return m_ConnStr
        End Get
        Set(ByVal value As String)
            m_ConnStr = value
        End Set
    End Property

    Private Sub btnChgSym_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChgSym.Click
        Try
            Dim objADO As clsADO = New clsADO, ldtblSymbolList As DataTable
            With objADO
                .BuildNewSQLCommand("Proc_ChgSymb")

                ' Item index i maps to bit i, so the mask depends on the order in which items were
                ' added at load.
                Dim Seg As UInt16 = GetSegPerm(ccbSeg)

                .AddParameterToSQLCommand(SqlDbType.VarChar, "@OldSym", xtbOldSymbol.Text, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.VarChar, "@NewSym", xtbNewSymbol.Text, ParameterDirection.Input)
                .AddParameterToSQLCommand(SqlDbType.Int, "@Seg", Seg, ParameterDirection.Input)
                ' Only the Msg column of the first row is read, and a null or empty table is
                ' reported as an error.
                ldtblSymbolList = .GetDataTableFromSP(m_ConnStr)
                Dim lstrItmDesc As String
                If Not IsNothing(ldtblSymbolList) AndAlso ldtblSymbolList.Rows.Count > 0 Then

                    lstrItmDesc = ldtblSymbolList.Rows(0)("Msg").ToString
                    lblMsg.Text = lstrItmDesc
                Else
                    lblMsg.Text = "Error updating Symbol"
                End If
            End With

        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            lblMsg.Text = "Error updating Symbol"
        End Try
    End Sub

    Private Sub frmChgSym_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            g_oMDIRiskPert.mnuTools_UpdSym.Enabled = True
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Sub

    Private Sub frmChgSym_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ccbSeg.Items.AddRange(xHawkEyeStructures.Custom.GetAllSegments())
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Sub

    Private Function GetSegPerm(ByVal ccb As CheckComboBoxTest.CheckedComboBox) As UInt16
        Try
            Dim Seg As UInt16
            For i As Integer = 0 To ccb.Items.Count - 1 Step 1
                ' For example, checking items 0 and 2 gives 1 Or 4 = 5.
                Seg = Convert2UInt16(Seg, CInt(System.Math.Pow(2, i)), ccb.GetItemChecked(i))
            Next
            Return Seg
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Function

    ''' <summary>
    ''' Past bit 15, CUShort overflows; the exception is logged and the function returns 0.
    ''' </summary>
    Function Convert2UInt16(ByVal OrigValue As UInt16, ByVal BitPosn As Int32, ByVal value As Boolean) As UInt16
        Try
            If value = True Then
                Convert2UInt16 = CUShort(OrigValue Or BitPosn)
            Else
                ' The two XORs cancel each other, so an unchecked item returns OrigValue as it is.
                Convert2UInt16 = CUShort(OrigValue Xor BitPosn Xor BitPosn)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function
End Class
