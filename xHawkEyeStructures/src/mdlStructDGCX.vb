Imports System.Runtime.InteropServices

''' <summary>
''' DGCX client position packets; the rows are the commodity rows of MCX (stMCXClPosnData).
''' </summary>
Public Module mdlStructDGCX

    ''' <summary>
    ''' Same layout as stMCXClientPosnResponse: ClientCode and Category, 100 rows, then BranchCode,
    ''' LedgerBal and Pktcount.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stDGCXClientPosnResponse
        Public Const cNoOfRecs As Int16 = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Private _Category As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stDGCXBaseData() As stMCXClPosnData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Dim _BranchCode As Byte()
        Dim LedgerBal As Int64
        Dim Pktcount As Int32
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property Category() As String
            Get
                Return Byte2String(_Category)
            End Get
            Set(value As String)
                _Category = System.Text.Encoding.ASCII.GetBytes((value.PadRight(5).Remove(4)))
            End Set
        End Property
    End Structure

End Module
