' Business logic for utility requests: payment requests with cheque images, circular uploads with
' attached files, JV entries and journals, plus lookup lists of circular types and reasons. Each
' public method either builds an inline SQL statement or fills a stored-procedure command through
' clsADO against ConnectionString. It reports the outcome in a FuncResponse whose bStatus and Msg
' tell the caller what happened, and lookups also place their DataTable in oRetObject. Saves that
' carry binary data run in two stages: the serial number returned by the insert procedure keys a
' second step, which joins ArrayList chunks into one byte array and stores it. The accept/reject
' methods share one shape: status 1 or 2 picks the message verb, and an UPDATE stamps ClearedBy
' and the clearing times. Every method catches its own exceptions, logs them through ErrorLog and
' returns a failed response instead of throwing.
Imports xHawkEyeStructures
Imports ClassLibrary
Imports ClassLibrary.mdlStructure
Imports System.IO
Imports ClassLibrary.mdlCommon
Partial Public Class clsBusLogic
    Inherits clsLimit

#Region "Clear Payment Request"

    ''' <summary>
    ''' Sets the status of one PaymentUtilityTransaction row chosen by iPUSrNo. Status 1 reads
    ''' "Accept" and 2 reads "Reject". Any other value still runs the UPDATE, but the verb stays
    ''' empty, so the message becomes "Payment Request  Successfully".
    ''' </summary>
    Public Function ClearPaymentReq(ByVal stPayUtilStruct As clsUtilityStructures.PaymentUtility) As FuncResponse
        Dim stRes As New FuncResponse
        Dim iStatus As Integer
        Dim Message As String
        Dim sQuery As String
        Dim clsADO As clsADO
        Try
            iStatus = stPayUtilStruct.Status
            Message = ""
            ' Single quotes in ClearedBy are doubled so a name such as a'b stays inside the SQL
            ' literal as a''b. The integer status is concatenated unquoted, while PUSrNo is
            ' compared as a quoted string.
            sQuery = "UPDATE PaymentUtilityTransaction SET StatusId=" & iStatus & ",ClearedBy='" & stPayUtilStruct.ClearedBy.Trim.Replace("'", "''") & "',ClearedOn=dbo.dton(getdate()),UpdatedOn=dbo.dton(getdate()) WHERE PUSrNo='" & stPayUtilStruct.iPUSrNo & "'"
            If iStatus = 1 Then
                Message = "Accept"
            ElseIf iStatus = 2 Then
                Message = "Reject"
            End If
            'Save Payment request details into database
            clsADO = New clsADO
            ' The outcome is whatever clsADO.ExecuteNonQuery reports, and the message text is
            ' built from the verb chosen above.
            stRes.bStatus = clsADO.ExecuteNonQuery(sQuery, ConnectionString)
            If stRes.bStatus Then
                stRes.Msg = "Payment Request " & Message & " Successfully"
            Else
                stRes.Msg = "Failed to " & Message & " Payment Request"
            End If
        Catch ex As Exception
            ' Any exception, including a Nothing ClearedBy hitting Trim, ends here with a generic
            ' failure message.
            ErrorLog(ex)
            stRes.bStatus = False
            stRes.Msg = "Failed to Process request"
        End Try
        Return stRes
    End Function

#End Region
#Region "Payment Request"
    ''' <summary>
    ''' Save Payment Request in Database
    ''' </summary>
    Public Function SavePaymentRequestwithChq(ByVal stPayUtilStruct As clsUtilityStructures.PaymentUtility, ByVal ChequeImageData As ArrayList) As FuncResponse
        ' ClearedBy and ClearedOn are declared but the save below does not pass them.
        Dim stRes As New FuncResponse
        Dim ClearedBy As String = ""
        Dim ClearedOn As String = ""
        Try
            stRes.bStatus = False
            Dim oclsADO As New clsADO
            ' The procedure is expected to return a row with an iPSrNo column. That serial number
            ' becomes the key under which AddChequeImage stores the cheque bytes.
            oclsADO.BuildNewSQLCommand("Proc_Util_SavePayReq")
            oclsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@PUId", stPayUtilStruct.iPUId, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@PartyName", stPayUtilStruct.PartyName.Trim, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.Money, "@PUAmount", stPayUtilStruct.PUAmount, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@DtOfPayment", stPayUtilStruct.DtOfPayment, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ReqBy", stPayUtilStruct.ReqBy.Trim, ParameterDirection.Input)

            Dim oRetDt As DataTable = oclsADO.GetDataTableFromSP(ConnectionString)
            Dim iPSrNo As Long = 0
            ' A Nothing or empty result table leaves bStatus False, so the image step is skipped
            ' and the failure message is returned.
            If Not IsNothing(oRetDt) AndAlso oRetDt.Rows.Count > 0 Then
                stRes.bStatus = True
                iPSrNo = oRetDt.Rows(0)("iPSrNo")
            End If
            If stRes.bStatus Then
                ' A Nothing image list saves the request alone and still counts as success.
                If Not IsNothing(ChequeImageData) Then
                    Dim ostFuncRes As FuncResponse = AddChequeImage(ChequeImageData, iPSrNo)
                    ' A failed image save turns the whole response into failure, even though the
                    ' request row has already been written by the procedure.
                    stRes.bStatus = ostFuncRes.bStatus
                End If
            End If
            If stRes.bStatus Then
                stRes.Msg = "Payment Request Saved Successfully"
            Else
                stRes.Msg = "Failed to save Payment Request"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stRes.bStatus = False
            stRes.Msg = "Failed to Register Request"
        End Try

        Return stRes
    End Function

    ''' <summary>
    ''' Wraps SaveImage2DB's Boolean in a FuncResponse. Msg is set only when an exception reaches
    ''' this method, so a plain False from SaveImage2DB comes back with Msg unset.
    ''' </summary>
    Public Function AddChequeImage(ByVal ChequeImage As ArrayList, ByVal iPSrNo As Long) As FuncResponse
        Dim stRes As New FuncResponse
        Try
            stRes.bStatus = False
            Dim oclsAdo As New clsADO
            If SaveImage2DB(ChequeImage, iPSrNo) Then
                stRes.bStatus = True
            Else
                stRes.bStatus = False
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stRes.bStatus = False
            stRes.Msg = "Error saving cheque image"
        End Try

        Return stRes
    End Function

    ''' <summary>
    ''' Joins the chunked cheque image into one byte array and sends it to Proc_Util_ChqImage with
    ''' the request id. It returns the procedure's success flag, or False on any exception.
    ''' </summary>
    Private Function SaveImage2DB(ByVal ChequeImage As ArrayList, ByVal lReqID As Long) As Boolean
        Try
            Dim RetData As Boolean
            Dim nTotalLen As Integer
            Dim nLen As Integer
            Dim DataImage() As Byte = Nothing
            Dim oclsAdo As clsADO
            Dim sImgData As ChequeImage
            ' Each chunk contributes its first DataRange bytes, in list order. For example, ranges
            ' of 4000, 4000 and 1200 give running totals of 4000, 8000 and 9200, and copy offsets
            ' of 0, 4000 and 8000. Chunks with DataRange of zero or less are skipped.
            For i As Integer = 0 To ChequeImage.Count - 1
                ' Items are read as ChequeImage. An item of another type raises an exception,
                ' which is caught and returned as False.
                sImgData = ChequeImage.Item(i)
                nLen = sImgData.DataRange
                If nLen > 0 Then
                    nTotalLen += nLen
                    ' ReDim Preserve grows the buffer to the new total while keeping the bytes
                    ' already copied, so the next chunk lands right after them.
                    ReDim Preserve DataImage(0 To nTotalLen - 1)
                    Array.Copy(sImgData.ImageData, 0, DataImage, nTotalLen - nLen, sImgData.DataRange)
                End If

            Next

            ' When every chunk is empty, DataImage is still Nothing at this point and is passed as
            ' the @Image value as it stands.
            If Not IsNothing(ChequeImage) Then
                oclsAdo = New clsADO
                oclsAdo.BuildNewSQLCommand("Proc_Util_ChqImage")
                oclsAdo.AddParameterToSQLCommand(SqlDbType.BigInt, "@ReqId", lReqID, ParameterDirection.Input)
                oclsAdo.AddParameterToSQLCommand(SqlDbType.Image, "@Image", DataImage, ParameterDirection.Input)
                RetData = oclsAdo.ExecuteStoredProcedure(ConnectionString)
            Else
                RetData = True
            End If
            Return RetData
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function
#End Region
#Region "Circular Upload"
    ''' <summary>
    ''' Get Circular Types
    ''' </summary>
    Public Function GetCircularTypes() As FuncResponse
        ' Returns the CUId/CUType pairs for choosing a circular type. bStatus is True only when at
        ' least one row comes back. An empty table and a Nothing table produce different messages.
        Dim stRes As New FuncResponse
        Try
            stRes.bStatus = False
            Dim oDT As DataTable
            Dim clsADO As New clsADO
            Dim sQry As String
            ' NOLOCK lets the read proceed without waiting on locks, so it may include rows from
            ' transactions that are not yet committed.
            sQry = " SELECT CUId,CUType FROM Util_CircularMaster WITH (NOLOCK)"
            oDT = clsADO.GetDataTable(sQry, ConnectionString)
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    stRes.bStatus = True
                    stRes.Msg = ""
                    stRes.oRetObject = oDT
                Else
                    stRes.Msg = "No Circular Type found"
                End If
            Else
                stRes.Msg = "Unable to get Circular Type "
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stRes.bStatus = False
            stRes.Msg = "Failed to Process Request"
        End Try

        Return stRes
    End Function


    ''' <summary>
    ''' Overload that records a circular without file content. It succeeds only when the procedure
    ''' returns a row with a nonzero CUSrNo.
    ''' </summary>
    Public Function SaveCircularUpload(ByVal stCirUtil As clsUtilityStructures.CircularUtility) As FuncResponse
        Dim stRes As New FuncResponse
        Try
            Dim oclsADO As New clsADO
            oclsADO.BuildNewSQLCommand("Proc_Util_SaveCirUpload")
            ' @CUId is typed BigInt but is fed the trimmed CUType text, so CUType is expected to
            ' hold a numeric id.
            oclsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@CUId", stCirUtil.CUType.Trim, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@CUTitle", stCirUtil.CUTitle.Trim, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@CUDetails", stCirUtil.CUDetails, ParameterDirection.Input)
            ' The clearing user in ClearedBy is what gets stored as the requester.
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ReqBy", stCirUtil.ClearedBy.Trim, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FileName", stCirUtil.FileName.Trim, ParameterDirection.Input)

            Dim oRetDt As DataTable = oclsADO.GetDataTableFromSP(ConnectionString)
            Dim iCUSrNo As Long = 0
            If Not IsNothing(oRetDt) AndAlso oRetDt.Rows.Count > 0 Then
                stRes.bStatus = True
                iCUSrNo = oRetDt.Rows(0)("CUSrNo")
            End If
            ' A returned row whose CUSrNo is 0 still counts as failure here. The overload with
            ' file data does not make this check.
            If stRes.bStatus AndAlso iCUSrNo <> 0 Then

                stRes.Msg = "Circular Upload Saved Successfully"
            Else
                stRes.bStatus = False
                stRes.Msg = "Failed to save Circular Upload"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stRes.bStatus = False
            stRes.Msg = "Failed to Process request"
        End Try
        Return stRes
    End Function

    ''' <summary>
    ''' Overload that records the circular and then writes its file to disk. The file name is the
    ''' returned CUSrNo followed by FileName, so serial 57 with "notice.pdf" gives "57notice.pdf".
    ''' </summary>
    Public Function SaveCircularUpload(ByVal stCirUtil As clsUtilityStructures.CircularUtility, ByVal FileData As ArrayList) As FuncResponse
        Dim stRes As New FuncResponse

        Try
            Dim oclsADO As New clsADO
            oclsADO.BuildNewSQLCommand("Proc_Util_SaveCirUpload")
            oclsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@CUId", stCirUtil.CUType.Trim, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@CUTitle", stCirUtil.CUTitle.Trim, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@CUDetails", stCirUtil.CUDetails, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ReqBy", stCirUtil.ClearedBy.Trim, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@FileName", stCirUtil.FileName.Trim, ParameterDirection.Input)

            Dim oRetDt As DataTable = oclsADO.GetDataTableFromSP(ConnectionString)
            Dim iCUSrNo As Long = 0
            If Not IsNothing(oRetDt) AndAlso oRetDt.Rows.Count > 0 Then
                stRes.bStatus = True
                iCUSrNo = oRetDt.Rows(0)("CUSrNo")
            End If
            ' The file is written only after the row is saved. A failed write reports failure
            ' while the circular row remains.
            If stRes.bStatus Then
                ' A Nothing FileData skips the disk write and still returns success.
                If Not IsNothing(FileData) Then
                    Dim fres As FuncResponse = SaveFileData(FileData, iCUSrNo.ToString.Trim & stCirUtil.FileName.Trim)
                    stRes.bStatus = fres.bStatus
                End If
                If stRes.bStatus Then
                    stRes.Msg = "Circular Upload Saved Successfully"
                Else
                    stRes.Msg = "Failed to save Circular Upload"
                End If
            Else
                stRes.Msg = "Failed to save Circular Upload"

            End If

        Catch ex As Exception
            ErrorLog(ex)
            stRes.bStatus = False
            stRes.Msg = "Failed to Process request"
        End Try
        Return stRes
    End Function

    ''' <summary>
    ''' Joins file chunks using the same offset scheme as SaveImage2DB, with the same ChequeImage
    ''' chunk structure, then hands the bytes to Savefile. bStatus stays False if Savefile fails,
    ''' and Msg is then left unset.
    ''' </summary>
    Private Function SaveFileData(ByVal Filedata As ArrayList, ByVal sFileName As String) As FuncResponse
        Dim stRes As New FuncResponse
        Try
            Dim RetData As Boolean = False
            Dim nTotalLen As Integer
            Dim nLen As Integer
            Dim DataImage() As Byte = Nothing
            Dim sImgData As ChequeImage
            For i As Integer = 0 To Filedata.Count - 1
                sImgData = Filedata.Item(i)
                nLen = sImgData.DataRange
                If nLen > 0 Then
                    nTotalLen += nLen
                    ReDim Preserve DataImage(0 To nTotalLen - 1)
                    Array.Copy(sImgData.ImageData, 0, DataImage, nTotalLen - nLen, sImgData.DataRange)
                End If
            Next

            If Not IsNothing(Filedata) Then

                If Savefile(DataImage, sFileName) Then
                    stRes.bStatus = True
                Else
                    stRes.bStatus = False
                End If

            End If
        Catch ex As Exception
            ErrorLog(ex)
            stRes.bStatus = False
            ' The same message text as the cheque path is used here, even for circular files.
            stRes.Msg = "Error saving cheque image"
        End Try

        Return stRes
    End Function

    ''' <summary>
    ''' Writes the bytes to m_sFilePath joined with sFileName. It returns True after the write, and
    ''' False on refusal or any exception.
    ''' </summary>
    Private Function Savefile(ByVal Filedata() As Byte, ByVal sFileName As String) As Boolean
        Dim saveNewPath As String
        Try
            saveNewPath = (m_sFilePath & sFileName).Trim
            ' Appending "_" makes GetDirectoryName return the configured folder itself, even when
            ' m_sFilePath ends with a separator. For example, "C:\Files\" becomes "C:\Files\_",
            ' which gives "C:\Files".
            Dim sBaseDir As String = Path.GetDirectoryName(Path.GetFullPath((m_sFilePath & "_").Trim))
            Dim sTargetDir As String = Path.GetDirectoryName(Path.GetFullPath(saveNewPath))
            ' After full-path resolution, a name that contains a subfolder or ".." segments points
            ' at a different directory. In that case the method returns False without writing. The
            ' directories are compared ignoring case.
            If Not String.Equals(sBaseDir, sTargetDir, StringComparison.OrdinalIgnoreCase) Then
                Return False
            End If
            ' An existing file of the same name is deleted before writing, and a missing folder is
            ' created first.
            If System.IO.Directory.Exists(m_sFilePath) = True Then
                If System.IO.File.Exists(saveNewPath) = True Then
                    System.IO.File.Delete(saveNewPath)
                End If
            Else
                System.IO.Directory.CreateDirectory(m_sFilePath)
            End If
            ' A Nothing byte array (all chunks empty) makes WriteAllBytes throw, which is caught
            ' and returned as False.
            System.IO.File.WriteAllBytes(saveNewPath, Filedata)
            Return True
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function
#End Region

    Public Function GetReasons() As FuncResponse
        Dim stRes As New FuncResponse
        Try
            stRes.bStatus = False
            Dim oDT As DataTable
            Dim clsADO As New clsADO
            Dim sQry As String
            sQry = " SELECT ReasonId,ReasonDesc FROM Util_ReasonMaster WITH (NOLOCK)"
            oDT = clsADO.GetDataTable(sQry, ConnectionString)
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    stRes.bStatus = True
                    stRes.Msg = ""
                    stRes.oRetObject = oDT
                Else
                    stRes.Msg = "No reason found"
                End If
            Else
                stRes.Msg = "Unable to get reasons"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stRes.bStatus = False
            stRes.Msg = "Failed to Process Request"
        End Try

        Return stRes
    End Function

