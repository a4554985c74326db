' Two of the server's designer files (frmDisplayData, frmCorporateActionNew) set xtb.Appearance
' from System.Windows.Forms.TextBoxAppearance.Normal, a name that WinForms does not have. It is
' the regular appearance, eAppearance.Regular.
Namespace Global.System.Windows.Forms
    Public Enum TextBoxAppearance
        Normal = xtb.xtb.eAppearance.Regular
    End Enum
End Namespace
