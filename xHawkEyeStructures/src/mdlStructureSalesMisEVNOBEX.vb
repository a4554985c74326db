Imports System.Runtime.InteropServices
Imports ClassLibrary.mdlCommon

''' <summary>
''' Sales MIS request.
''' </summary>
Public Module mdlStructureSalesMisEVNOBEX
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure DataReqStructNew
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
        Public Filter As Integer
        Public Today As Integer
        Public iVal2 As Integer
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
    ''' A statement sent to the server to run.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stQuerySolutionNew
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8000)> Private _Sql() As Byte
        Public Property Sql() As String
            Get
                Return Byte2String(_Sql)
            End Get
            Set(ByVal value As String)
                _Sql = System.Text.Encoding.ASCII.GetBytes(value.PadRight(8001).Remove(8000))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' One row of a sales MIS dashboard report; each report fills only the fields it names.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stCDBDataNew
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Segment() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _scripName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _scripcode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _Group() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SpersonName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _DealerName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _Status() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _CallTime() As Byte
        Public TotalClients As Long
        Public TradedClients As Long
        Public ClientTrades As Long
        Public Qty As Long
        Public Intraday As Double
        Public Delivery As Double
        Public funds As Single
        Public Margin As Single
        Public Rate As Single
        Public Value As Single
        Public LTP As Single
        Public EntityPrice As Single
        Public StopLoss As Single
        Public Target As Single
        Public AvgAum As Single
        Public AvgRevPerClient As Integer
        Public ActLevPer As Single
        Public AUMPERCLIENT As Single
        Public ARPC As Single
        Public TgtBrok As Double
        Public ActBrok As Double
        Public BROKDEV As Single
        Public TgtAqs As Long
        Public ActAqs As Long
        Public ACTDEV As Single
        Public Property Segment() As String
            Get
                Return Byte2String(_Segment)
            End Get
            Set(ByVal value As String)
                _Segment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property scripName() As String
            Get
                Return Byte2String(_scripName)
            End Get
            Set(ByVal value As String)
                _scripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property scripcode() As String
            Get
                Return Byte2String(_scripcode)
            End Get
            Set(ByVal value As String)
                _scripcode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Group() As String
            Get
                Return Byte2String(_Group)
            End Get
            Set(ByVal value As String)
                _Group = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property SpersonName() As String
            Get
                Return Byte2String(_SpersonName)
            End Get
            Set(ByVal value As String)
                _SpersonName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property DealerName() As String
            Get
                Return Byte2String(_DealerName)
            End Get
            Set(ByVal value As String)
                _DealerName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property Status() As String
            Get
                Return Byte2String(_Status)
            End Get
            Set(ByVal value As String)
                _Status = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property CallTime() As String
            Get
                Return Byte2String(_CallTime)
            End Get
            Set(ByVal value As String)
                _CallTime = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Up to 100 rows per packet; Pktcount counts down to 0 on the last.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stCDBDataResponseNew
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public stRespData() As stCDBDataNew
        Public Pktcount As Integer
    End Structure

    ''' <summary>
    ''' One commentary entry, or one web link (LinkName, with the address in Comment).
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stCommentaryDataNew
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=200)> Private _Comment() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _EnteredBy() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _EnteredAt() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _LinkName() As Byte
        Public Property Comment() As String
            Get
                Return Byte2String(_Comment)
            End Get
            Set(ByVal value As String)
                _Comment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(201).Remove(200))
            End Set
        End Property
        Public Property EnteredBy() As String
            Get
                Return Byte2String(_EnteredBy)
            End Get
            Set(ByVal value As String)
                _EnteredBy = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property EnteredAt() As String
            Get
                Return Byte2String(_EnteredAt)
            End Get
            Set(ByVal value As String)
                _EnteredAt = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public Property LinkName() As String
            Get
                Return Byte2String(_LinkName)
            End Get
            Set(ByVal value As String)
                _LinkName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Up to 80 entries per packet; Pktcount counts down to 0 on the last.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stCommentaryNew
        Public Const cNoOfRecs As Short = 80
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public stRespData() As stCommentaryDataNew
        Public Pktcount As Integer
    End Structure
End Module
