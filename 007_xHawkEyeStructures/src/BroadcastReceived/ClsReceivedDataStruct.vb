Imports System.Runtime.InteropServices

Namespace BroadcastReceived
Public Enum TypesOfCast
    ''' <summary>
    ''' Zero is the enum default, so an unset value reads as None.
    ''' </summary>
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
''' Sequential layout with Pack 2 follows the declared field order at 2-byte alignment; reordering
''' fields changes the marshalled bytes.
''' </summary>
<StructLayout(LayoutKind.Sequential, Pack:=2)> _
Public Structure MS_AUCTION_INQ_DATA
    <MarshalAs(UnmanagedType.Struct)> _
    Public Header As BCAST_HEADER
    <MarshalAs(UnmanagedType.Struct)> _
    Public aucation_i As ST_AUCTION_INQ_INFO
End Structure


End Namespace
