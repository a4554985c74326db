' Validates a request to load an exchange master file into a database, picks an updater by the
' pair of exchange code and exchange type, and relays that updater's progress and error events to
' its own subscribers with the current segment, codes and key attached. A caller sets seg (or Exch
' and ExchType), FileNamePath, ConnectionString and Key, then calls UpdateMaster. UpdateMaster
' runs CanUpdateMaster first and dispatches only when every check passes. Each updater is created
' on first use and kept in a WithEvents field, so its events reach the handlers below for the life
' of this object. The started handlers store the approximate record count that later increment
' events report as the total.
Imports System.IO


''' <summary>
''' All state lives in the fields below and persists between UpdateMaster calls, so one instance can
''' run several loads in turn and reuses any updater it has already built.
''' </summary>
Public Class clsMasterUpdates

    ''' <summary>
    ''' Raised when an updater starts, with the approximate record count that updater reported; the
    ''' same count is stored in m_lngTotRecs before this is raised.
    ''' </summary>
    Public Event StartProcess(Seg As xHawkEyeStructures.Custom.ExchSegment, Exch As String, ExchType As String, Key As String, iApproxRecs As Long)
    ''' <summary>
    ''' nVal is passed on exactly as the updater sent it, and iTotRecs is the count stored by the
    ''' most recent start event, from whichever updater raised it.
    ''' </summary>
    Public Event Increment(Seg As xHawkEyeStructures.Custom.ExchSegment, Exch As String, ExchType As String, Key As String, nVal As Long, iTotRecs As Long)
    ''' <summary>
    ''' Carries only the context values and no result or count, so a subscriber that needs the
    ''' outcome must use UpdateMaster's return value or Msg.
    ''' </summary>
    Public Event EndProcess(Seg As xHawkEyeStructures.Custom.ExchSegment, Exch As String, ExchType As String, Key As String)

    ''' <summary>
    ''' Raised from three places: a failed CanUpdateMaster check, an exception caught in
    ''' UpdateMaster (the Msg argument then holds the full exception text), or a relay of an
    ''' updater's own error message.
    ''' </summary>
    Public Event ErrorUpdatingMaster(Seg As xHawkEyeStructures.Custom.ExchSegment, Exch As String, ExchType As String, Key As String, Msg As String)
    ''' <summary>
    ''' Each updater field stays Nothing until UpdateMaster's matching branch creates it, and is
    ''' then reused on every later call for that pair; WithEvents wires it to the Handles methods
    ''' below as soon as it is assigned.
    ''' </summary>
    Private WithEvents oclsNCMasterUpdate As clsNCMasterUpdate
    Private WithEvents oclsNDMasterUpdate As clsNDMasterUpdate
    Private WithEvents oclsNCurrMasterUpdate As clsNCurrMasterUpdate
    Private WithEvents oclsMCXMasterUpdate As clsMCXMasterUpdate
    Private WithEvents oclsMCXScripMaster As clsMCXScripMaster
    Private WithEvents oclsMCX_CUMasterUpdate As clsMCX_CUMasterUpdate
    Private WithEvents oclsBCMasterUpdate As clsBCMasterUpdate
    Private WithEvents oclsBCMasterUpdateNew As clsBCMasterUpdateNew
    Private WithEvents oclsBDMasterUpdate As clsBDMasterUpdate
    Private WithEvents oclsBFMasterUpdate As clsBFMasterUpdate
    Private WithEvents oclsBCOMasterUpdate As clsBCOMasterUpdate
    Private WithEvents oclsBSE_CUMasterUpdate As clsBSE_CUMasterUpdate
    Private WithEvents oclsDGCXMASTERUPDATE As clsDGCXMasterUpdate

    ''' <summary>
    ''' UpdateMaster tests these two with Is Nothing rather than IsNothing; for object references
    ''' both give the same result.
    ''' </summary>
    Private WithEvents objIMMasterUpdate As clsIMMasterUpdate
    Private WithEvents objNXMasterUpdate As clsNXMasterUpdate
    Private WithEvents oclsNSELMasterUpdate As clsNSELMasterUpdate

    Private WithEvents oclsMCXSXCASHMasterUpdate As clsMCXSXCASHMasterUpdate
    Private WithEvents oclsMCXSXFNOMasterUpdate As clsMCXSXFNOMasterUpdate
    ''' <summary>
    ''' Unlike the other updaters, this one receives the segment in ReadMaster, and its events carry
    ''' their own segment, codes and key, which the handlers at the end pass on unchanged.
    ''' </summary>
    Private WithEvents oclsCommonMasterUpdate As clsCommonMasterUpdate

    ''' <summary>
    ''' Exchange code as stored, filled either by the Exch setter or by the seg setter, whichever
    ''' ran last. Event raises use this raw field, not the Exch property.
    ''' </summary>
    Private m_sExch As String
    ''' <summary>
    ''' Exchange type, kept the same way as m_sExch: the seg setter overwrites it, and the ExchType
    ''' getter falls back on the segment only while it is empty or Nothing.
    ''' </summary>
    Private m_sExchType As String
    Private m_sFileNamePath As String
    Private m_sConnectionString As String
    Private m_sKey As String
    ''' <summary>
    ''' Approximate total for the current load. Every started handler overwrites it and every
    ''' increment handler reads it, so it is shared across all updaters on this instance.
    ''' </summary>
    Private m_lngTotRecs As Long
    ''' <summary>
    ''' UpdateMaster writes this only when validation fails; a success or a caught exception leaves
    ''' the previous text in place.
    ''' </summary>
    Private m_sMSG As String
    ''' <summary>
    ''' Backing field for seg. The default enum value stands until seg is set, and the Exch and
    ''' ExchType getters derive codes from it when their own fields are empty.
    ''' </summary>
    Private m_Seg As xHawkEyeStructures.Custom.ExchSegment

    ''' <summary>
    ''' Checks the inputs in a fixed order (exchange, type, connection string, file path) and
    ''' returns the first failure. Each check runs only while bStatus is still True, so a later
    ''' check cannot overwrite an earlier message. For example, with Exch and FileNamePath both
    ''' empty, the result is False with "Please provide Exchange", and no database connection is
    ''' attempted.
    ''' </summary>
    Private Function CanUpdateMaster() As ClassLibrary.mdlStructure.FuncResponse
        Dim objResponse As New ClassLibrary.mdlStructure.FuncResponse

        Try
            ' Starting with True lets every check below share the same guard.
            objResponse.bStatus = True
            ' Exch is read through the property, so an empty stored code is replaced by the one
            ' derived from seg before this test; a blank result here means the segment gave no
            ' code either.
            If objResponse.bStatus = True AndAlso Exch = "" Then
                objResponse.Msg = "Please provide Exchange"
                objResponse.bStatus = False
            End If

            If objResponse.bStatus = True AndAlso ExchType = "" Then
                objResponse.Msg = "Please provide Exchange Type"
                objResponse.bStatus = False
            End If

            ' An empty connection string fails here. Otherwise the ElseIf opens a test connection,
            ' so a real database round trip happens before the file path is checked.
            If objResponse.bStatus = True AndAlso ConnectionString = "" Then
                objResponse.Msg = "Please provide Connection String"
                objResponse.bStatus = False
            ElseIf objResponse.bStatus = True AndAlso ConnectionString <> "" Then
                '''check DB Connection only if it is Database Update
                Dim oADO As New ClassLibrary.clsADO
                ' The status from CheckConnection replaces bStatus directly, so a False here also
                ' stops the file check below.
                objResponse.bStatus = oADO.CheckConnection(ConnectionString)
                If objResponse.bStatus = False Then objResponse.Msg = " Unable to connect Database "
            End If

            ' Only emptiness is tested here; whether the file exists or can be read is left to the
            ' chosen updater.
            If objResponse.bStatus = True AndAlso FileNamePath = "" Then
                objResponse.Msg = "Please provide File."
                objResponse.bStatus = False
            End If


        Catch ex As Exception
            ' Any exception in the checks, including one from CheckConnection, is logged and
            ' turned into a plain False response with a generic message, so UpdateMaster sees a
            ' failed validation rather than an exception.
            ClassLibrary.mdlCommon.ErrorLog(ex)
            objResponse.bStatus = False
            objResponse.Msg = "Error checking for update master"
        End Try
        Return objResponse
    End Function


    ''' <summary>
    ''' Returns the selected updater's result, or False in every other case: no matching exchange
    ''' and type pair, a failed validation, or an exception. The pair is read through the Exch and
    ''' ExchType properties. For example, a seg that maps to Exch "N" and ExchType "UD" goes to
    ''' ReadNCUCMaster on the currency updater. Progress reaches callers only through the events
    ''' this class relays.
    ''' </summary>
    Public Function UpdateMaster() As Boolean
        Try
            Dim objResponse As ClassLibrary.mdlStructure.FuncResponse
            ' Validation also resolves the exchange codes from seg when needed, and may open a
            ' test database connection before any file is read.
            objResponse = CanUpdateMaster()
            If objResponse.bStatus = True Then
                ' Comparisons are exact string matches, and no two branches accept the same pair,
                ' so the order of the branches does not change which updater runs. A pair that
                ' matches no branch falls through with no event, no message and a False result.
                If Exch = "B" AndAlso ExchType = "C" Then
                    ' Creating the updater only when the field is Nothing keeps one instance per
                    ' field for this object's lifetime, so its Handles wiring stays in place
                    ' across calls.
                    If IsNothing(oclsBCMasterUpdate) = True Then oclsBCMasterUpdate = New clsBCMasterUpdate
                    UpdateMaster = oclsBCMasterUpdate.ReadBCMaster(FileNamePath, ConnectionString)

                ElseIf Exch = "DG" AndAlso ExchType = "G" Then
                    If IsNothing(oclsDGCXMASTERUPDATE) = True Then oclsDGCXMASTERUPDATE = New clsDGCXMasterUpdate
                    UpdateMaster = oclsDGCXMASTERUPDATE.ReadDGCXMaster(FileNamePath, ConnectionString)

                ElseIf Exch = "B" AndAlso ExchType = "N" Then
                    If IsNothing(oclsBCMasterUpdateNew) = True Then oclsBCMasterUpdateNew = New clsBCMasterUpdateNew
                    UpdateMaster = oclsBCMasterUpdateNew.ReadBCMaster(FileNamePath, ConnectionString)
                ElseIf Exch = "B" AndAlso ExchType = "D" Then
                    If IsNothing(oclsBDMasterUpdate) = True Then oclsBDMasterUpdate = New clsBDMasterUpdate
                    UpdateMaster = oclsBDMasterUpdate.ReadBCDetails(FileNamePath, ConnectionString)
                ElseIf Exch = "B" AndAlso ExchType = "F" Then
                    If IsNothing(oclsBFMasterUpdate) = True Then oclsBFMasterUpdate = New clsBFMasterUpdate
                    UpdateMaster = oclsBFMasterUpdate.ReadBFMaster(FileNamePath, ConnectionString)

                ElseIf Exch = "B" AndAlso ExchType = "O" Then
                    If IsNothing(oclsBCOMasterUpdate) = True Then oclsBCOMasterUpdate = New clsBCOMasterUpdate
                    UpdateMaster = oclsBCOMasterUpdate.ReadBCOMaster(FileNamePath, ConnectionString)

                ElseIf Exch = "B" AndAlso ExchType = "I" Then
                    ' The ISIN load uses the same instance as the B/C branch, so both loads report
                    ' through the same four handlers below.
                    If IsNothing(oclsBCMasterUpdate) = True Then oclsBCMasterUpdate = New clsBCMasterUpdate
                    UpdateMaster = oclsBCMasterUpdate.ReadBCISIN(FileNamePath, ConnectionString)

                ElseIf Exch = "B" AndAlso ExchType = "U" Then
                    If IsNothing(oclsBSE_CUMasterUpdate) = True Then oclsBSE_CUMasterUpdate = New clsBSE_CUMasterUpdate
                    UpdateMaster = oclsBSE_CUMasterUpdate.ReadMaster(FileNamePath, ConnectionString)

                ElseIf Exch = "N" AndAlso ExchType = "C" Then
                    If IsNothing(oclsNCMasterUpdate) = True Then oclsNCMasterUpdate = New clsNCMasterUpdate
                    UpdateMaster = oclsNCMasterUpdate.ReadCMMaster(FileNamePath, ConnectionString)

                ElseIf Exch = "N" AndAlso ExchType = "D" Then
                    If IsNothing(oclsNDMasterUpdate) = True Then oclsNDMasterUpdate = New clsNDMasterUpdate
                    UpdateMaster = oclsNDMasterUpdate.ReadFNOMaster(FileNamePath, ConnectionString)

                ElseIf Exch = "N" AndAlso ExchType = "UP" Then
                    ' N/UP and the N/UD branch below share this currency updater but call
                    ' different read methods.
                    If IsNothing(oclsNCurrMasterUpdate) = True Then oclsNCurrMasterUpdate = New clsNCurrMasterUpdate
                    UpdateMaster = oclsNCurrMasterUpdate.ReadNCUPMaster(FileNamePath, ConnectionString)

                ElseIf Exch = "N" AndAlso ExchType = "UD" Then
                    If IsNothing(oclsNCurrMasterUpdate) = True Then oclsNCurrMasterUpdate = New clsNCurrMasterUpdate
                    UpdateMaster = oclsNCurrMasterUpdate.ReadNCUCMaster(FileNamePath, ConnectionString)

                ElseIf Exch = "M" AndAlso ExchType = "U" Then
                    If IsNothing(oclsMCX_CUMasterUpdate) = True Then oclsMCX_CUMasterUpdate = New clsMCX_CUMasterUpdate
                    UpdateMaster = oclsMCX_CUMasterUpdate.ReadMaster(FileNamePath, ConnectionString)

                ElseIf Exch = "M" AndAlso ExchType = "X" Then
                    If IsNothing(oclsMCXMasterUpdate) = True Then oclsMCXMasterUpdate = New clsMCXMasterUpdate
                    UpdateMaster = oclsMCXMasterUpdate.ReadMaster(FileNamePath, ConnectionString)

                ElseIf Exch = "M" AndAlso ExchType = "P" Then
                    If IsNothing(oclsMCXScripMaster) = True Then oclsMCXScripMaster = New clsMCXScripMaster
                    UpdateMaster = oclsMCXScripMaster.ReadMaster(FileNamePath, ConnectionString)

                ElseIf Exch = "N" AndAlso ExchType = "X" Then
                    If (objNXMasterUpdate Is Nothing) Then objNXMasterUpdate = New clsNXMasterUpdate
                    UpdateMaster = objNXMasterUpdate.ReadNCDEXMaster(FileNamePath, ConnectionString)


                ElseIf Exch = "I" AndAlso ExchType = "M" Then
                    If (objIMMasterUpdate Is Nothing) Then objIMMasterUpdate = New clsIMMasterUpdate
                    UpdateMaster = objIMMasterUpdate.ReadICEXMaster(FileNamePath, ConnectionString)


                ElseIf Exch = "N" AndAlso ExchType = "S" Then
                    If IsNothing(oclsNSELMasterUpdate) = True Then oclsNSELMasterUpdate = New clsNSELMasterUpdate
                    UpdateMaster = oclsNSELMasterUpdate.ReadNSELMaster(FileNamePath, ConnectionString)


                ElseIf Exch = "M" AndAlso ExchType = "C" Then
                    If IsNothing(oclsMCXSXCASHMasterUpdate) = True Then oclsMCXSXCASHMasterUpdate = New clsMCXSXCASHMasterUpdate
                    UpdateMaster = oclsMCXSXCASHMasterUpdate.ReadMaster(FileNamePath, ConnectionString)

                ElseIf Exch = "M" AndAlso ExchType = "D" Then
                    If IsNothing(oclsMCXSXFNOMasterUpdate) = True Then oclsMCXSXFNOMasterUpdate = New clsMCXSXFNOMasterUpdate
                    UpdateMaster = oclsMCXSXFNOMasterUpdate.ReadMaster(FileNamePath, ConnectionString)

                ElseIf (Exch = "B" OrElse Exch = "N") AndAlso (ExchType = "M" OrElse ExchType = "G") Then
                    If IsNothing(oclsCommonMasterUpdate) = True Then oclsCommonMasterUpdate = New clsCommonMasterUpdate
                    ' This is the only call that passes seg, so the common updater can raise
                    ' events that already carry the segment context.
                    UpdateMaster = oclsCommonMasterUpdate.ReadMaster(FileNamePath, ConnectionString, seg)

                End If
            Else
                ' The raw fields m_sExch and m_sExchType are sent, not the properties, so they are
                ' empty if the codes came only from the getters' fallback on seg.
                RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, objResponse.Msg)
                ' Storing the message lets a caller that checks the False return read the reason
                ' without handling the event.
                Msg = objResponse.Msg
            End If
        Catch ex As Exception
            ' If an updater call throws, its assignment is never reached, so the function returns
            ' its default False; Msg is not updated on this path.
            ClassLibrary.mdlCommon.ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Returns the stored code, or derives one from seg when the stored code is empty. The seg
    ''' setter normally fills the stored code, so the fallback applies when seg was never set or
    ''' Exch was cleared afterwards.
    ''' </summary>
    Public Property Exch() As String
        Get
            ' IIf evaluates both branches, so GetExch(seg) runs on every read even when the stored
            ' code is used. A Nothing field compares equal to an empty string in Visual Basic, so
            ' it also takes the fallback.
            Return IIf(m_sExch = "", xHawkEyeStructures.Custom.GetExch(seg), m_sExch).ToString()
        End Get
        Set(sValue As String)
            ' A plain assignment; a later seg assignment overwrites this value.
            m_sExch = sValue
        End Set
    End Property

    Public Property ExchType() As String
        Get
            ' Follows the same pattern as Exch: GetExchType is always called, and its result is
            ' used only when the stored type is empty or Nothing.
            Return IIf(m_sExchType = "", xHawkEyeStructures.Custom.GetExchType(seg), m_sExchType).ToString()
        End Get
        Set(sValue As String)
            m_sExchType = sValue
        End Set
    End Property

    ''' <summary>
    ''' Passed unchanged to the selected updater's read method; CanUpdateMaster rejects only an
    ''' empty value.
    ''' </summary>
    Public Property FileNamePath() As String
        Get
            Return m_sFileNamePath
        End Get
        Set(sValue As String)
            m_sFileNamePath = sValue
        End Set
    End Property

    ''' <summary>
    ''' Used twice: CanUpdateMaster opens a test connection with it, then the updater receives the
    ''' same string.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return m_sConnectionString
        End Get
        Set(sValue As String)
            m_sConnectionString = sValue
        End Set
    End Property

    ''' <summary>
    ''' Not validated and not used for dispatch. It is echoed in every event this class raises,
    ''' except those relayed from the common updater, which carry the key from their own arguments.
    ''' </summary>
    Public Property Key() As String
        Get
            Return m_sKey
        End Get
        Set(sValue As String)
            m_sKey = sValue
        End Set
    End Property

    ''' <summary>
    ''' Overwritten by each started handler, so after a load it holds that load's approximate count
    ''' rather than a value set by the caller.
    ''' </summary>
    Public Property TotRecs() As Long
        Get
            Return m_lngTotRecs
        End Get
        Set(lngValue As Long)
            m_lngTotRecs = lngValue
        End Set
    End Property

    ''' <summary>
    ''' UpdateMaster sets this only on validation failure, and a later successful call does not
    ''' clear it.
    ''' </summary>
    Public Property Msg() As String
        Get
            Return m_sMSG
        End Get
        Set(sValue As String)
            m_sMSG = sValue
        End Set
    End Property

    ''' <summary>
    ''' Setting the segment also resets both stored codes from it, so set seg first and Exch or
    ''' ExchType afterwards if you want to override them.
    ''' </summary>
    Public Property seg() As xHawkEyeStructures.Custom.ExchSegment
        Get
            Return m_Seg
        End Get
        Set(value As xHawkEyeStructures.Custom.ExchSegment)
            m_Seg = value
            ' These two assignments are what let the later Exch and ExchType getters return
            ' segment-derived codes without using the fallback.
            m_sExch = xHawkEyeStructures.Custom.GetExch(value)
            m_sExchType = xHawkEyeStructures.Custom.GetExchType(value)
        End Set
    End Property

    ''' <summary>
    ''' The handlers from here on share one pattern: add this object's segment, codes and key to the
    ''' updater's payload, raise the matching public event, and log any exception, so a failing
    ''' subscriber's exception is not passed back into the updater. This group serves the instance
    ''' used by both the B/C and B/I branches.
    ''' </summary>
    Private Sub oclsBCMasterUpdate_ErrorUpdatingMaster(sMsg As String) Handles oclsBCMasterUpdate.ErrorUpdatingMaster
        Try
            RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, sMsg)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Fires when the B/C or B/I updater starts; the count it reports becomes the total for later
    ''' increments.
    ''' </summary>
    Private Sub oclsBCMasterUpdate_UpdatingMasterStarted(iApproxRecs As Long) Handles oclsBCMasterUpdate.UpdatingMasterStarted
        Try
            ' The count is stored before the event is raised, so even if a subscriber throws, the
            ' following increment events still see this total.
            m_lngTotRecs = iApproxRecs
            RaiseEvent StartProcess(seg, m_sExch, m_sExchType, m_sKey, iApproxRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' For example, after a start that reports 5000 and an increment of 250, subscribers receive
    ''' Increment with nVal 250 and iTotRecs 5000.
    ''' </summary>
    Private Sub oclsBCMasterUpdate_IncrementCounter(nVal As Long) Handles oclsBCMasterUpdate.IncrementCounter
        Try
            RaiseEvent Increment(seg, m_sExch, m_sExchType, m_sKey, nVal, m_lngTotRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Completion carries no data of its own, only the context.
    ''' </summary>
    Private Sub oclsBCMasterUpdate_UpdatingMasterComplete() Handles oclsBCMasterUpdate.UpdatingMasterComplete
        Try
            RaiseEvent EndProcess(seg, m_sExch, m_sExchType, m_sKey)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same relay for the updater built by the B/N branch, which calls ReadBCMaster on a different
    ''' class from the B/C branch.
    ''' </summary>
    Private Sub oclsBCMasterUpdateNew_ErrorUpdatingMaster(sMsg As String) Handles oclsBCMasterUpdateNew.ErrorUpdatingMaster
        Try
            RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, sMsg)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Its approximate count replaces any total left by an earlier load on this object.
    ''' </summary>
    Private Sub oclsBCMasterUpdateNew_UpdatingMasterStarted(iApproxRecs As Long) Handles oclsBCMasterUpdateNew.UpdatingMasterStarted
        Try
            m_lngTotRecs = iApproxRecs
            RaiseEvent StartProcess(seg, m_sExch, m_sExchType, m_sKey, iApproxRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reports against the total set by this updater's own start event, unless another updater's
    ''' start ran in between.
    ''' </summary>
    Private Sub oclsBCMasterUpdateNew_IncrementCounter(nVal As Long) Handles oclsBCMasterUpdateNew.IncrementCounter
        Try
            RaiseEvent Increment(seg, m_sExch, m_sExchType, m_sKey, nVal, m_lngTotRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsBCMasterUpdateNew_UpdatingMasterComplete() Handles oclsBCMasterUpdateNew.UpdatingMasterComplete
        Try
            RaiseEvent EndProcess(seg, m_sExch, m_sExchType, m_sKey)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Relays for the B/D updater, whose read method is ReadBCDetails.
    ''' </summary>
    Private Sub oclsBDMasterUpdate_ErrorUpdatingMaster(sMsg As String) Handles oclsBDMasterUpdate.ErrorUpdatingMaster
        Try
            RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, sMsg)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsBDMasterUpdate_UpdatingMasterStarted(iApproxRecs As Long) Handles oclsBDMasterUpdate.UpdatingMasterStarted
        Try
            m_lngTotRecs = iApproxRecs
            RaiseEvent StartProcess(seg, m_sExch, m_sExchType, m_sKey, iApproxRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsBDMasterUpdate_IncrementCounter(nVal As Long) Handles oclsBDMasterUpdate.IncrementCounter
        Try
            RaiseEvent Increment(seg, m_sExch, m_sExchType, m_sKey, nVal, m_lngTotRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub


    Private Sub oclsBDMasterUpdate_UpdatingMasterComplete() Handles oclsBDMasterUpdate.UpdatingMasterComplete
        Try
            RaiseEvent EndProcess(seg, m_sExch, m_sExchType, m_sKey)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Relays for the N/C updater, whose read method is ReadCMMaster.
    ''' </summary>
    Private Sub oclsNCMasterUpdate_ErrorUpdatingMaster(sMsg As String) Handles oclsNCMasterUpdate.ErrorUpdatingMaster
        Try
            RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, sMsg)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsNCMasterUpdate_UpdatingMasterStarted(iApproxRecs As Long) Handles oclsNCMasterUpdate.UpdatingMasterStarted
        Try
            m_lngTotRecs = iApproxRecs
            RaiseEvent StartProcess(seg, m_sExch, m_sExchType, m_sKey, iApproxRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsNCMasterUpdate_IncrementCounter(nVal As Long) Handles oclsNCMasterUpdate.IncrementCounter
        Try
            RaiseEvent Increment(seg, m_sExch, m_sExchType, m_sKey, nVal, m_lngTotRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsNCMasterUpdate_UpdatingMasterComplete() Handles oclsNCMasterUpdate.UpdatingMasterComplete
        Try
            RaiseEvent EndProcess(seg, m_sExch, m_sExchType, m_sKey)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' One set of handlers serves both N/UP and N/UD, since those branches share this instance. The
    ''' events do not say which read method is running, though the stored type passed with them does
    ''' when it is set.
    ''' </summary>
    Private Sub oclsNCurrMasterUpdate_ErrorUpdatingMaster(sMsg As String) Handles oclsNCurrMasterUpdate.ErrorUpdatingMaster
        Try
            RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, sMsg)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsNCurrMasterUpdate_UpdatingMasterStarted(iApproxRecs As Long) Handles oclsNCurrMasterUpdate.UpdatingMasterStarted
        Try
            m_lngTotRecs = iApproxRecs
            RaiseEvent StartProcess(seg, m_sExch, m_sExchType, m_sKey, iApproxRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsNCurrMasterUpdate_IncrementCounter(nVal As Long) Handles oclsNCurrMasterUpdate.IncrementCounter
        Try
            RaiseEvent Increment(seg, m_sExch, m_sExchType, m_sKey, nVal, m_lngTotRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsNCurrMasterUpdate_UpdatingMasterComplete() Handles oclsNCurrMasterUpdate.UpdatingMasterComplete
        Try
            RaiseEvent EndProcess(seg, m_sExch, m_sExchType, m_sKey)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Relays for the N/D updater, whose read method is ReadFNOMaster.
    ''' </summary>
    Private Sub oclsNDMasterUpdate_ErrorUpdatingMaster(sMsg As String) Handles oclsNDMasterUpdate.ErrorUpdatingMaster
        Try
            RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, sMsg)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsNDMasterUpdate_UpdatingMasterStarted(iApproxRecs As Long) Handles oclsNDMasterUpdate.UpdatingMasterStarted
        Try
            m_lngTotRecs = iApproxRecs
            RaiseEvent StartProcess(seg, m_sExch, m_sExchType, m_sKey, iApproxRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsNDMasterUpdate_IncrementCounter(nVal As Long) Handles oclsNDMasterUpdate.IncrementCounter
        Try
            RaiseEvent Increment(seg, m_sExch, m_sExchType, m_sKey, nVal, m_lngTotRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsNDMasterUpdate_UpdatingMasterComplete() Handles oclsNDMasterUpdate.UpdatingMasterComplete
        Try
            RaiseEvent EndProcess(seg, m_sExch, m_sExchType, m_sKey)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Relays for the M/X updater. The method names carry a doubled prefix, but only the Handles
    ''' clause decides which instance they listen to.
    ''' </summary>
    Private Sub oclsclsMCXMasterUpdate_ErrorUpdatingMaster(sMsg As String) Handles oclsMCXMasterUpdate.ErrorUpdatingMaster
        Try
            RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, sMsg)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' In this group the increment handler is declared before the start handler; declaration order
    ''' does not affect when handlers run.
    ''' </summary>
    Private Sub oclsclsMCXMasterUpdate_IncrementCounter(nVal As Long) Handles oclsMCXMasterUpdate.IncrementCounter
        Try
            RaiseEvent Increment(seg, m_sExch, m_sExchType, m_sKey, nVal, m_lngTotRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsclsMCXMasterUpdate_UpdatingMasterComplete() Handles oclsMCXMasterUpdate.UpdatingMasterComplete
        Try
            RaiseEvent EndProcess(seg, m_sExch, m_sExchType, m_sKey)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsclsMCXMasterUpdate_UpdatingMasterStarted(iApproxRecs As Long) Handles oclsMCXMasterUpdate.UpdatingMasterStarted
        Try
            m_lngTotRecs = iApproxRecs
            RaiseEvent StartProcess(seg, m_sExch, m_sExchType, m_sKey, iApproxRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Relays for the M/P updater created in UpdateMaster.
    ''' </summary>
    Private Sub oclsMCXScripMaster_ErrorUpdatingMaster(sMsg As String) Handles oclsMCXScripMaster.ErrorUpdatingMaster
        Try
            RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, sMsg)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsMCXScripMaster_IncrementCounter(nVal As Long) Handles oclsMCXScripMaster.IncrementCounter
        Try
            RaiseEvent Increment(seg, m_sExch, m_sExchType, m_sKey, nVal, m_lngTotRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsMCXScripMaster_UpdatingMasterComplete() Handles oclsMCXScripMaster.UpdatingMasterComplete
        Try
            RaiseEvent EndProcess(seg, m_sExch, m_sExchType, m_sKey)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsMCXScripMaster_UpdatingMasterStarted(iApproxRecs As Long) Handles oclsMCXScripMaster.UpdatingMasterStarted
        Try
            m_lngTotRecs = iApproxRecs
            RaiseEvent StartProcess(seg, m_sExch, m_sExchType, m_sKey, iApproxRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Relays for the M/U updater; as in the M/X group, the method names play no part in the
    ''' wiring.
    ''' </summary>
    Private Sub oclsclsMCX_CUMasterUpdate_ErrorUpdatingMaster(sMsg As String) Handles oclsMCX_CUMasterUpdate.ErrorUpdatingMaster
        Try
            RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, sMsg)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsclsMCX_CUMasterUpdate_IncrementCounter(nVal As Long) Handles oclsMCX_CUMasterUpdate.IncrementCounter
        Try
            RaiseEvent Increment(seg, m_sExch, m_sExchType, m_sKey, nVal, m_lngTotRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsclsMCX_CUMasterUpdate_UpdatingMasterComplete() Handles oclsMCX_CUMasterUpdate.UpdatingMasterComplete
        Try
            RaiseEvent EndProcess(seg, m_sExch, m_sExchType, m_sKey)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsclsMCX_CUMasterUpdate_UpdatingMasterStarted(iApproxRecs As Long) Handles oclsMCX_CUMasterUpdate.UpdatingMasterStarted
        Try
            m_lngTotRecs = iApproxRecs
            RaiseEvent StartProcess(seg, m_sExch, m_sExchType, m_sKey, iApproxRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Relays for the I/M updater, whose read method is ReadICEXMaster.
    ''' </summary>
    Private Sub objIMMasterUpdate_ErrorUpdatingMaster(sMsg As String) Handles objIMMasterUpdate.ErrorUpdatingMaster
        Try
            RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, sMsg)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub objIMMasterUpdate_UpdatingMasterStarted(iApproxRecs As Long) Handles objIMMasterUpdate.UpdatingMasterStarted
        Try
            m_lngTotRecs = iApproxRecs
            RaiseEvent StartProcess(seg, m_sExch, m_sExchType, m_sKey, iApproxRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub objIMMasterUpdate_IncrementCounter(nVal As Long) Handles objIMMasterUpdate.IncrementCounter
        Try
            RaiseEvent Increment(seg, m_sExch, m_sExchType, m_sKey, nVal, m_lngTotRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub objIMMasterUpdate_UpdatingMasterComplete() Handles objIMMasterUpdate.UpdatingMasterComplete
        Try
            RaiseEvent EndProcess(seg, m_sExch, m_sExchType, m_sKey)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Relays for the N/X updater, whose read method is ReadNCDEXMaster.
    ''' </summary>
    Private Sub objNXMasterUpdate_ErrorUpdatingMaster(sMsg As String) Handles objNXMasterUpdate.ErrorUpdatingMaster
        Try
            RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, sMsg)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub objNXMasterUpdate_UpdatingMasterStarted(iApproxRecs As Long) Handles objNXMasterUpdate.UpdatingMasterStarted
        Try
            m_lngTotRecs = iApproxRecs
            RaiseEvent StartProcess(seg, m_sExch, m_sExchType, m_sKey, iApproxRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub objNXMasterUpdate_IncrementCounter(nVal As Long) Handles objNXMasterUpdate.IncrementCounter
        Try
            RaiseEvent Increment(seg, m_sExch, m_sExchType, m_sKey, nVal, m_lngTotRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub objNXMasterUpdate_UpdatingMasterComplete() Handles objNXMasterUpdate.UpdatingMasterComplete
        Try
            RaiseEvent EndProcess(seg, m_sExch, m_sExchType, m_sKey)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Relays for the B/F updater, whose read method is ReadBFMaster.
    ''' </summary>
    Private Sub oclsBFMasterUpdate_ErrorUpdatingMaster(sMsg As String) Handles oclsBFMasterUpdate.ErrorUpdatingMaster
        Try
            RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, sMsg)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsBFMasterUpdate_UpdatingMasterStarted(iApproxRecs As Long) Handles oclsBFMasterUpdate.UpdatingMasterStarted
        Try
            m_lngTotRecs = iApproxRecs
            RaiseEvent StartProcess(seg, m_sExch, m_sExchType, m_sKey, iApproxRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsBFMasterUpdate_IncrementCounter(nVal As Long) Handles oclsBFMasterUpdate.IncrementCounter
        Try
            RaiseEvent Increment(seg, m_sExch, m_sExchType, m_sKey, nVal, m_lngTotRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsBFMasterUpdate_UpdatingMasterComplete() Handles oclsBFMasterUpdate.UpdatingMasterComplete
        Try
            RaiseEvent EndProcess(seg, m_sExch, m_sExchType, m_sKey)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Relays for the B/O updater, whose read method is ReadBCOMaster.
    ''' </summary>
    Private Sub oclsBCOMasterUpdate_ErrorUpdatingMaster(sMsg As String) Handles oclsBCOMasterUpdate.ErrorUpdatingMaster
        Try
            RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, sMsg)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsBCOMasterUpdate_UpdatingMasterStarted(iApproxRecs As Long) Handles oclsBCOMasterUpdate.UpdatingMasterStarted
        Try
            m_lngTotRecs = iApproxRecs
            RaiseEvent StartProcess(seg, m_sExch, m_sExchType, m_sKey, iApproxRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsBCOMasterUpdate_IncrementCounter(nVal As Long) Handles oclsBCOMasterUpdate.IncrementCounter
        Try
            RaiseEvent Increment(seg, m_sExch, m_sExchType, m_sKey, nVal, m_lngTotRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsBCOMasterUpdate_UpdatingMasterComplete() Handles oclsBCOMasterUpdate.UpdatingMasterComplete
        Try
            RaiseEvent EndProcess(seg, m_sExch, m_sExchType, m_sKey)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Relays for the N/S updater, whose read method is ReadNSELMaster.
    ''' </summary>
    Private Sub oclsNSELMasterUpdate_ErrorUpdatingMaster(sMsg As String) Handles oclsNSELMasterUpdate.ErrorUpdatingMaster
        Try
            RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, sMsg)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsNSELMasterUpdate_UpdatingMasterStarted(iApproxRecs As Long) Handles oclsNSELMasterUpdate.UpdatingMasterStarted
        Try
            m_lngTotRecs = iApproxRecs
            RaiseEvent StartProcess(seg, m_sExch, m_sExchType, m_sKey, iApproxRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsNSELMasterUpdate_IncrementCounter(nVal As Long) Handles oclsNSELMasterUpdate.IncrementCounter
        Try
            RaiseEvent Increment(seg, m_sExch, m_sExchType, m_sKey, nVal, m_lngTotRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsNSELMasterUpdate_UpdatingMasterComplete() Handles oclsNSELMasterUpdate.UpdatingMasterComplete
        Try
            RaiseEvent EndProcess(seg, m_sExch, m_sExchType, m_sKey)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Relays for the M/C updater created in UpdateMaster.
    ''' </summary>
    Private Sub oclsMCXSXCASHMasterUpdate_ErrorUpdatingMaster(sMsg As String) Handles oclsMCXSXCASHMasterUpdate.ErrorUpdatingMaster
        Try
            RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, sMsg)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsMCXSXCASHMasterUpdate_UpdatingMasterStarted(iApproxRecs As Long) Handles oclsMCXSXCASHMasterUpdate.UpdatingMasterStarted
        Try
            m_lngTotRecs = iApproxRecs
            RaiseEvent StartProcess(seg, m_sExch, m_sExchType, m_sKey, iApproxRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsMCXSXCASHMasterUpdate_IncrementCounter(nVal As Long) Handles oclsMCXSXCASHMasterUpdate.IncrementCounter
        Try
            RaiseEvent Increment(seg, m_sExch, m_sExchType, m_sKey, nVal, m_lngTotRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsMCXSXCASHMasterUpdate_UpdatingMasterComplete() Handles oclsMCXSXCASHMasterUpdate.UpdatingMasterComplete
        Try
            RaiseEvent EndProcess(seg, m_sExch, m_sExchType, m_sKey)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Relays for the M/D updater created in UpdateMaster.
    ''' </summary>
    Private Sub oclsMCXSXFNOMasterUpdate_ErrorUpdatingMaster(sMsg As String) Handles oclsMCXSXFNOMasterUpdate.ErrorUpdatingMaster
        Try
            RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, sMsg)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsMCXSXFNOMasterUpdate_UpdatingMasterStarted(iApproxRecs As Long) Handles oclsMCXSXFNOMasterUpdate.UpdatingMasterStarted
        Try
            m_lngTotRecs = iApproxRecs
            RaiseEvent StartProcess(seg, m_sExch, m_sExchType, m_sKey, iApproxRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsMCXSXFNOMasterUpdate_IncrementCounter(nVal As Long) Handles oclsMCXSXFNOMasterUpdate.IncrementCounter
        Try
            RaiseEvent Increment(seg, m_sExch, m_sExchType, m_sKey, nVal, m_lngTotRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsMCXSXFNOMasterUpdate_UpdatingMasterComplete() Handles oclsMCXSXFNOMasterUpdate.UpdatingMasterComplete
        Try
            RaiseEvent EndProcess(seg, m_sExch, m_sExchType, m_sKey)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Relays for the B/U updater created in UpdateMaster.
    ''' </summary>
    Private Sub oclsBSE_CUMasterUpdate_ErrorUpdatingMaster(sMsg As String) Handles oclsBSE_CUMasterUpdate.ErrorUpdatingMaster
        Try
            RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, sMsg)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsBSE_CUMasterUpdate_IncrementCounter(nVal As Long) Handles oclsBSE_CUMasterUpdate.IncrementCounter
        Try
            RaiseEvent Increment(seg, m_sExch, m_sExchType, m_sKey, nVal, m_lngTotRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsBSE_CUMasterUpdate_UpdatingMasterComplete() Handles oclsBSE_CUMasterUpdate.UpdatingMasterComplete
        Try
            RaiseEvent EndProcess(seg, m_sExch, m_sExchType, m_sKey)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsBSE_CUMasterUpdate_UpdatingMasterStarted(iApproxRecs As Long) Handles oclsBSE_CUMasterUpdate.UpdatingMasterStarted
        Try
            m_lngTotRecs = iApproxRecs
            RaiseEvent StartProcess(seg, m_sExch, m_sExchType, m_sKey, iApproxRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The common updater supplies its own segment, codes and key, and these parameters shadow the
    ''' class members with the same names. Here Seg, Exch and ExchType are the arguments, and m_sKey
    ''' is the argument, not the field. Renaming one of these parameters would silently switch the
    ''' reference to this object's own value.
    ''' </summary>
    Private Sub oclsCommonMasterUpdate_ErrorUpdatingMaster(Seg As xHawkEyeStructures.Custom.ExchSegment, Exch As String, ExchType As String, m_sKey As String, sMsg As String) Handles oclsCommonMasterUpdate.ErrorUpdatingMaster
        Try
            RaiseEvent ErrorUpdatingMaster(Seg, Exch, ExchType, m_sKey, sMsg)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsCommonMasterUpdate_UpdatingMasterStarted(Seg As xHawkEyeStructures.Custom.ExchSegment, Exch As String, ExchType As String, m_sKey As String, iApproxRecs As Long) Handles oclsCommonMasterUpdate.UpdatingMasterStarted
        Try
            ' m_lngTotRecs has no matching parameter, so this still writes the shared field that
            ' the increment handler below reads.
            m_lngTotRecs = iApproxRecs
            RaiseEvent StartProcess(Seg, Exch, ExchType, m_sKey, iApproxRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsCommonMasterUpdate_IncrementCounter(Seg As xHawkEyeStructures.Custom.ExchSegment, Exch As String, ExchType As String, m_sKey As String, nVal As Long) Handles oclsCommonMasterUpdate.IncrementCounter
        Try
            ' The total comes from this object's field, while the other context values come from
            ' the event arguments.
            RaiseEvent Increment(Seg, Exch, ExchType, m_sKey, nVal, m_lngTotRecs)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Private Sub oclsCommonMasterUpdate_UpdatingMasterComplete(Seg As xHawkEyeStructures.Custom.ExchSegment, Exch As String, ExchType As String, m_sKey As String) Handles oclsCommonMasterUpdate.UpdatingMasterComplete
        Try
            ' Passes the updater's own context through unchanged.
            RaiseEvent EndProcess(Seg, Exch, ExchType, m_sKey)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
End Class
