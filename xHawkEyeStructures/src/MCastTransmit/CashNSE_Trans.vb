' Declares the fixed binary layouts of multicast market messages so the interop marshaller can
' convert them to and from raw byte buffers. Most record types open with a ClientServer.MSG_HEADER
' laid inline, followed by rate, quantity, time and open-interest fields; CashNSE_Lite and
' CashNSE_XLite carry no header. Pack:=2 keeps fields on at most a 2-byte boundary, so field order
' and widths fix the offsets exactly, and reordering or retyping a field moves every field after
' it. Composite types embed these records either side by side or as fixed-length inline arrays.
Imports System.Runtime.InteropServices
Imports ClientServer


Namespace MCastTransmit
Public Module CashNSE_Trans

    ''' <summary>
    ''' Text broadcast message whose text lives in a fixed 239-byte buffer reached through the
    ''' BroadcastMessage property.
    ''' </summary>
    Public Structure CashNSE_GenMsg
        <MarshalAs(UnmanagedType.Struct)>
        Dim MSG_HEADER As ClientServer.MSG_HEADER
        Dim BroadcastMessageLength As Int16
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=239)>
        Dim pBroadcastMessage As Byte()
        Public Property BroadcastMessage() As String
            Get
                ' Converts the buffer back with Byte2String and trims the padding spaces that the
                ' setter added.
                Return Trim(Byte2String(pBroadcastMessage))
            End Get
            Set(ByVal value As String)
                ' Forces exactly 239 characters to match SizeConst: a 5-character value is padded
                ' to 240 and cut back to 239, and a 300-character value keeps only its first 239.
                ' ASCII encoding turns each character into one byte, with non-ASCII characters
                ' becoming '?', so the array stays 239 bytes long.
                value = value.PadRight(240).Remove(239)
                pBroadcastMessage = System.Text.Encoding.ASCII.GetBytes(value)
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' Touchline quote with signed rates and unsigned quantities and time; every field after the
    ''' header is 4 bytes, so their offsets follow the header in steps of 4.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure BseTouchline
        <MarshalAs(UnmanagedType.Struct)>
        Dim MSG_HEADER As ClientServer.MSG_HEADER
        Dim Token As Int32
        Dim LastRate As Int32
        Dim Time As UInt32
        Dim BidRate As Int32
        Dim BidQty As UInt32
        Dim OffRate As Int32
        Dim OffQty As UInt32
        Dim TotalQty As UInt32
        Dim LastQty As UInt32
    End Structure
    ''' <summary>
    ''' Full market-watch record: sixteen unsigned 32-bit fields followed by three signed
    ''' open-interest fields, 76 bytes after the header.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure CashNSE_Full_Record
        <MarshalAs(UnmanagedType.Struct)>
        Dim MSG_HEADER As ClientServer.MSG_HEADER
        Dim Token As UInt32
        Dim LastRate As UInt32
        Dim LastQty As UInt32
        Dim TotalQty As UInt32
        Dim High As UInt32
        Dim Low As UInt32
        Dim OpenRate As UInt32
        Dim PClose As UInt32
        Dim AvgRate As UInt32
        Dim BidQty As UInt32
        Dim BidRate As UInt32
        Dim OffQty As UInt32
        Dim OffRate As UInt32
        Dim TBidQ As UInt32
        Dim TOffQ As UInt32
        Dim Time As UInt32
        Dim OpenInterest As Int32
        Dim DayHiOI As Int32
        Dim DayLoOI As Int32
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure CashNSE_Full_Record_old
        <MarshalAs(UnmanagedType.Struct)>
        Dim MSG_HEADER As ClientServer.MSG_HEADER
        Dim Token As UInt32
        Dim LastRate As UInt32
        Dim LastQty As UInt32
        Dim TotalQty As UInt32
        Dim High As UInt32
        Dim Low As UInt32
        Dim OpenRate As UInt32
        Dim PClose As UInt32
        Dim AvgRate As UInt32
        Dim BidQty As UInt32
        Dim BidRate As UInt32
        Dim OffQty As UInt32
        Dim OffRate As UInt32
        Dim TBidQ As UInt32
        Dim TOffQ As UInt32
        ''' <summary>
        ''' Differs from CashNSE_Full_Record only here: Time is 2 bytes, so under Pack:=2
        ''' OpenInterest and the fields after it sit 2 bytes earlier, and the record takes 74 bytes
        ''' after the header instead of 76.
        ''' </summary>
        Dim Time As UInt16
        Dim OpenInterest As Int32
        Dim DayHiOI As Int32
        Dim DayLoOI As Int32
    End Structure
    ''' <summary>
    ''' Headerless compact record; under Pack:=2 LastRate starts at offset 2, right after the 2-byte
    ''' Token, and the record totals 28 bytes (2+4+2+2+4+2+4+2+4+2).
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure CashNSE_Lite
        Dim Token As UInt16
        Dim LastRate As UInt32
        Dim LastQtyLite As UInt16
        Dim Time As UInt16
        Dim TotalQty As UInt32
        Dim AvgRate As Int16
        Dim BidQty As UInt32
        Dim BidRate As Int16
        Dim OffQty As UInt32
        Dim OffRate As Int16
    End Structure
    ''' <summary>
    ''' Repeats the first six fields of CashNSE_Lite in the same order, so its 16 bytes match the
    ''' start of that layout without the bid and offer fields.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure CashNSE_XLite
        Dim Token As UInt16
        Dim LastRate As UInt32
        Dim LastQtyLite As UInt16
        Dim Time As UInt16
        Dim TotalQty As UInt32
        Dim AvgRate As Int16
    End Structure

    ''' <summary>
    ''' Close and Low are signed while Open and High are unsigned, so a reader must use the matching
    ''' type for each field.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure CashNSE_HLOC
        <MarshalAs(UnmanagedType.Struct)>
        Dim MSG_HEADER As ClientServer.MSG_HEADER
        Dim Token As UInt32
        Dim Open As UInt32
        Dim Close As Int32
        Dim High As UInt32
        Dim Low As Int32
    End Structure
    Public Structure CashNSE_BidOffer
        <MarshalAs(UnmanagedType.Struct)>
        Dim MSG_HEADER As ClientServer.MSG_HEADER
        Dim Token As UInt32
        Dim TBidQ As UInt32
        Dim TOffQ As UInt32
        ''' <summary>
        ''' Marshalled as exactly 10 inline MBP_INFORMATION elements; the managed array must be
        ''' allocated with 10 entries before the structure is marshalled to unmanaged memory.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Dim RecordBuffer As BroadcastReceived.MBP_INFORMATION()
    End Structure
    ''' <summary>
    ''' A full record immediately followed by a bid/offer block; each part keeps its own MSG_HEADER,
    ''' so the layout holds two headers.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure CashNSE_Full_WithBidOffer
        Dim MW_Conv As CashNSE_Full_Record
        Dim BidOffer As CashNSE_BidOffer
    End Structure
    Public Structure CashNSE_Full1
        <MarshalAs(UnmanagedType.Struct)>
        Dim MSG_HEADER As ClientServer.MSG_HEADER
        Dim NoOfRecords As Int16
        ''' <summary>
        ''' The layout always reserves ten record slots, whatever value NoOfRecords holds.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Dim MW As CashNSE_Full_Record()

    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure CashNSE_Full_RecordArray1

        <MarshalAs(UnmanagedType.Struct)>
        Dim MSG_HEADER As ClientServer.MSG_HEADER
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Dim MWData As CashNSE_Full_Record()
    End Structure

    ''' <summary>
    ''' Same shape as CashNSE_Full_RecordArray1, but with 25 inline records after a single header.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure CashNSE_Full_RecordArray25
        <MarshalAs(UnmanagedType.Struct)>
        Dim MSG_HEADER As ClientServer.MSG_HEADER
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=25)>
        Dim MWData As CashNSE_Full_Record()
    End Structure
    ''' <summary>
    ''' Only the Double backing fields and the UInt32 fields take space; under Pack:=2 they sit at
    ''' offsets 0, 8, 12, 20, 24 and 32, for 40 bytes. A field left at zero reads back as the OLE
    ''' base date, not Date.MinValue.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure CashNSE_52WeekDetails
        Private _HLDt As Double
        ' The date travels as an OLE date (8 bytes, as a marshalled Date would).
        Property HLDt As Date
            Get
                Return Date.FromOADate(_HLDt)
            End Get
            Set(value As Date)
                _HLDt = value.ToOADate
            End Set
        End Property
        Dim High52Wk As UInt32
        Private _High52WkOn As Double
        ' The date travels as an OLE date (8 bytes, as a marshalled Date would).
        Property High52WkOn As Date
            Get
                Return Date.FromOADate(_High52WkOn)
            End Get
            Set(value As Date)
                _High52WkOn = value.ToOADate
            End Set
        End Property
        Dim Low52Wk As UInt32
        Private _Low52WkOn As Double
        ' The date travels as an OLE date (8 bytes, as a marshalled Date would).
        Property Low52WkOn As Date
            Get
                Return Date.FromOADate(_Low52WkOn)
            End Get
            Set(value As Date)
                _Low52WkOn = value.ToOADate
            End Set
        End Property
        Private _Update52WkDt As Double
        ' The date travels as an OLE date (8 bytes, as a marshalled Date would).
        Property Update52WkDt As Date
            Get
                Return Date.FromOADate(_Update52WkDt)
            End Get
            Set(value As Date)
                _Update52WkDt = value.ToOADate
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' Header and token followed by the same three signed open-interest fields that end
    ''' CashNSE_Full_Record.
    ''' </summary>
    Public Structure FnoNSE_OI
        <MarshalAs(UnmanagedType.Struct)>
        Dim MSG_HEADER As ClientServer.MSG_HEADER
        Dim Token As UInt32
        Dim OpenInterest As Int32
        Dim DayHiOI As Int32
        Dim DayLoOI As Int32
    End Structure


End Module


End Namespace
