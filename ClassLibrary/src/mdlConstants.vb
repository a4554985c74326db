''' <summary>
''' Widths of the fixed-length text fields in the wire structures.
''' </summary>
Public Module mdlConstants
    Public Const SizeConst4 As Integer = 4
    Public Const SizeConst5 As Integer = 5
    Public Const SizeConst6 As Integer = 6
    Public Const SizeConst7 As Integer = 7
    Public Const SizeConst10 As Integer = 10
    Public Const SizeConst11 As Integer = 11
    Public Const SizeConst20 As Integer = 20
    Public Const SizeConst21 As Integer = 21
    Public Const SizeConst30 As Integer = 30
    Public Const SizeConst31 As Integer = 31
    Public Const SizeConst50 As Integer = 50
    Public Const SizeConst51 As Integer = 51
    Public Const SizeConst100 As Integer = 100
    Public Const SizeConst101 As Integer = 101
End Module
