Imports System.Runtime.InteropServices
Imports ClassLibrary.mdlCommon

''' <summary>
''' Brokerage grid request and its answer.
''' </summary>
Public Module mdlStructureSalesMis
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure BrokGridDataReq
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _UserID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _Lineage() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Exch() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _Designation() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _StrValue1() As Byte
        Public iFrom As Integer
        Public iTo As Integer
        Public Eth As Integer
        Public iReport As Integer
        Public ScripPerc As Integer
        Public Property UserID() As String
            Get
                Return Byte2String(_UserID)
            End Get
            Set(ByVal value As String)
                _UserID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Lineage() As String
            Get
                Return Byte2String(_Lineage)
            End Get
            Set(ByVal value As String)
                _Lineage = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Public Property Exch() As String
            Get
                Return Byte2String(_Exch)
            End Get
            Set(ByVal value As String)
                _Exch = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property Designation() As String
            Get
                Return Byte2String(_Designation)
            End Get
            Set(ByVal value As String)
                _Designation = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property StrValue1() As String
            Get
                Return Byte2String(_StrValue1)
            End Get
            Set(ByVal value As String)
                _StrValue1 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Turnover of one entity, in paise.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure GridData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _EntityID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _EntityName() As Byte
        Public TOVer As Long
        Public Brokerage As Double
        Public ActLevPer As Single
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _Designation() As Byte
        Public Property EntityID() As String
            Get
                Return Byte2String(_EntityID)
            End Get
            Set(ByVal value As String)
                _EntityID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property EntityName() As String
            Get
                Return Byte2String(_EntityName)
            End Get
            Set(ByVal value As String)
                _EntityName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property Designation() As String
            Get
                Return Byte2String(_Designation)
            End Get
            Set(ByVal value As String)
                _Designation = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Up to 100 entities per packet; PktCount counts down to 0 on the last.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure BrokGridData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Public Data() As GridData
        Public PktCount As Integer
    End Structure

    ''' <summary>
    ''' One exchange (or segment) name.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure GetExchData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Exchange() As Byte
        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange)
            End Get
            Set(ByVal value As String)
                _Exchange = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Up to 10 exchange names per packet; PktCount counts down to 0 on the last.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure GetExchange
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public stGetExchData() As GetExchData
        Public PktCount As Integer
    End Structure
End Module
