Imports PointerStructures
Imports PointerStructures.mdlPointer
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon
Imports ClientServer.mdlCommon


''' <summary>
''' Routes client requests for the pointer service to their handlers; each handler decodes the raw
''' bytes into its request structure and forwards it through SendMsg2Pointer.
''' </summary>
Module mdlReqPointer
    ''' <summary>
    ''' Treats the message code as a PointerCodes value and sends it to the matching handler.
    ''' Returns False only for codes it does not handle.
    ''' </summary>
    Public Function ProcessBytesResPointer(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes) As Boolean
        ' The result is set before the Try, so a handled code still returns True even if the
        ' handler throws and the exception is only logged.
        ProcessBytesResPointer = True
        Try
            Select Case CType(Msgcd, PointerCodes)
                Case PointerCodes.CPointerLoginreq
                    Call ProcessPointerLoginreq(BytesRes, SocketID, Msgcd)
                Case PointerCodes.CClinetpwdchange
                    Call ProcessChgPointerPwdreq(BytesRes, SocketID, Msgcd)
                Case PointerCodes.CVerifyTrader
                    Call ProcessVerifyOrder_Pointerreq(BytesRes, SocketID, Msgcd)
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            Call ErrorLog(ex)
        End Try
    End Function


    Public Sub ProcessPointerLoginreq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oReq As New mdlPointer.LoginReq
            oReq = CType(Bytes2Struct(Bytes2Process, oReq.GetType), mdlPointer.LoginReq)
            Dim clientcode As String = oReq.LoginID
            ' A login ID that is already in g_oSocClients is rejected with a server message.
            ' Otherwise the socket is registered under that ID before the original bytes are
            ' forwarded unchanged.
            If (g_oSocClients.Contains(clientcode)) Then
                SendErrorMsg(SocketID, "Already LoggedIn", MessageCodes.ServerMsg)
            Else
                Call Connect(clientcode, SocketID)
                SendMsg2Pointer(Bytes2Process, mdlPointer.PointerMsgCds.LoginReq, "", oReq.LoginID)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub ProcessChgPointerPwdreq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oReq As New mdlPointer.ChgPwdReq
            oReq = CType(Bytes2Struct(Bytes2Process, oReq.GetType), mdlPointer.ChgPwdReq)
            ' Both IP fields are replaced with the configured pointer IP before the request is
            ' serialised again. CByte throws OverflowException for a length above 255, so nothing
            ' is sent and the error is only logged.
            oReq.ITSIPLen = CByte(gblvarPointer.PointerIP.Length)
            oReq.ITSIP = gblvarPointer.PointerIP
            SendMsg2Pointer(Struct2Bytes(oReq), mdlPointer.PointerMsgCds.ChgpwdReq, "", oReq.LoginID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub ProcessVerifyOrder_Pointerreq(ByVal Bytes2Process() As Byte, ByVal SocketID As Integer, ByVal Msgcd As MessageCodes)
        Try
            Dim oReq As New VerifyTrader
            oReq = CType(Bytes2Struct(Bytes2Process, oReq.GetType), VerifyTrader)

            For i As Int16 = 0 To CType(g_oSocClients.Count, Int16)
                ' Returns on the first match, so a trader and user pair that ContainsClient
                ' reports as in use is neither reassigned nor forwarded.
                If (g_oSocClients.ContainsClient(oReq.TraderID, oReq.FEUserID)) Then
                    SendErrorMsg(SocketID, "Clientcode is already in Process", Msgcd)
                    Return
                End If
            Next

            ' The trader ID is stored as the user's client code only when the user already has an
            ' entry. The request is forwarded in either case.
            If (g_oSocClients.Contains(oReq.FEUserID)) Then
                g_oSocClients(oReq.FEUserID).ClientCode = oReq.TraderID
            End If
            SendMsg2Pointer(Struct2Bytes(oReq), mdlPointer.PointerMsgCds.VerifyOrder, oReq.TraderID, oReq.FEUserID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Module
