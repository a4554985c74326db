' Passes a received response buffer through a fixed chain of exchange-specific handlers and
' returns whether any of them handled it.
Imports ClassLibrary
Imports xHawkEyeStructures
Imports xHawkEyeStructures.mdlStructures

Public Module mdlReq_Exchange
    Public Function ProcessBytesResExchange(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        Dim Success As Boolean = False

        Try
            ' Each handler runs only while none before it has returned True, so the call order
            ' sets which handler claims a message.
            If Not Success Then Success = ProcessBytesResMCXNCDEX(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = ProcessBytesResCurr(BytesRes, SocketID, Msgcd)

            If Not Success Then Success = ProcessBytesResICEX(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = ProcessBytesResACE(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = ProcessBytesResSPOT(BytesRes, SocketID, Msgcd)
            If Not Success Then Success = ProcessBytesResNCMB(BytesRes, SocketID, Msgcd)

            If Not Success Then Success = ProcessBytesResAllCommodity(BytesRes, SocketID, Msgcd)

            If Not Success Then Success = ProcessBytesResDGCX(BytesRes, SocketID, Msgcd)

            If Not Success Then Success = ProcessBytesResUCX(BytesRes, SocketID, Msgcd)
        Catch ex As Exception
            ' An exception from a handler ends the chain and is logged, and False is returned.
            ErrorLog(ex)
        End Try

        Return Success
    End Function

End Module
