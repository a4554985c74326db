' Keeps one clsOrders per client code in a dictionary and passes each entry's cancel-order and
' square-off events up as events of this collection, so one subscriber hears from every client.
' AddClient creates the entry and attaches the handlers. The login ID is passed along but never
' used as a key, so two logins on the same client share one clsOrders.
Imports ClassLibrary.mdlCommon
Public Class clsClientOrders
    Inherits System.Collections.DictionaryBase
    ''' <summary>
    ''' Lookup uses only sClCd and ignores sLoginID. A missing code yields Nothing from the
    ''' underlying Hashtable rather than an error. Assigning through the setter adds or replaces the
    ''' entry but attaches no event handlers, unlike AddClient.
    ''' </summary>
    Default Public Property Item(ByVal sClCd As String, ByVal sLoginID As String) As clsOrders
        Get
            Item = (CType(Dictionary.Item(sClCd), clsOrders))
        End Get
        Set(ByVal Value As clsOrders)
            SyncLock Dictionary
                Dictionary.Item(sClCd) = Value
            End SyncLock
        End Set
    End Property

    ReadOnly Property Keys() As System.Collections.ICollection
        Get
            Keys = Dictionary.Keys
        End Get
    End Property
    ReadOnly Property Values() As clsOrders()
        Get
            Dim TotalCount As Integer = Dictionary.Count
            ' An empty collection gives ReDim Values(-1), which is a zero-length array, so CopyTo
            ' still succeeds.
            ReDim Values(TotalCount - 1)
            Dictionary.Values.CopyTo(Values, 0)
        End Get
    End Property

    ReadOnly Property Contains(ByVal sClCd As String) As Boolean
        Get
            Contains = Dictionary.Contains(sClCd)
        End Get
    End Property
    Public Sub AddClient(ByVal sClientCode As String, ByVal sLoginID As String)
        Try
            ' A code already present is skipped, so handlers are attached once per client. The
            ' check runs before the lock, and a duplicate that still reaches Dictionary.Add throws
            ' into the catch and is logged.
            If Contains(sClientCode) = False Then
                SyncLock Dictionary
                    Dictionary.Add(sClientCode, New clsOrders(sClientCode))
                    ' The entry must be added first, because the handlers are attached by reading
                    ' it back through Item.
                    AddHandler Me.Item(sClientCode, sLoginID).CancelOrdReqCM, AddressOf Me.OnCancOrdReqCM
                    AddHandler Me.Item(sClientCode, sLoginID).CancelOrdReqFO, AddressOf Me.OnCancOrdReqFO
                    AddHandler Me.Item(sClientCode, sLoginID).InitiateSqOff, AddressOf Me.OnInitiateSqOff
                End SyncLock
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    Public Event CancelOrdReqCM(ByVal stOrd As PointerStructures.mdlPointer.CancelOrdReqCM, ByVal sClientcode As String, ByVal sLoginID As String)
    Public Event CancelOrdReqFO(ByVal stOrd As PointerStructures.mdlPointer.CancelOrdReqFO, ByVal sClientcode As String, ByVal sLoginID As String)
    Public Event InitiateSqOff(ByVal sClientCode As String, ByVal sLoginID As String)

    ''' <summary>
    ''' Exceptions thrown by subscribers during RaiseEvent land here and are logged, so they do not
    ''' reach the clsOrders that raised the event.
    ''' </summary>
    Private Sub OnCancOrdReqCM(ByVal stOrd As PointerStructures.mdlPointer.CancelOrdReqCM, ByVal sClientCode As String, ByVal sLoginID As String)
        Try
            RaiseEvent CancelOrdReqCM(stOrd, sClientCode, sLoginID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub OnCancOrdReqFO(ByVal stOrd As PointerStructures.mdlPointer.CancelOrdReqFO, ByVal sClientCode As String, ByVal sLoginID As String)
        Try
            RaiseEvent CancelOrdReqFO(stOrd, sClientCode, sLoginID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub OnInitiateSqOff(ByVal sClientCode As String, ByVal sLoginID As String)
        Try
            RaiseEvent InitiateSqOff(sClientCode, sLoginID)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

End Class
