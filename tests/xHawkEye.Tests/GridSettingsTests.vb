' Tests of GridSettings: a form's and a grid's saved layout, and the grid settings dialog. The settings file is
' Settings\<user>.set under Application.StartupPath; each test uses its own user and removes its file.
Imports System.Drawing
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports GridSettings

<Collection("GridSettings")>
Public Class GridSettingsTests

    Private Class TestScreen
        Public frm As Form
        Public grd As C1FlexGrid
        Public oGrid As clsGridSettings
        Public bLoaded As Boolean

        ' As the product's screens do it: the form's and the grid's settings are handed the form in its constructor.
        Public Sub New(ByVal sUser As String)
            frm = New Form With {.Name = "frmLayoutTest", .StartPosition = FormStartPosition.Manual, .Location = New Point(10, 10), .Size = New Size(300, 200)}
            grd = New C1FlexGrid With {.Name = "c1fgTest", .Dock = DockStyle.Fill}
            frm.Controls.Add(grd)
            Dim oForm As New clsFormSettings
            oForm.ParentForm = frm
            oForm.FormName = frm.Name
            oForm.UserId = sUser
            oForm.WindowState = FormWindowState.Normal
            oGrid = New clsGridSettings
            oGrid.ParentForm = frm
            oGrid.GridName = "TestGrid"
            oGrid.Grid = grd
            oGrid.UserId = sUser
            oGrid.CloseOnEscapeKey = True
            AddHandler oGrid.AfterFormLoad, Sub() bLoaded = True
        End Sub
    End Class

    Private Shared Function SettingsFile(ByVal sUser As String) As String
        Return Path.Combine(Application.StartupPath, "Settings", sUser & ".set")
    End Function

    <Fact>
    Public Sub FormAndGridLayoutAreRestoredOnTheNextLoad()
        Dim sUser As String = "gs" & Guid.NewGuid.ToString("N")
        Try
            Dim s1 As New TestScreen(sUser)
            s1.frm.Show()
            Application.DoEvents()
            Assert.True(s1.bLoaded)
            s1.frm.Location = New Point(120, 80)
            s1.frm.Size = New Size(520, 360)
            s1.grd.Cols(2).Width = 133
            s1.grd.Styles.Fixed.BackColor = Color.Teal
            s1.frm.Close()
            Assert.True(File.Exists(SettingsFile(sUser)))

            Dim s2 As New TestScreen(sUser)
            s2.frm.Show()
            Application.DoEvents()
            Try
                Assert.True(s2.bLoaded)
                Assert.Equal(New Point(120, 80), s2.frm.Location)
                Assert.Equal(New Size(520, 360), s2.frm.Size)
                Assert.Equal(133, s2.grd.Cols(2).Width)
                Assert.Equal(Color.Teal.ToArgb, s2.grd.Styles.Fixed.BackColor.ToArgb)
            Finally
                s2.frm.Close()
            End Try
        Finally
            If File.Exists(SettingsFile(sUser)) Then File.Delete(SettingsFile(sUser))
        End Try
    End Sub

    <Fact>
    Public Sub SettingsDialogChangesTheGridColoursAndTheyAreKept()
        Dim sUser As String = "gs" & Guid.NewGuid.ToString("N")
        Try
            Dim s1 As New TestScreen(sUser)
            s1.frm.Show()
            Application.DoEvents()
            Dim bSeen As Boolean = False
            ' The dialog is modal: a timer answers it. The colour picker is modal too and can't be answered here, so the
            ' body swatch is set as the picker would set it; turning on row lines is the edit that enables Apply.
            Dim tmr As New Timer With {.Interval = 100}
            AddHandler tmr.Tick, Sub()
                                     For Each f As Form In Application.OpenForms
                                         If TypeOf f Is frmGridSettings Then
                                             tmr.Stop()
                                             bSeen = True
                                             CType(f.Controls.Find("txtBodyBackColor", True)(0), TextBox).BackColor = Color.Navy
                                             Dim chk As CheckBox = CType(f.Controls.Find("chkRowLines", True)(0), CheckBox)
                                             chk.Checked = Not chk.Checked
                                             CType(f.Controls.Find("btnOk", True)(0), Button).PerformClick()
                                             Exit For
                                         End If
                                     Next
                                 End Sub
            tmr.Start()
            Dim mnu As ToolStripItem = s1.grd.ContextMenuStrip.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = "Grid Settings")
            mnu.PerformClick()
            tmr.Stop()
            Assert.True(bSeen)
            Assert.Equal(Color.Navy.ToArgb, s1.grd.Styles.Normal.BackColor.ToArgb)
            s1.frm.Close()

            Dim s2 As New TestScreen(sUser)
            s2.frm.Show()
            Application.DoEvents()
            Try
                Assert.Equal(Color.Navy.ToArgb, s2.grd.Styles.Normal.BackColor.ToArgb)
            Finally
                s2.frm.Close()
            End Try
        Finally
            If File.Exists(SettingsFile(sUser)) Then File.Delete(SettingsFile(sUser))
        End Try
    End Sub
End Class
