' Defines the fixed binary layouts of exchange broadcast records, along with the enum of
' transaction codes that identify them. Every structure uses sequential layout with two-byte
' packing, so its fields sit back to back in declared order. MS_AUCTION_INQ_DATA places the
' 40-byte header in front of the 36-byte auction body, giving a 76-byte record.
Imports System.Runtime.InteropServices

Namespace BroadcastReceived
''' <summary>
''' The largest value, 7208, still fits in the Int16 TransactionCode field of BCAST_HEADER.
''' </summary>
Public Enum TypesOfCast
    None = 0

    BROADCAST_ONLY_MBP = 7208
    BROADCAST_INDICES = 7207
    BROADCAST_MESSAGE = 6501
    SYSTEM_INFORMATION_OUT = 7206
    MKT_MVMT_CM_OI_IN = 7130
    BCAST_TICKER_AND_MKT_INDEX = 7202
    BROADCAST_MBO_MBP = 7200
    BCAST_MW_ROUND_ROBIN = 7201
    BC_OPEN_MESSAGE = 6511
    BC_CLOSE_MESSAGE = 6521
    BC_PREOPEN_SHUTDOWN_MSG = 6531
    BC_NORMAL_MKT_PREOPEN_ENDED = 6571
End Enum

''' <summary>
''' Pack:=2 matters in every structure here. For example, ST_AUCTION_INQ_INFO has an Int32 at offset
''' 10, which default packing would pad to offset 12, shifting every later field.
''' </summary>
<StructLayout(LayoutKind.Sequential, Pack:=2)> _
Public Structure MS_AUCTION_INQ_DATA
    <MarshalAs(UnmanagedType.Struct)> _
    Public Header As BCAST_HEADER
    <MarshalAs(UnmanagedType.Struct)> _
    Public aucation_i As ST_AUCTION_INQ_INFO
End Structure


''' <summary>
''' Exchange broadcast header in front of every broadcast record (40 bytes).
''' </summary>
<StructLayout(LayoutKind.Sequential, Pack:=2)> _
Public Structure BCAST_HEADER
    ''' <summary>
    ''' Each SizeConst fixes an inline block of exactly that many bytes, so changing a count changes
    ''' the 40-byte total and every later offset.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Public Reserved1() As Byte
    Public LogTime As Int32
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Public AlphaChar() As Byte
    Public TransactionCode As Int16
    Public ErrorCode As Int16
    Public BCSeqNo As Int32
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Public Reserved2() As Byte
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Public TimeStamp2() As Byte
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Public Filler2() As Byte
    Public MessageLength As Int16
End Structure

''' <summary>
''' Auction activity of one security (36 bytes).
''' </summary>
<StructLayout(LayoutKind.Sequential, Pack:=2)> _
Public Structure ST_AUCTION_INQ_INFO
    Public Token As Int32
    Public AuctionNumber As Int16
    Public AuctionStatus As Int16
    Public InitiatorType As Int16
    Public TotalBuyQty As Int32
    Public BestBuyPrice As Int32
    Public TotalSellQty As Int32
    Public BestSellPrice As Int32
    Public AuctionPrice As Int32
    Public AuctionQty As Int32
    Public SettlementPeriod As Int16
End Structure

''' <summary>
''' One price level of the market-by-price depth (12 bytes).
''' </summary>
<StructLayout(LayoutKind.Sequential, Pack:=2)> _
Public Structure MBP_INFORMATION
    Public Quantity As Int32
    Public Price As Int32
    Public NumberOfOrders As Int16
    Public BbBuySellFlag As Int16
End Structure

End Namespace
