Imports System.Runtime.InteropServices
Imports ClassLibrary.mdlCommon

''' <summary>
''' ICEX client position packets.
''' </summary>
Public Module mdlStructICEX
    ''' <summary>
    ''' One ICEX position row.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stICEXClPosnData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _ScripName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _SymbolSeries() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Private _Exchange() As Byte
        Public BOD As Integer
        Public Rate As Single
        Public BuyQty As Long
        Public BuyAvgRate As Single
        Public SellQty As Long
        Public SellAvgRate As Single
        Public LastRate As Single
        Public BODValue As Single
        Public BuyValue As Single
        Public SellValue As Single
        Public NetValue As Single
        Public LiqValue As Single
        Public M2M As Single
        Public BkdM2M As Single
        Public SPANMgn As Single
        Public Expiry As Long
        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(ByVal value As String)
                _ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public Property SymbolSeries() As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(ByVal value As String)
                _SymbolSeries = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange)
            End Get
            Set(ByVal value As String)
                _Exchange = System.Text.Encoding.ASCII.GetBytes(value.PadRight(6).Remove(5))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Up to 150 rows per packet; Pktcount counts down to 0 on the last.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stICEXClientPositionDataResponse
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=150)> Public stClPosnData() As stICEXClPosnData
        Public Pktcount As Integer
    End Structure
End Module