#Region "JV Entry"
    ''' <summary>
    ''' Save JV Entry 
    ''' </summary>
    Public Function SaveJVEntry(ByVal stJVUtilStruct As clsUtilityStructures.JVUtility) As FuncResponse
        ' Saves a JV entry through Proc_Util_SaveJVEntry. Success is exactly the procedure's
        ' execution result, and no row is read back.
        Dim stRes As New FuncResponse
        Try
            Dim oclsADO As New clsADO
            oclsADO.BuildNewSQLCommand("Proc_Util_SaveJVEntry")
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@clientCode", stJVUtilStruct.clientCode.Trim, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@DtOfPayment", stJVUtilStruct.DtOfPayment, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.Money, "@JVAmount", stJVUtilStruct.JVAmount, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@Remarks", stJVUtilStruct.Remarks.Trim, ParameterDirection.Input)
            ' The reason id goes over as SmallInt, and the payment and credit-range dates go over
            ' as BigInt values as they are held in the structure.
            oclsADO.AddParameterToSQLCommand(SqlDbType.SmallInt, "@Reason", stJVUtilStruct.iReasonId, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@DtCreditFrom", stJVUtilStruct.DtCreditFrom, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@DtCreditTo", stJVUtilStruct.DtCreditTo, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ReqBy", stJVUtilStruct.ReqBy.Trim, ParameterDirection.Input)

            stRes.bStatus = oclsADO.ExecuteStoredProcedure(ConnectionString)
            If stRes.bStatus Then
                stRes.Msg = "JV Saved Successfully"
            Else
                stRes.Msg = "Failed to save JV"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stRes.bStatus = False
            stRes.Msg = "Failed to Process request"
        End Try
        Return stRes
    End Function


#End Region
    ''' <summary>
    '''  Accept Reject JV 
    ''' </summary>
    Public Function AccRejJV(ByVal stJVUtilStruct As clsUtilityStructures.JVUtility) As FuncResponse
        ' Sets the status of one Util_JVTransaction row chosen by iJVSrNo. Any status other than 0
        ' drops the row from GetJV's pending list.
        Dim stRes As New FuncResponse
        Try
            Dim iStatus As Integer
            Dim sMessage As String
            Dim sQuery As String
            Dim clsADO As clsADO
            iStatus = stJVUtilStruct.iStatusID
            sMessage = ""
            ' Single quotes in ClearedBy are doubled for the SQL literal, and JVSrNo is compared
            ' as a quoted string.
            sQuery = "UPDATE Util_JVTransaction SET StatusId=" & iStatus & ",ClearedBy='" & stJVUtilStruct.ClearedBy.Trim.Replace("'", "''") & "',ClearedOn=dbo.dton(getdate()),UpdatedOn=dbo.dton(getdate()) WHERE JVSrNo='" & stJVUtilStruct.iJVSrNo & "'"
            If iStatus = 1 Then
                sMessage = "Accept"
            ElseIf iStatus = 2 Then
                sMessage = "Reject"
            End If
            clsADO = New clsADO
            stRes.bStatus = clsADO.ExecuteNonQuery(sQuery, ConnectionString)
            If stRes.bStatus Then
                ' Appending "ed" turns the verb into "Accepted" or "Rejected". For any other
                ' status it yields "JV ed Successfully".
                stRes.Msg = "JV " & sMessage & "ed Successfully"
            Else
                stRes.Msg = "Failed to " & sMessage & " JV"
            End If

        Catch ex As Exception
            ErrorLog(ex)
            stRes.bStatus = False
            stRes.Msg = "Failed to Process request"
        End Try

        Return stRes
    End Function
