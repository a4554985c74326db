''' <summary>
''' Handles the client turnover request: ProcessBytesResGalvetro routes the OMS_GET_CLIENTTO code to
''' ProcessGetClientTOData and returns False for any other code. That handler decodes the request
''' bytes into a BrokGridDataReq and asks g_oBusLogic.GetClientsTO for the user's rows. It then
''' sends the rows back to the socket in packets of up to 100 rows, or sends an error message when
''' the lookup fails or an exception occurs.
''' </summary>
Module mdlReq_Galvetro
    Public Function ProcessBytesResGalvetro(ByVal BytesRes() As Byte, ByVal SocketID As Integer, ByVal Msgcd As xHawkEyeStructures.mdlStructures.MessageCodes) As Boolean
        Dim _Blnstatus As Boolean = True
        Try
            Select Case Msgcd
                Case xHawkEyeStructures.mdlStructures.MessageCodes.OMS_GET_CLIENTTO
                    ProcessGetClientTOData(BytesRes, SocketID, Msgcd)
                Case Else
                    ' Any other code yields False; an exception in the handled branch is only
                    ' logged, and the result stays True.
                    _Blnstatus = False
            End Select
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
        Return _Blnstatus
    End Function
    Public Sub ProcessGetClientTOData(ByVal Bytes2Process() As Byte, ByVal iSocketId As Integer, ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes)
        Try
            Dim oBrokGridDataReq As New xHawkEyeStructures.mdlStructureSalesMis.BrokGridDataReq
            oBrokGridDataReq = CType(ClientServer.mdlCommon.Bytes2Struct(Bytes2Process, oBrokGridDataReq.GetType), xHawkEyeStructures.mdlStructureSalesMis.BrokGridDataReq)
            Dim _Result As ClassLibrary.mdlStructure.FuncResponse = g_oBusLogic.GetClientsTO(oBrokGridDataReq.UserID)
            If _Result.bStatus Then
                Dim _GridDT As New DataTable
                _GridDT = CType(_Result.oRetObject, DataTable)
                Dim oBrokGridData As New xHawkEyeStructures.mdlStructureSalesMis.BrokGridData
                oBrokGridData.Data = New xHawkEyeStructures.mdlStructureSalesMis.GridData(99) {}
                ' PktCount starts at the total packet count, e.g. 250 rows gives Ceiling(2.5) = 3.
                oBrokGridData.PktCount = Math.Ceiling(_GridDT.Rows.Count / 100)

                Dim iEleindx As Integer
                For iCount As Integer = 0 To _GridDT.Rows.Count - 1
                    ' Rows fill slots 0 to 99 in turn, so each packet reuses the same 100-slot
                    ' layout.
                    iEleindx = iCount Mod 100
                    Dim _DR As DataRow = _GridDT.Rows(iCount)

                    With oBrokGridData.Data(iEleindx)
                        .EntityID = _DR.Item("EntityID")
                        .EntityName = _DR.Item("EntityName")
                        ' Turnover is sent multiplied by 100, e.g. 12.34 becomes 1234.
                        .TOVer = CDbl(_DR.Item("TurnOver")) * 100
                    End With
                    If (iCount + 1) Mod 100 = 0 AndAlso iCount <> 0 Then
                        ' A full block that ends the table is left to the final send, so exactly
                        ' 200 rows give two packets, not three.
                        If iCount <> _GridDT.Rows.Count - 1 Then
                            ' PktCount counts down the packets still to come: with 250 rows the
                            ' sends carry 2, 1 and finally 0.
                            oBrokGridData.PktCount -= 1
                            mdlServer.SendData2Clients(oBrokGridData, xHawkEyeStructures.mdlStructures.MessageCodes.OMS_GET_CLIENTTO, iSocketId)
                            ' A fresh array keeps the next block from writing into the packet just
                            ' sent; in the last packet, slots past the final row keep default
                            ' values.
                            ReDim oBrokGridData.Data(99)
                        End If
                    End If
                Next
                ' Zero marks the last packet; an empty table yields one packet with PktCount 0 and
                ' only default rows.
                oBrokGridData.PktCount = 0
                mdlServer.SendData2Clients(oBrokGridData, xHawkEyeStructures.mdlStructures.MessageCodes.OMS_GET_CLIENTTO, iSocketId)
            Else
                mdlServer.SendErrorMsg(iSocketId, "No Data Found For Client TurnOver", MsgCd)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            mdlServer.SendErrorMsg(iSocketId, "Unable to  Process Client TurnOver", MsgCd)
        End Try
    End Sub
End Module
