' Offers a received byte response to a fixed chain of handler functions, one after another, until
' one of them returns True to claim it. The shared GotHandle flag carries the result down the
' chain and is returned to the caller. Any exception is logged, and the function then reports the
' response as unhandled.
Imports xHawkEyeStructures.mdlStructures
Imports PointerStructures.ClsDbStructures
Imports ClassLibrary
Imports ClientServer

Public Module mdlReq_ClientSpecific

    ''' <summary>
    ''' Handler order matters: if two handlers would accept the same message code, only the earlier
    ''' one runs.
    ''' </summary>
    Public Function ProcessBytesResAllClients(ByVal BytesRes() As Byte, ByVal SocketID As Int32, ByVal Msgcd As MessageCodes) As Boolean
        ' Starts as False so the first handler is always tried.
        Dim GotHandle As Boolean = False
        Try

            ' Once a handler returns True, each later check is skipped, so no further handler sees
            ' the bytes.
            If GotHandle = False Then _
                GotHandle = ProcessBytesResALM(BytesRes, SocketID, Msgcd)
            If GotHandle = False Then _
                GotHandle = ProcessBytesResDALNELIX(BytesRes, SocketID, Msgcd)
            If GotHandle = False Then _
                GotHandle = ProcessBytesResMINEZO(BytesRes, SocketID, Msgcd)
            If GotHandle = False Then _
                GotHandle = ProcessBytesResEVNOBEX(BytesRes, SocketID, Msgcd)
            If GotHandle = False Then _
                GotHandle = ProcessBytesResSHI(BytesRes, SocketID, Msgcd)

            If GotHandle = False Then _
                GotHandle = ProcessBytesResGlobe(BytesRes, SocketID, Msgcd)
            If GotHandle = False Then _
                GotHandle = ProcessBytesResDorlalix(BytesRes, SocketID, Msgcd)
            If GotHandle = False Then _
               GotHandle = ProcessBytesResConsortium(BytesRes, SocketID, Msgcd)
            If GotHandle = False Then _
             GotHandle = ProcessBytesResEvlaLia(BytesRes, SocketID, Msgcd)
            If GotHandle = False Then _
             GotHandle = ProcessBytesResRaldavel(BytesRes, SocketID, Msgcd)
            If GotHandle = False Then _
            GotHandle = ProcessBytesResAlvomex(BytesRes, SocketID, Msgcd)
            If GotHandle = False Then _
          GotHandle = ProcessBytesResEnrich(BytesRes, SocketID, Msgcd)

            If GotHandle = False Then _
          GotHandle = ProcessBytesResIndus(BytesRes, SocketID, Msgcd)
            If GotHandle = False Then _
          GotHandle = ProcessBytesResSRE(BytesRes, SocketID, Msgcd)
            If GotHandle = False Then _
          GotHandle = ProcessBytesResEvdeRia(BytesRes, SocketID, Msgcd)

            If GotHandle = False Then _
                GotHandle = ProcessBytesResRMDeshBoardNew(BytesRes, SocketID, Msgcd)

            If GotHandle = False Then _
            GotHandle = ProcessBytesResSynDashBoard(BytesRes, SocketID, Msgcd)


            If GotHandle = False Then _
             GotHandle = ProcessBytesResCDEq(BytesRes, SocketID, Msgcd)
            If GotHandle = False Then _
                 GotHandle = ProcessBytesResGalvetro(BytesRes, SocketID, Msgcd)
            ' This is the final fallback; if it also returns False, the caller gets False.
            If GotHandle = False Then GotHandle = ProcessBytesResMargin(BytesRes, SocketID, Msgcd)

        Catch ex As Exception
            ' A throwing handler never assigns GotHandle, which is still False here, so the
            ' handlers after it are not tried and False is returned.
            Call ErrorLog(ex)
        End Try

        Return GotHandle
    End Function


End Module
