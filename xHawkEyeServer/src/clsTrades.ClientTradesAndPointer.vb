' Tracks each client's net position per scrip from reported trades and builds market-style orders
' that flatten those positions on request. clsClientTrades holds one clsTradesPointer per client
' code and re-raises that pointer's square-off order events to its own subscribers. AddTrade must
' run first to fill a pointer's position table; SqOffOpenPosn then walks that table, turns each
' non-zero net quantity into a CM or FO order request, and raises the matching event. The dealer
' code passed to SqOffOpenPosn travels out as the event's login argument.
Imports PointerStructures.mdlPointer
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports xHawkEyeStructures.mdlStructures

Public Class clsClientTrades
    Inherits DictionaryBase

#Region "Dictionary Methods & Properties"
    ''' <summary>
    ''' Lookup and assignment use only the client code as key; sLoginID takes no part in either.
    ''' </summary>
    Default Public Property Item(ByVal sClCd As String, ByVal sLoginID As String) As clsTradesPointer
        Get
            Return CType(Dictionary.Item(sClCd), clsTradesPointer)
        End Get

        Set(ByVal Value As clsTradesPointer)
            SyncLock Dictionary
                Dictionary.Item(sClCd) = Value
            End SyncLock
        End Set
    End Property

    Public ReadOnly Property Keys() As ICollection
        Get
            Return Dictionary.Keys
        End Get
    End Property

    ''' <summary>
    ''' Copies the values into a new array sized to the current count, so callers get a snapshot
    ''' rather than the live collection.
    ''' </summary>
    Public ReadOnly Property Values() As clsTradesPointer()
        Get
            Dim oReturn(Dictionary.Count - 1) As clsTradesPointer

            Dictionary.Values.CopyTo(oReturn, 0)

            Return oReturn
        End Get
    End Property

    Public ReadOnly Property Contains(ByVal sClCd As String) As Boolean
        Get
            Return Dictionary.Contains(sClCd)
        End Get
    End Property

#End Region

    Public Event SqOffOrdReqCM(ByVal stOrd As PlaceOrdReqCM, ByVal sClientCode As String, ByVal sLoginID As String)
    Public Event SqOffOrdReqFO(ByVal stOrd As PlaceOrdReqFO, ByVal sClientCode As String, ByVal sLoginID As String)

    ''' <summary>
    ''' Creating a pointer also subscribes this collection to its two events, so square-off requests
    ''' from any registered client reach subscribers of this class.
    ''' </summary>
    Public Sub AddClient(ByVal sClientCode As String, ByVal sLoginID As String)
        Try
            If Contains(sClientCode) = False Then
                SyncLock Dictionary
                    Dictionary.Add(sClientCode, New clsTradesPointer(sClientCode))
                    AddHandler Item(sClientCode, sLoginID).SqOffOrdReqCM, AddressOf OnSqOffOrdReqCM
                    AddHandler Item(sClientCode, sLoginID).SqOffOrdReqFO, AddressOf OnSqOffOrdReqFO
                End SyncLock
            End If
        Catch Err As Exception
            ErrorLog(Err)
        End Try
    End Sub

    ''' <summary>
    ''' Relays a pointer's CM square-off request unchanged; a failing subscriber handler is logged
    ''' rather than propagated back into the pointer's loop.
    ''' </summary>
    Private Sub OnSqOffOrdReqCM(ByVal stOrd As PlaceOrdReqCM, ByVal sClientCode As String, ByVal sLoginID As String)
        Try
            RaiseEvent SqOffOrdReqCM(stOrd, sClientCode, sLoginID)
        Catch Err As Exception
            ErrorLog(Err)
        End Try
    End Sub
    Private Sub OnSqOffOrdReqFO(ByVal stOrd As PlaceOrdReqFO, ByVal sClientCode As String, ByVal sLoginID As String)
        Try
            RaiseEvent SqOffOrdReqFO(stOrd, sClientCode, sLoginID)
        Catch Err As Exception
            ErrorLog(Err)
        End Try
    End Sub
End Class

''' <summary>
''' Per-client position book keyed by scrip code, with each entry holding the latest trade and the
''' cumulative buy and sell quantities.
''' </summary>
Public Class clsTradesPointer
    Private m_sClientCode As String
    Private m_sLoginID As String
    Private m_htTrades As Hashtable
    Private m_bInProcess As Boolean

    Public Event SqOffOrdReqCM(ByVal stOrd As PlaceOrdReqCM, ByVal m_sClientCode As String, ByVal m_sLoginID As String)
    Public Event SqOffOrdReqFO(ByVal stOrd As PlaceOrdReqFO, ByVal m_sClientCode As String, ByVal m_sLoginID As String)

    ''' <summary>
    ''' Stored in the Hashtable as a boxed value type, so any change must be written back to the
    ''' table to take effect.
    ''' </summary>
    Private Structure NetPosn
        Public TrdRep As TradeRep
        Public BuyQty As Integer
        Public SellQty As Integer
        ''' <summary>
        ''' Positive means net long, negative net short, zero flat. Example: buys of 100 and sells
        ''' of 40 give 60.
        ''' </summary>
        Public ReadOnly Property NetQty() As Integer
            Get
                Return BuyQty - SellQty
            End Get
        End Property
    End Structure

#Region "Property Definitions"
    Public Property InProcess() As Boolean
        Get
            Return m_bInProcess
        End Get
        Set(ByVal value As Boolean)
            m_bInProcess = value
        End Set
    End Property
#End Region

    Public Sub New(ByVal sClientCode As String)
        m_sClientCode = sClientCode
        m_htTrades = New Hashtable()
    End Sub

    ''' <summary>
    ''' Accumulates a trade's quantity into its scrip's running totals and keeps that trade as the
    ''' template for any later square-off order.
    ''' </summary>
    Public Sub AddTrade(ByVal stTrade As TradeRep)
        Dim stPos As NetPosn
        Try
            stPos = New NetPosn()
            ' The inner SyncLock blocks take the same object again; Monitor locks are reentrant on
            ' one thread, so they do not deadlock.
            SyncLock m_htTrades
            If m_htTrades.Contains(stTrade.ScripCode) Then
                SyncLock m_htTrades
                    stPos = m_htTrades.Item(stTrade.ScripCode)
                    stPos.TrdRep = stTrade

                    ' Any side other than "B" is counted as a sell.
                    If stTrade.BuySell = "B"c Then
                        stPos.BuyQty += stTrade.Qty
                    Else
                        stPos.SellQty += stTrade.Qty
                    End If

                    m_htTrades.Item(stTrade.ScripCode) = stPos
                End SyncLock
            Else
                stPos.TrdRep = stTrade
                If stTrade.BuySell = "B"c Then
                    stPos.BuyQty += stTrade.Qty
                Else
                    stPos.SellQty += stTrade.Qty
                End If

                SyncLock m_htTrades
                    m_htTrades.Add(stTrade.ScripCode, stPos)
                End SyncLock
            End If
            End SyncLock

        Catch Err As Exception
            ErrorLog(Err)
        End Try
    End Sub

    ''' <summary>
    ''' Holds the table lock for the whole walk so trades added meanwhile cannot change the
    ''' collection during enumeration. Positions with zero net quantity are skipped.
    ''' </summary>
    Public Sub SqOffOpenPosn(ByVal sDlrCode As String)
        Try
            Dim de As DictionaryEntry
            Dim stPos As NetPosn

            SyncLock m_htTrades
            For Each de In m_htTrades
                stPos = de.Value
                If stPos.NetQty <> 0 Then
                    If stPos.TrdRep.ExchType = "C" Then
                        ' The order takes the opposite side of the net position, so a net of 60
                        ' becomes a sell of 60 and a net of -25 a buy of 25.
                        Dim stOrder As PlaceOrdReqCM = TrdRep2PlaceOrdReqCM(stPos.TrdRep, stPos.NetQty)
                        g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Sending Order Place Request [CM] to SqOff" & stOrder.ToString())
                        ' A ScripCode of -1 marks a conversion that threw, so no order event is
                        ' raised for it; the log line and dealer message are still sent.
                        If stOrder.ScripCode <> -1 Then RaiseEvent SqOffOrdReqCM(stOrder, m_sClientCode, sDlrCode)
                        ' Notifies the dealer's connected client, found by dealer code in
                        ' g_oSocClients, of the square-off attempt.
                        mdlServer.SendPointerMsg(g_oSocClients(sDlrCode).ClientSocketID, "Sending Order Place Request [CM] to SqOff" & stOrder.ToString(), MessageCodes.PointerMsg)

                    ElseIf stPos.TrdRep.ExchType = "D" Then
                        Dim stOrder As PlaceOrdReqFO = TrdRep2PlaceOrdReqFO(stPos.TrdRep, stPos.NetQty)
                        g_Log.Add(Now.ToString("dd-MMM-yy HH:mm:ss.fff") & ",Sending Order Place Request [FO] to SqOff" & stOrder.ToString())
                        If stOrder.ScripCode <> -1 Then RaiseEvent SqOffOrdReqFO(stOrder, m_sClientCode, sDlrCode)
                        mdlServer.SendPointerMsg(g_oSocClients(sDlrCode).ClientSocketID, "Sending Order Place Request [FO] to SqOff" & stOrder.ToString(), MessageCodes.PointerMsg)
                    End If
                End If
            Next
            End SyncLock

        Catch Err As Exception
            ErrorLog(Err)
        End Try
    End Sub

    ''' <summary>
    ''' Builds an at-market CM order for the absolute net quantity, copying the scrip identity from
    ''' the stored trade.
    ''' </summary>
    Private Function TrdRep2PlaceOrdReqCM(ByVal stTrade As TradeRep, ByVal iNetQty As Int32) As PlaceOrdReqCM
        Dim stOrdRep As New PlaceOrdReqCM()
        Try
            stOrdRep.ScripCode = stTrade.ScripCode
            stOrdRep.Exch = stTrade.Exch
            stOrdRep.ExchType = stTrade.ExchType
            stOrdRep.SNLen = stTrade.SNLen
            stOrdRep.ScripName = stTrade.ScripName

            If iNetQty < 0 Then
                stOrdRep.BuySell = "B"c
            Else
                stOrdRep.BuySell = "S"c
            End If
            stOrdRep.Qty = Math.Abs(iNetQty)
            ' Market order: rate and trigger stay zero and no stop-loss is attached.
            stOrdRep.AtMkt = "Y"c
            stOrdRep.Rate = 0.0
            stOrdRep.WithSL = "N"c
            stOrdRep.TriggerRate = 0.0
            stOrdRep.TraderReqID = NewTraderReqID()
            stOrdRep.IOC = False
            ' Disclosed quantity equals the whole order quantity.
            stOrdRep.DiscQty = stOrdRep.Qty
        Catch Err As Exception
            ErrorLog(Err)
            ' On failure the partly filled request is returned with this marker so the caller can
            ' detect it.
            stOrdRep.ScripCode = -1
        End Try

        Return stOrdRep
    End Function

    ''' <summary>
    ''' Builds an FO order, enriching the scrip identity with derivative details from the scrip
    ''' master and choosing market or limit pricing by contract type.
    ''' </summary>
    Private Function TrdRep2PlaceOrdReqFO(ByVal stTrade As TradeRep, ByVal iNetQty As Int32) As PlaceOrdReqFO
        Dim stOrdRep As New PlaceOrdReqFO()
        Try
            stOrdRep.ScripCode = stTrade.ScripCode
            stOrdRep.Exch = stTrade.Exch
            stOrdRep.ExchType = stTrade.ExchType

            Dim oResponse As New FuncResponse()
            ' When bStatus is false the table is skipped, so only the trade's exchange fields,
            ' side, quantity and request fields are set; AtMkt and Rate stay unset.
            oResponse = g_oBusLogic.GetScripMasterDetails(stTrade.ScripCode)

            If oResponse.bStatus Then
                Dim oTable As DataTable = New DataTable
                oTable = oResponse.oRetObject

                Dim iitemp As Integer
                ' Every row overwrites the same fields, so with several rows the last row's values
                ' win.
                For iitemp = 0 To oTable.Rows.Count - 1
                    stOrdRep.Exch = CType(oTable.Rows(iitemp).Item("Exch"), Char)
                    stOrdRep.ExchType = CType(oTable.Rows(iitemp).Item("ExchType"), Char)
                    stOrdRep.ScripCode = stTrade.ScripCode
                    ' Instrument names other than these four leave InstType unchanged.
                    If oTable.Rows(iitemp).Item("InstrumentName") = "FUTIDX" Then
                        stOrdRep.DerivInfo.InstType = 1
                    ElseIf oTable.Rows(iitemp).Item("InstrumentName") = "FUTSTK" Then
                        stOrdRep.DerivInfo.InstType = 3
                    ElseIf oTable.Rows(iitemp).Item("InstrumentName") = "OPTIDX" Then
                        stOrdRep.DerivInfo.InstType = 2
                    ElseIf oTable.Rows(iitemp).Item("InstrumentName") = "OPTSTK" Then
                        stOrdRep.DerivInfo.InstType = 4
                    End If

                    stOrdRep.DerivInfo.SymLen = CByte(CType(oTable.Rows(iitemp).Item("Name").ToString.Length, Byte))
                    stOrdRep.DerivInfo.Symbol = CType(oTable.Rows(iitemp).Item("Name"), String)
                    stOrdRep.DerivInfo._ExpiryDate = CType(oTable.Rows(iitemp).Item("Expiry"), Integer)

                    ' A blank CPType marks a contract without call/put type; it gets a strike of
                    ' -0.01 and CPType 0, while "CE" maps to 3 and anything else to 4.
                    If oTable.Rows(iitemp).Item("CPType").ToString.Trim = "" Then
                        stOrdRep.DerivInfo._StrikePrice = -0.01
                    Else
                        stOrdRep.DerivInfo._StrikePrice = CType(oTable.Rows(iitemp).Item("StrikeRate"), Single)
                    End If

                    If oTable.Rows(iitemp).Item("CPType").ToString.Trim = "" Then
                        stOrdRep.DerivInfo.CPType = 0
                    ElseIf oTable.Rows(iitemp).Item("CPType").ToString.Trim = "CE" Then
                        stOrdRep.DerivInfo.CPType = 3
                    Else
                        stOrdRep.DerivInfo.CPType = 4
                    End If

                    ' Blank CPType gives a market order at rate 0; otherwise a limit order priced
                    ' at the scrip's last traded rate.
                    If oTable.Rows(iitemp).Item("CPType").ToString.Trim = "" Then
                        stOrdRep.AtMkt = "Y"c
                        stOrdRep.Rate = 0.0
                    Else
                        stOrdRep.AtMkt = "N"c
                        stOrdRep.Rate = CType(oTable.Rows(iitemp).Item("Lastrate"), Single)
                    End If

                    stOrdRep.DerivInfo.CALevel = 0
                Next
            End If

            ' Same side rule as the CM conversion: a negative net buys, a positive net sells.
            If iNetQty < 0 Then
                stOrdRep.BuySell = "B"c
            Else
                stOrdRep.BuySell = "S"c
            End If
            stOrdRep.Qty = Math.Abs(iNetQty)
            stOrdRep.WithSL = "N"c
            stOrdRep.TriggerRate = 0.0
            stOrdRep.TraderReqID = NewTraderReqID()
            stOrdRep.IOC = False
        Catch Err As Exception
            ErrorLog(Err)
            ' On any failure, including lookup or cast errors, the ScripCode marker tells
            ' SqOffOpenPosn not to raise the FO event.
            stOrdRep.ScripCode = -1
        End Try

        Return stOrdRep
    End Function
End Class
