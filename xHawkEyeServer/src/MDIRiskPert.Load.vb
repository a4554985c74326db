' Part of the main MDI form: it exposes two settable values backed by fields, runs the startup
' steps when the form loads, and opens the morning-process child window from the File menu. Errors
' in the load handler and the menu handler go to ErrorLog instead of being raised.
Imports System.Data.OleDb
Imports System.Convert
Imports System.Math
Imports C1.Win.C1FlexGrid
Imports xHawkEyeServer.clsPosCalc
Imports ClientServer.mdlAutoMorningProcess
Imports ClientServer.xHawkEyeDataSet
Imports C1.C1Zip
Imports xHawkEyeDataLayer.FOEXPOSURE_TYPE
Imports ClassLibrary
Partial Public Class MDIRiskPert
    Inherits System.Windows.Forms.Form
    Public WithEvents g_ofrmMaalPhodoNormal As xMaalPhodo.frmMaalPhodoNormal
    Public WithEvents g_ofrmChgSym As frmChgSym
    Public Property ShowAlter2User() As Boolean
        Set(ByVal value As Boolean)
            m_bShowAlter2User = value
        End Set
        Get
            Return m_bShowAlter2User
        End Get
    End Property
    Public Property [Date]() As Date
        Set(ByVal value As Date)
            m_Date = value
        End Set
        Get
            Return m_Date
        End Get
    End Property
    Private Sub MDIRiskPert_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Text = gblVar.AppName & ". Ver:" & Application.ProductVersion
            AssignMenuTags()
            LoadServer()
            runtimerforsatelfno()
            ' These menus are enabled only after every earlier step returns; if one throws, the
            ' Catch skips them and they keep their designer state.
            mnuHelp_ServerMenus.Enabled = True
            mnuFile_ReloadMemory.Enabled = True
            mnuHelp_ReadSpanMemory.Enabled = True

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub mnuFileMornProc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_MornProc.Click
        Try
            Dim moForm As New frmMornProc("MorningProcess")
            moForm.Text = " Morning Process "
            ' Disabling the item before showing the window stops further clicks from opening a
            ' second morning-process window while it stays disabled.
            mnuFile_MornProc.Enabled = False
            ' Setting MdiParent before Show makes the window open inside this form.
            moForm.MdiParent = Me
            moForm.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class
