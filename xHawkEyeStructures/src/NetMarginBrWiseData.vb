Partial Public Module mdlStructures
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Charset:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=2)> _
    Partial Public Structure NetMarginBrWiseData
        ''' <summary>
        ''' Fields sit in declaration order under the sequential layout with Pack 2, so moving,
        ''' inserting or retyping one shifts every later offset; twenty 8-byte Long fields give 160
        ''' bytes with no padding.
        ''' </summary>
        Public LedgerBal As Long
        Public FNOPosition As Long
        Public FNOMTM As Long
        Public ShortMTM As Long
        Public ShortSell As Long
        Public GrossMargin As Long
        Public ACat As Long
        Public ACatAH As Long
        Public NetMargin As Long
        Public ZCat As Long
        Public VCat As Long
        Public ChequesRecd As Long
        Public Released As Long
        Public DPCallerenA As Long
        Public DPCallerenZ As Long
        Public DPGlobeA As Long
        Public DPGlobeZ As Long
        Public LiqValue As Long
        Public CURRPosition As Long
        ''' <summary>
        ''' This last field occupies bytes 152 to 159, so fields added after it leave all earlier
        ''' offsets unchanged.
        ''' </summary>
        Public CURRMTM As Long
    End Structure
End Module