#Region "Journal"
    ''' <summary>
    ''' Get Pending Journals
    ''' </summary>
    Public Function GetPendingJournals(ByVal sBranchId As String, ByVal isHO As Byte) As FuncResponse
        ' Lists journals still at StatusId 0, newest UpdatedOn first. When isHO is 0, the list is
        ' limited to rows whose Reqby matches the branch. Any nonzero isHO returns all branches.
        Dim stRes As New FuncResponse
        Try
            stRes.bStatus = False
            Dim oDT As DataTable
            Dim clsADO As New clsADO
            Dim sQry As String
            sQry = "SELECT JSrNo,CrClient,DbClient,DtJournal,JAmount,JRemarks FROM Util_JournalTransaction WITH (NOLOCK) WHERE StatusId=0"
            If isHO = 0 Then
                ' The branch id has its quotes doubled before it is placed in the filter literal.
                sQry = sQry & " AND Reqby='" & sBranchId.Trim.Replace("'", "''") & "'"
            End If
            sQry = sQry & " ORDER BY UpdatedOn DESC"
            oDT = clsADO.GetDataTable(sQry, ConnectionString)
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    stRes.bStatus = True
                    stRes.Msg = ""
                    stRes.oRetObject = oDT
                Else
                    stRes.Msg = "No Pending Jounals"
                End If
            Else
                stRes.Msg = "Unable to get Journals"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stRes.bStatus = False
            stRes.Msg = "Failed to Process Request"
        End Try

        Return stRes
    End Function

    ''' <summary>
    ''' save journal
    ''' </summary>
    Public Function SaveJournal(ByVal stJournalUtil As clsUtilityStructures.JournalUtility) As FuncResponse
        ' Saves a journal through Proc_Util_SaveJournal. The structure's Remarks is sent as
        ' @JRemarks, and success is the procedure's execution result.
        Dim stRes As New FuncResponse
        Try
            Dim oclsADO As New clsADO
            oclsADO.BuildNewSQLCommand("Proc_Util_SaveJournal")
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@CrClient", stJournalUtil.CrClient.Trim, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@DbClient", stJournalUtil.DbClient.Trim, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.BigInt, "@DtJournal", stJournalUtil.DtJournal, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.Money, "@JAmount", stJournalUtil.JAmount, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@JRemarks", stJournalUtil.Remarks.Trim, ParameterDirection.Input)
            oclsADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@ReqBy", stJournalUtil.ReqBy.Trim, ParameterDirection.Input)

            stRes.bStatus = oclsADO.ExecuteStoredProcedure(ConnectionString)
            If stRes.bStatus Then
                stRes.Msg = "Journal Saved Successfully"
            Else
                stRes.Msg = "Failed to save Journal"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stRes.bStatus = False
            stRes.Msg = "Failed to Process request"
        End Try
        Return stRes
    End Function

    ''' <summary>
    ''' Accept Reject Journal
    ''' </summary>
    Public Function AccRejJournal(ByVal stJournalStruct As clsUtilityStructures.JournalUtility) As FuncResponse
        ' Sets the status of one Util_JournalTransaction row chosen by iJSrNo. Setting 1 or 2
        ' removes the row from GetPendingJournals, which reads only StatusId 0.
        Dim stRes As New FuncResponse
        Try
            Dim iStatus As Integer
            Dim sMessage As String
            Dim sQuery As String
            Dim clsADO As clsADO
            iStatus = stJournalStruct.iStatusID
            sMessage = ""
            ' Single quotes in ClearedBy are doubled, and JSrNo is compared as a quoted string,
            ' the same as in the JV and payment updates.
            sQuery = "UPDATE Util_JournalTransaction SET StatusId=" & iStatus & ",ClearedBy='" & stJournalStruct.ClearedBy.Trim.Replace("'", "''") & "',ClearedOn=dbo.dton(getdate()),UpdatedOn=dbo.dton(getdate()) WHERE JSrNo='" & stJournalStruct.iJSrNo & "'"
            If iStatus = 1 Then
                sMessage = "Accept"
            ElseIf iStatus = 2 Then
                sMessage = "Reject"
            End If
            clsADO = New clsADO
            stRes.bStatus = clsADO.ExecuteNonQuery(sQuery, ConnectionString)
            If stRes.bStatus Then
                ' Status 1 gives "Journal Accepted Successfully" and 2 gives "Journal Rejected
                ' Successfully". Other values leave the verb empty.
                stRes.Msg = "Journal " & sMessage & "ed Successfully"
            Else
                stRes.Msg = "Failed to " & sMessage & " Journal"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stRes.bStatus = False
            stRes.Msg = "Failed to Process request"
        End Try
        Return stRes
    End Function
#End Region
#Region "JV Entry"
    ''' <summary>
    ''' Get JV
    ''' </summary>
    Public Function GetJV(ByVal sBranchId As String, ByVal isHO As Byte) As FuncResponse
        ' Lists pending JV entries (StatusId 0) with their reason text. It uses the same branch
        ' filter and newest-first order as GetPendingJournals.
        Dim stRes As New FuncResponse
        Try
            stRes.bStatus = False
            Dim oDT As DataTable
            Dim clsADO As New clsADO
            Dim sQry As String
            sQry = "SELECT JT.JVSrNo,JT.ClientCode,JT.DtOfPayment,JT.JVAmount "
            sQry = sQry & ",JT.JVRemarks,RM.ReasonDesc,JT.CreditFrom,JT.CreditTo "
            sQry = sQry & "FROM Util_JVTransaction JT WITH (NOLOCK) "
            ' LEFT JOIN keeps JV rows whose ReasonId has no master row, returning them with a null
            ' ReasonDesc.
            sQry = sQry & "LEFT JOIN Util_ReasonMaster RM WITH (NOLOCK) ON RM.ReasonId=JT.ReasonId "
            sQry = sQry & "WHERE JT.StatusId=0 "
            If isHO = 0 Then
                ' When isHO is 0, only rows requested by this branch are returned. The branch id
                ' has its quotes doubled first.
                sQry = sQry & " AND ReqBy='" & sBranchId.Trim.Replace("'", "''") & "'"
            End If
            sQry = sQry & " ORDER BY UpdatedOn DESC"
            oDT = clsADO.GetDataTable(sQry, ConnectionString)
            If Not IsNothing(oDT) Then
                If oDT.Rows.Count >= 1 Then
                    stRes.bStatus = True
                    stRes.Msg = ""
                    stRes.oRetObject = oDT
                Else
                    stRes.Msg = "No Pending JV Entry"
                End If
            Else
                stRes.Msg = "Unable to get data"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            stRes.bStatus = False
            stRes.Msg = "Failed to Process Request"
        End Try

        Return stRes
    End Function


#End Region

End Class
