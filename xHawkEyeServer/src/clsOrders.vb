' Tracks one client's open exchange orders and drives a cancel-then-square-off sequence. Order
' reports are upserted into a table keyed by exchange order ID, trade reports raise traded
' quantity and drop fully filled orders, and successful cancel confirmations remove cancelled
' ones. CancelAllPend works on a snapshot of that table and raises one cancel request event per
' order with quantity left, built in the CM or FO shape according to exchange type. Each cancel
' confirmation then raises InitiateSqOff when the table is empty and InProcess is false, so
' InProcess must be cleared before the last confirmation arrives for the square-off to fire.
Imports PointerStructures.mdlPointer
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure

Public Class clsOrders
    ''' <summary>
    ''' The login ID argument of both cancel events carries the dealer code passed to CancelAllPend.
    ''' </summary>
    Event CancelOrdReqCM(ByVal stOrd As CancelOrdReqCM, ByVal sClientCode As String, ByVal sLoginID As String)
    Event CancelOrdReqFO(ByVal stOrd As CancelOrdReqFO, ByVal sClientCode As String, ByVal sLoginID As String)
    Event InitiateSqOff(ByVal sClientCode As String, ByVal sLoginID As String)
    Private m_sClientCode, m_sLoginID As String
    ''' <summary>
    ''' Open orders keyed by ExchOrdID; every read and write except the Contains check in OnCancConf
    ''' and the Count read in NoPendOrds happens under a lock on this table.
    ''' </summary>
    Private m_htOrders As Hashtable
    ''' <summary>
    ''' While True, NoPendOrds reports False even with an empty table, which holds back
    ''' InitiateSqOff.
    ''' </summary>
    Private m_bInProcess As Boolean

    Property InProcess() As Boolean
        Get
            InProcess = m_bInProcess
        End Get
        Set(ByVal Value As Boolean)
            m_bInProcess = Value
        End Set
    End Property

    Sub New(ByVal sClientCode As String)
        m_sClientCode = sClientCode
        m_htOrders = New Hashtable
    End Sub

    ''' <summary>
    ''' Upserts an order report, so a later report for the same ExchOrdID replaces the earlier one.
    ''' </summary>
    Sub AddOrder(ByVal stOrder As OrderRep)
        Dim sStatus As String
        Try
            sStatus = stOrder.Status.ToUpper
            ' The status is upper-cased first, so "Partially Rejected" also matches; such reports
            ' are not stored, and an entry already in the table for that ID is left as it is.
            If sStatus.Contains("REJECT") OrElse sStatus.Contains("CANCELLED") Then

            Else
                SyncLock m_htOrders
                    If m_htOrders.Contains(stOrder.ExchOrdID) = True Then
                        m_htOrders(stOrder.ExchOrdID) = stOrder
                    Else
                        m_htOrders.Add(stOrder.ExchOrdID, stOrder)
                    End If
                End SyncLock
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Trades for an ExchOrdID not in the table are ignored.
    ''' </summary>
    Sub UpdOrder(ByVal stTrade As TradeRep)
        Dim stOrder As OrderRep
        Try
            SyncLock m_htOrders
                If m_htOrders.Contains(stTrade.ExchOrdID) = True Then
                    stOrder = m_htOrders(stTrade.ExchOrdID)
                Else
                    Exit Sub
                End If
            ' Example: Qty 100, TradedQty 40, trade Qty 60 gives TradedQty 100 and PendQty 0, so
            ' the order is removed; a trade of 20 would leave PendQty 40 and store the updated
            ' order back.
            stOrder.TradedQty = stOrder.TradedQty + stTrade.Qty
            stOrder.PendQty = stOrder.Qty - stOrder.TradedQty
            If stOrder.PendQty <= 0 Then
                ' This inner lock is on the same table the outer block already holds; Monitor
                ' locks are re-entrant, so it does not block.
                SyncLock m_htOrders
                    m_htOrders.Remove(stTrade.ExchOrdID)
                End SyncLock
            Else
                SyncLock m_htOrders
                    m_htOrders(stTrade.ExchOrdID) = stOrder
                End SyncLock
            End If
            End SyncLock
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The table is cloned under the lock and the loop walks the clone, so orders added or removed
    ''' while cancel requests go out do not disturb the enumeration.
    ''' </summary>
    Sub CancelAllPend(ByVal sDlrCode As String)
        Dim oNode As DictionaryEntry
        Dim stOrdRep As OrderRep
        Dim stCancOrdReqCM As CancelOrdReqCM
        Dim stCancOrdReqFO As CancelOrdReqFO
        Dim htSnap As Hashtable
        Try
            SyncLock m_htOrders
                htSnap = CType(m_htOrders.Clone(), Hashtable)
            End SyncLock
            For Each oNode In htSnap
                stOrdRep = oNode.Value
                ' Pending is recomputed from Qty and TradedQty rather than read from the stored
                ' PendQty.
                If (stOrdRep.Qty - stOrdRep.TradedQty) > 0 Then
                    ' ExchType "C" takes the CM path; every other value takes the FO path.
                    If stOrdRep.ExchType = "C" Then
                        stCancOrdReqCM = OrdRep2CancOrdReqCM(stOrdRep)
                        g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Sending Order Cancel Request [CM]" & stCancOrdReqCM.ToString)
                        ' The log line and the dealer message are sent even when conversion
                        ' failed; only the event is held back.
                        SendPointerMsg(g_oSocClients(sDlrCode).ClientSocketID, "Sending Order Cancel Request [CM]" & stCancOrdReqCM.ToString, xHawkEyeStructures.mdlStructures.MessageCodes.PointerTrade)
                        ' ScripCode -1 is the marker the converter sets when it hits an exception.
                        If stCancOrdReqCM.ScripCode <> -1 Then
                            RaiseEvent CancelOrdReqCM(stCancOrdReqCM, m_sClientCode, sDlrCode)
                        End If
                    Else
                        stCancOrdReqFO = OrdRep2CancOrdReqFO(stOrdRep)
                        g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Sending Order Cancel Request [FO]" & stCancOrdReqFO.ToString)
                        SendPointerMsg(g_oSocClients(sDlrCode).ClientSocketID, "Sending Order Cancel Request [FO]" & stCancOrdReqFO.ToString, xHawkEyeStructures.mdlStructures.MessageCodes.PointerTrade)
                        If stCancOrdReqFO.ScripCode <> -1 Then
                            RaiseEvent CancelOrdReqFO(stCancOrdReqFO, m_sClientCode, sDlrCode)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the order into a cancel request at its original rate, not at market and with no
    ''' stop-loss, with a fresh trader request ID.
    ''' </summary>
    Private Function OrdRep2CancOrdReqCM(ByVal stOrder As OrderRep) As CancelOrdReqCM
        Dim stRetVal As New CancelOrdReqCM
        Try
            stRetVal.ScripCode = stOrder.ScripCode
            stRetVal.Exch = stOrder.Exch
            stRetVal.ExchType = stOrder.ExchType
            stRetVal.SNLen = stOrder.SNLen
            stRetVal.ScripName = stOrder.ScripName
            stRetVal.BuySell = stOrder.BuySell
            stRetVal.Qty = stOrder.Qty
            stRetVal.AtMkt = "N"
            stRetVal.Rate = stOrder.Rate
            stRetVal.WithSL = "N"
            stRetVal.TriggerRate = 0
            stRetVal.SLTriggered = stOrder.SLTriggered
            stRetVal.TradedQty = stOrder.TradedQty
            stRetVal.PendQty = stOrder.Qty - stOrder.TradedQty
            stRetVal.TraderReqID = NewTraderReqID()
            stRetVal.ExchOrdID = stOrder.ExchOrdID
            stRetVal._ExchOrdTime = stOrder._ExchOrdTime
            stRetVal.AHStatus = stOrder.AHStatus
        Catch ex As Exception
            ErrorLog(ex)
            stRetVal.ScripCode = -1
        End Try
        Return stRetVal
    End Function

    ''' <summary>
    ''' Scrip details come from the scrip master lookup; when the lookup fails, Exch, ExchType,
    ''' ScripCode and DerivInfo keep their default values while the order fields below are still
    ''' copied.
    ''' </summary>
    Private Function OrdRep2CancOrdReqFO(ByVal stOrder As OrderRep) As CancelOrdReqFO
        Dim stRetVal As New CancelOrdReqFO
        Dim stFuncResp As FuncResponse
        Dim dtbScripDetails As DataTable
        Dim iCount As Integer
        Try
            stFuncResp = New FuncResponse
            stFuncResp = g_oBusLogic.GetScripMasterDetails(stOrder.ScripCode)
            If stFuncResp.bStatus = True Then
                dtbScripDetails = New DataTable
                dtbScripDetails = stFuncResp.oRetObject
                ' Each row overwrites the same fields, so with several rows the last one wins.
                For iCount = 0 To dtbScripDetails.Rows.Count - 1
                    stRetVal.Exch = dtbScripDetails.Rows(iCount).Item("Exch")
                    stRetVal.ExchType = dtbScripDetails.Rows(iCount).Item("ExchType")
                    stRetVal.ScripCode = stOrder.ScripCode
                    ' FUTIDX maps to 1, OPTIDX to 2, FUTSTK to 3 and OPTSTK to 4; any other name
                    ' leaves InstType unchanged.
                    If dtbScripDetails.Rows(iCount).Item("InstrumentName") = "FUTIDX" Then
                        stRetVal.DerivInfo.InstType = 1
                    ElseIf dtbScripDetails.Rows(iCount).Item("InstrumentName") = "FUTSTK" Then
                        stRetVal.DerivInfo.InstType = 3
                    ElseIf dtbScripDetails.Rows(iCount).Item("InstrumentName") = "OPTIDX" Then
                        stRetVal.DerivInfo.InstType = 2
                    ElseIf dtbScripDetails.Rows(iCount).Item("InstrumentName") = "OPTSTK" Then
                        stRetVal.DerivInfo.InstType = 4
                    End If

                    ' CByte throws when the name is over 255 characters, which sends control to
                    ' the handler and marks the request with ScripCode -1.
                    stRetVal.DerivInfo.SymLen = CByte(dtbScripDetails.Rows(iCount).Item("Name").ToString.Length)
                    stRetVal.DerivInfo.Symbol = dtbScripDetails.Rows(iCount).Item("Name")
                    stRetVal.DerivInfo._ExpiryDate = dtbScripDetails.Rows(iCount).Item("Expiry")
                    ' A blank CPType marks a future: strike is set to -0.01 and CPType to 0; "CE"
                    ' gives 3 and any other non-blank value gives 4.
                    If (dtbScripDetails.Rows(iCount).Item("CPType").ToString.Trim = "") Then stRetVal.DerivInfo._StrikePrice = -0.01 Else stRetVal.DerivInfo._StrikePrice = CSng(dtbScripDetails.Rows(iCount).Item("StrikeRate"))
                    If (dtbScripDetails.Rows(iCount).Item("CPType").ToString.Trim = "") Then
                        stRetVal.DerivInfo.CPType = 0
                    ElseIf (dtbScripDetails.Rows(iCount).Item("CPType").ToString.Trim = "CE") Then
                        stRetVal.DerivInfo.CPType = 3
                    Else
                        stRetVal.DerivInfo.CPType = 4
                    End If
                    stRetVal.DerivInfo.CALevel = 0
                Next
            End If
            stRetVal.BuySell = stOrder.BuySell
            stRetVal.Qty = stOrder.Qty
            stRetVal.AtMkt = "N"
            stRetVal.Rate = stOrder.Rate
            stRetVal.WithSL = "N"
            stRetVal.TriggerRate = 0
            stRetVal.SLTriggered = stOrder.SLTriggered
            ' OldQty is set to the same full order quantity as Qty.
            stRetVal.OldQty = stRetVal.Qty
            stRetVal.TradedQty = stOrder.TradedQty
            stRetVal.PendQty = stOrder.Qty - stOrder.TradedQty
            stRetVal.TraderReqID = NewTraderReqID()
            stRetVal.ExchOrdID = stOrder.ExchOrdID
            stRetVal._ExchOrdTime = stOrder._ExchOrdTime
            stRetVal.AHStatus = stOrder.AHStatus
        Catch ex As Exception
            ErrorLog(ex)
            stRetVal.ScripCode = -1
        End Try
        Return stRetVal
    End Function

    ''' <summary>
    ''' The order is removed only on error code 0; the square-off check runs after every
    ''' confirmation, whether or not it removed anything.
    ''' </summary>
    Sub OnCancConf(ByVal stConf As ExchConfCM, ByVal sDlrCode As String)
        Try
            If (m_htOrders.Contains(stConf.ExchOrdID) = True) AndAlso (stConf.ExchErrorCode = 0) = True Then
                SyncLock m_htOrders
                    m_htOrders.Remove(stConf.ExchOrdID)
                End SyncLock
            End If
            If NoPendOrds() = True Then
                g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Initiating SqOff [CM]")
                RaiseEvent InitiateSqOff(m_sClientCode, sDlrCode)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the CM overload, differing only in the confirmation type and the log label.
    ''' </summary>
    Sub OnCancConf(ByVal stConf As ExchConfFO, ByVal sDlrCode As String)
        Try
            If (m_htOrders.Contains(stConf.ExchOrdID) = True) AndAlso (stConf.ExchErrorCode = 0) = True Then
                SyncLock m_htOrders
                    m_htOrders.Remove(stConf.ExchOrdID)
                End SyncLock
            End If
            If NoPendOrds() = True Then
                g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Initiating SqOff [FO]")
                RaiseEvent InitiateSqOff(m_sClientCode, sDlrCode)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Function NoPendOrds() As Boolean
        Try
            ' If this line throws, the handler falls through and the function returns False by
            ' default.
            Return If((m_htOrders.Count = 0) AndAlso (m_bInProcess = False), True, False)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

End Class
