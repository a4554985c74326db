' Loads a cash scrip master (exchange "B", type "C") into SQL Server. Each reader parses a source
' file into a DataTable with the same columns as a staging table, bulk-copies that table and then
' runs a stored procedure that applies the staged rows. ReadBCMaster reads the pipe-separated text
' file. ReadBCMaster1 and ReadBCMasterold read fixed-size binary records that BuildStru marshals
' into BSEScripMaster, and ReadBCISIN does the same with scrip-to-ISIN records for bseisin. Each
' load first empties its staging table. Progress goes out through the events: a start event with a
' size estimate, counter updates, then a complete or error event.
Imports System.Runtime.InteropServices
Imports ClassLibrary

Public Class clsBCMasterUpdateNew

    ''' <summary>
    ''' Zero-based positions of fields in one pipe-separated line of the text master. ReadBCMaster
    ''' indexes the Split result with them, and because it reads up to cFILLER3_BC (23), every
    ''' non-blank line needs at least 24 fields.
    ''' </summary>
    Private Const cSCRIPCODE_BC As Short = 0
    Private Const cEXCHANGECODE_BC As Short = 1
    Private Const cSCRIP_ID_BC As Short = 2
    Private Const cSCRIP_NAME_BC As Short = 3
    Private Const cPARTITION_PRODUCT_ID_BC As Short = 4
    Private Const cINSTRUMENT_TYPE_BC As Short = 5
    Private Const cGROUPNAME_BC As Short = 6
    Private Const cSCRIPTYPE_BC As Short = 7
    Private Const cFACEVALUE_BC As Short = 8
    Private Const cMARKETLOT_BC As Short = 9
    Private Const cTICKSIZE_BC As Short = 10
    Private Const cFILLER_BC As Short = 11
    Private Const cSTATUS_BC As Short = 12
    Private Const cEXDIVDATE_BC As Short = 13
    Private Const cNODELENDDATE_BC As Short = 14
    Private Const cNODELSTARTDATE_BC As Short = 15
    Private Const cFILLER1_BC As Short = 16
    Private Const cISINCODE_BC As Short = 17
    Private Const cCALLAUCTIONINDICATOR_BC As Short = 18
    Private Const cBCSTARTDATE_BC As Short = 19
    Private Const cEXBONUSDATE_BC As Short = 20
    Private Const cEXRIGHTDATE_BC As Short = 21
    Private Const cFILLER2_BC As Short = 22
    Private Const cFILLER3_BC As Short = 23
    Private Const cBCENDDATE_BC As Short = 24
    Private Const cFILLER4_BC As Short = 25

    ''' <summary>
    ''' The unit of iApproxRecs depends on the caller. ReadBCMaster1 and ReadBCMaster pass the file
    ''' length in bytes, while ReadBCMasterold and ReadBCISIN pass an approximate record count.
    ''' IncrementCounter values use the same unit, so a listener can treat them as a position out of
    ''' that total.
    ''' </summary>
    Public Event UpdatingMasterStarted(ByVal iApproxRecs As Long)
    Public Event IncrementCounter(ByVal nVal As Long)
    Public Event UpdatingMasterComplete()
    Public Event ErrorUpdatingMaster(ByVal sMsg As String)

    Public Event EchoMsg(ByVal sMsg As String)

    ''' <summary>
    ''' SuspStatus holds a character code, and Chr turns it into the status character before the
    ''' comparison. The result is "Y" when the status is "1" or the group is "R", so status "S" in
    ''' group "R" gives "Y" here but "N" from the string overload. Any exception is logged and
    ''' treated as "N".
    ''' </summary>
    Private Function isAllowedinMaster(ByVal oBseStructure As BSEScripMaster) As String

        Try
            If Chr(oBseStructure.SuspStatus) <> "1" And oBseStructure.GroupName <> "R" Then
                Return "N"
            Else
                Return "Y"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return "N"
        End Try

    End Function

    ''' <summary>
    ''' Returns "Y" only when both tests pass: the first rejects rows whose status is not "1" unless
    ''' the group is "R", and the second rejects status "S" or "I".
    ''' </summary>
    Private Function isAllowedinMaster(ByVal SuspStatus As String, ByVal GroupName As String) As String

        Try
            If SuspStatus <> "1" And GroupName <> "R" Then
                Return "N"
            End If

            ' This test is reached only when the status is "1" or the group is "R". Since "1" is
            ' neither "S" nor "I", it only rejects group "R" rows with these statuses. For
            ' example, "S" with "R" gives "N", while "1" with "B" gives "Y".
            If SuspStatus = "S" Or SuspStatus = "I" Then
                Return "N"
            End If

            Return "Y"

        Catch ex As Exception
            ErrorLog(ex)
            Return "N"
        End Try

    End Function

    ''' <summary>
    ''' Reads the binary master as back-to-back BSEScripMaster records, one Marshal.SizeOf-sized
    ''' chunk per pass, then stages them through PreMasterUpload, BulkCopy into scripmastertemp and
    ''' Proc_ScripMasterUploadBC. It returns True only when that path finishes. A missing file, a
    ''' failed PreMasterUpload or an exception raises ErrorUpdatingMaster and leaves the default
    ''' False.
    ''' </summary>
    Public Function ReadBCMaster1(ByVal sFilePath As String, ByVal sConnStr As String) As Boolean
        Try


            If System.IO.File.Exists(sFilePath) = True Then

                Using filestr As System.IO.FileStream = System.IO.File.OpenRead(sFilePath)
                Dim buffer() As Byte

                Dim iFileSize As Long = filestr.Length

                Dim b As New BSEScripMaster
                Dim iReadBytes As Long = 0
                RaiseEvent UpdatingMasterStarted(iFileSize)
                RaiseEvent EchoMsg("Reading file " & sFilePath)
                Dim odt As DataTable = PreMasterUpload(sConnStr)
                If odt Is Nothing Then
                    RaiseEvent ErrorUpdatingMaster("Unable to create datatable")
                    ' Exit Try leaves the Using block, so the stream is disposed and the function
                    ' returns False without raising UpdatingMasterComplete.
                    Exit Try
                End If
                Dim Records As Integer = 0
                Do While iReadBytes < iFileSize
                    ' Because the buffer is reallocated zero-filled on every pass, a short final
                    ' Read leaves the unread tail as zeros rather than bytes from the previous
                    ' record.
                    ReDim buffer(Marshal.SizeOf(b) - 1)
                    ' The loop ends on the byte total that Read reports, not on a record count.
                    iReadBytes += filestr.Read(buffer, 0, buffer.Length)

                    ' b also supplies the record size and type for the next pass, so it must stay
                    ' a BSEScripMaster.
                    b = BuildStru(buffer, b.GetType)
                    Dim smsg As String = isAllowedinMaster(b)
                    Dim r As DataRow = odt.NewRow
                    r("exch") = "B"
                    r("exchtype") = "C"
                    r("scripcode") = b.Scripcode
                    r("name") = b.ScripId
                    r("series") = "EQ"
                    r("allowedtotrade") = smsg
                    r("allowedinmaster") = smsg
                    r("mktlot") = b.MarketLot
                    r("grpname") = b.GroupName
                    odt.Rows.Add(r)
                    Records += 1

                    ' Every 100 records this reports the bytes consumed so far. With 120-byte
                    ' records, record 200 reports 200*120-1 = 23999, in the same byte unit as the
                    ' start event.
                    If Records Mod 100 = 0 Then RaiseEvent IncrementCounter(((Records * Marshal.SizeOf(b)) - 1))

                Loop
                ' The final report moves the counter to the full file length, so listeners reach
                ' the end even when the record count is not a multiple of 100.
                RaiseEvent IncrementCounter(iFileSize)
                If odt.Rows.Count > 0 Then

                    RaiseEvent EchoMsg("Updating Scripmaster to database")
                    Dim oData As New ClassLibrary.clsADO()
                    ' The stored procedure works from what BulkCopy left in scripmastertemp, so it
                    ' has to run after the copy.
                    oData.BulkCopy(odt, "scripmastertemp", sConnStr)

                    oData.BuildNewSQLCommand("Proc_ScripMasterUploadBC")
                    oData.ExecuteStoredProcedure(sConnStr)

                    odt.Clear()
                    RaiseEvent EchoMsg("Updated to database")
                End If
                ' This is raised even when no rows were staged, in which case the stored procedure
                ' was not run.
                RaiseEvent UpdatingMasterComplete()
                Return True
                End Using
            Else
                RaiseEvent ErrorUpdatingMaster("BSE Cash Scrip Master file not found")
                Exit Try

            End If

        Catch ex As Exception
            ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Empties scripmastertemp and fetches its schema with a WHERE 1=0 query. The returned
    ''' DataTable therefore has the staging columns but no rows, ready for NewRow and BulkCopy.
    ''' Errors are logged, not raised, and the caller gets Nothing when the table could not be
    ''' fetched, possibly after the truncate has already run.
    ''' </summary>
    Private Function PreMasterUpload(ByVal sConnStr As String) As DataTable
        Dim oData As ClassLibrary.clsADO
        Dim sSql As String
        Dim ODT As DataTable = Nothing
        Try
            oData = New ClassLibrary.clsADO

            sSql = "TRUNCATE TABLE scripmastertemp"
            oData.ExecuteNonQuery(sSql, sConnStr)

            sSql = "SELECT * FROM scripmastertemp WHERE 1=0"
            ODT = oData.GetDataTable(sSql, sConnStr)
            ODT.TableName = "ScripMasterCM"
            oData = Nothing
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return ODT
    End Function
    ''' <summary>
    ''' Reads the whole file into memory, then repeatedly copies the first record-sized block,
    ''' marshals it and drops it with ChopOff. The rows are staged like those in ReadBCMaster1, but
    ''' Proc_scripMasterUpload applies them.
    ''' </summary>
    Public Sub ReadBCMasterold(ByVal sFilePath As String, ByVal sConnectionString As String)
        Try

            Dim oFsys As New ClassLibrary.clsFileIO
            Dim Buff() As Byte
            Dim i As Integer
            Dim oData As ClassLibrary.clsADO
            Dim sSql As String
            Dim ODT As DataTable
            If System.IO.File.Exists(sFilePath) = True Then
                Buff = oFsys.ReadFromBin(sFilePath)
                i = 0
                If Not IsNothing(Buff) Then
                    oData = New ClassLibrary.clsADO

                    sSql = "TRUNCATE TABLE scripmastertemp"
                    oData.ExecuteNonQuery(sSql, sConnectionString)

                    sSql = "SELECT *  FROM scripmastertemp WHERE 1=0"
                    ODT = oData.GetDataTable(sSql, sConnectionString)
                    ODT.TableName = "ScripMasterCM"
                    Dim b As New BSEScripMaster
                    ' Upper bound divided by record size approximates the record count. A
                    ' 1200-byte file with 120-byte records gives 1199/120 = 9.99, which converts
                    ' to 10.
                    RaiseEvent UpdatingMasterStarted(Buff.GetUpperBound(0) / Marshal.SizeOf(b))
                    ' An upper bound of 1 or more means at least two bytes remain, and the empty
                    ' array that ChopOff returns at the end has upper bound -1. A remainder
                    ' shorter than one record makes Array.Copy throw, which ends the load in the
                    ' catch before any bulk copy.
                    While (Buff.GetUpperBound(0) >= 1)
                        i += 1
                        Dim buffer() As Byte
                        ReDim buffer(Marshal.SizeOf(b) - 1)
                        If i Mod 100 = 0 Then
                            RaiseEvent IncrementCounter(i)
                        End If
                        System.Array.Copy(Buff, 0, buffer, 0, buffer.Length)
                        b = BuildStru(buffer, b.GetType)

                        Dim smsg As String = isAllowedinMaster(b)
                        Dim r As DataRow = ODT.NewRow
                        r("exch") = "B"
                        r("exchtype") = "C"
                        r("scripcode") = b.Scripcode
                        r("name") = b.ScripId
                        r("series") = "EQ"
                        r("allowedtotrade") = smsg
                        r("allowedinmaster") = smsg
                        r("mktlot") = b.MarketLot
                        r("grpname") = b.GroupName
                        ODT.Rows.Add(r)

                        Buff = ChopOff(Buff, buffer)

                    End While

                    If ODT.Rows.Count > 0 Then
                        oData.BulkCopy(ODT, "scripmastertemp", sConnectionString)

                        oData.BuildNewSQLCommand("Proc_scripMasterUpload")
                        oData.ExecuteStoredProcedure(sConnectionString)

                        ODT.Clear()
                    End If


                End If
                i = 0
                RaiseEvent UpdatingMasterComplete()
            Else
                RaiseEvent ErrorUpdatingMaster("BSE Cash Scrip Master file not found")
            End If

        Catch ex As Exception
            ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same in-memory record loop as ReadBCMasterold, but with BSEISINScrip records. It
    ''' writes scripcode and isin into bseisin after a DELETE, then runs
    ''' Proc_ScripISINMasterUploadnew. There is no file-exists check. If ReadFromBin returns
    ''' Nothing, the database is untouched and the method still raises completion and returns True.
    ''' Only an exception returns False.
    ''' </summary>
    Public Function ReadBCISIN(ByVal sFilePath As String, ByVal sConnectionString As String) As Boolean
        Try


            Dim oFsys As New ClassLibrary.clsFileIO
            Dim Buff() As Byte
            Dim i As Integer
            Dim oData As ClassLibrary.clsADO
            Dim sSql As String
            Dim ODT As DataTable
            Dim ij As Integer

            Buff = oFsys.ReadFromBin(sFilePath)
            i = 0
            If Not IsNothing(Buff) Then
                oData = New ClassLibrary.clsADO
                sSql = "DELETE FROM bseisin"
                oData.ExecuteNonQuery(sSql, sConnectionString)

                sSql = "SELECT scripcode,isin  FROM bseisin WHERE 1=0"
                ODT = oData.GetDataTable(sSql, sConnectionString)
                ODT.TableName = "bseisin"
                Dim r As BSEISINScrip

                RaiseEvent UpdatingMasterStarted(Buff.GetUpperBound(0) / Marshal.SizeOf(r))
                Dim b As BSEISINScrip
                While (Buff.GetUpperBound(0) >= 1)
                    i += 1
                    Dim buffer() As Byte
                    ReDim buffer(Marshal.SizeOf(b) - 1)
                    If i Mod 100 = 0 Then
                        RaiseEvent IncrementCounter(i)
                    End If

                    System.Array.Copy(Buff, 0, buffer, 0, buffer.Length)
                    b = BuildStru(buffer, b.GetType)
                    Dim r1 As DataRow = ODT.NewRow
                    r1("scripcode") = b.Scripcode
                    r1("isin") = b.ISIN
                    ODT.Rows.Add(r1)
                    Buff = ChopOff(Buff, buffer)
                    ij = ij + 1
                    ' i and ij both advance once per record, so every hundredth record raises
                    ' IncrementCounter twice with the same count.
                    If ij Mod 100 = 0 Then
                        RaiseEvent IncrementCounter(ij)
                    End If
                End While
                RaiseEvent IncrementCounter(ij)
                If ODT.Rows.Count > 0 Then
                    RaiseEvent EchoMsg("Updating Scripmaster to database")
                    oData.BulkCopy(ODT, "bseisin", sConnectionString)

                    oData.BuildNewSQLCommand("Proc_ScripISINMasterUploadnew")
                    oData.ExecuteStoredProcedure(sConnectionString)

                    ODT.Clear()
                    RaiseEvent EchoMsg("Updated to database")
                End If


            End If
            i = 0
            RaiseEvent UpdatingMasterComplete()
            Return True
        Catch ex As Exception
            ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
            Exit Try

        End Try
    End Function
    ''' <summary>
    ''' Pins the byte array so the garbage collector cannot move it while Marshal.PtrToStructure
    ''' copies its bytes into a new instance of MyType, then releases the pin. The buffer should
    ''' hold at least Marshal.SizeOf(MyType) bytes. On an exception, the error is logged and Nothing
    ''' is returned.
    ''' </summary>
    Public Function BuildStru(ByVal Buff() As Byte, ByVal MyType As Type) As Object
        Dim b As System.Runtime.InteropServices.GCHandle
        Try
            b = GCHandle.Alloc(Buff, GCHandleType.Pinned)
            BuildStru = Marshal.PtrToStructure(b.AddrOfPinnedObject, MyType)
            b.Free()
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Returns aBytes1 without its first aBytes2.Length bytes; only the length of aBytes2 is used,
    ''' not its contents. A 300-byte array and a 120-byte block give the last 180 bytes, and equal
    ''' lengths give an empty array. A longer second array throws, and Nothing is returned after
    ''' logging.
    ''' </summary>
    Public Function ChopOff(ByVal aBytes1() As Byte, ByVal aBytes2() As Byte) As Byte()
        Try
            Dim result(aBytes1.Length - aBytes2.Length - 1) As Byte
            Array.Copy(aBytes1, aBytes2.Length, result, 0, result.Length)
            Return (result)
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads the pipe-separated text master line by line into scripmastertemp, which is emptied
    ''' with DELETE first, then runs Proc_scripMasterUploadBCNew. A line with too few fields throws,
    ''' which aborts the load after the staging table is emptied but before anything is copied. It
    ''' returns True on completion, and a missing file or an exception leaves False.
    ''' </summary>
    Public Function ReadBCMaster(ByVal sFilePath As String, ByVal sConnectionString As String) As Boolean
        Try
            Dim line As String
            Dim svals() As String
            Dim iLineCount As Long = 0
            Dim ii As Long = 0
            If System.IO.File.Exists(sFilePath) = True Then

                Using buff As System.IO.StreamReader = System.IO.File.OpenText(sFilePath)


                    ' The first line is read ahead so its length can size the progress interval
                    ' below, and the loop then processes it as data like every other line.
                    line = buff.ReadLine
                    Dim oData As New ClassLibrary.clsADO
                    Dim sSql As String
                    Dim ODT As DataTable
                    oData.ExecuteNonQuery("DELETE FROM scripmastertemp", sConnectionString)

                    sSql = "SELECT * FROM scripmastertemp WITH(NOLOCK) WHERE 1=0"
                    ODT = oData.GetDataTable(sSql, sConnectionString)
                    ODT.TableName = "ScripMasterCM"
                    RaiseEvent UpdatingMasterStarted(buff.BaseStream.Length)
                    ' Progress fires roughly 500 times per file, estimated from the first line's
                    ' length. For example, 1,000,000 bytes with a 200-character first line gives
                    ' 5000 \ 500 + 1 = 11, so the counter is raised every 11th line. An empty file
                    ' or an empty first line uses a divisor of 1 in place of the first line's
                    ' length.
                    Dim iUpdateModBase As Integer = buff.BaseStream.Length \ Math.Max(Len(line), 1) \ 500 + 1
                    While Not line Is Nothing
                        iLineCount += 1
                        If iLineCount Mod iUpdateModBase = 0 Then
                            ' BaseStream.Position is the offset of the underlying stream, which
                            ' runs ahead of the current line because StreamReader reads in
                            ' buffered blocks. Progress is therefore approximate, in bytes,
                            ' matching the length passed to UpdatingMasterStarted.
                            RaiseEvent IncrementCounter(buff.BaseStream.Position)
                        End If
                        If (line = "") = False Then
                            svals = Split(line, "|")
                            Dim smsg As String = isAllowedinMaster(svals(cSTATUS_BC), svals(cGROUPNAME_BC))
                            ' Lines with a blank status are dropped entirely, even though
                            ' isAllowedinMaster has already been evaluated for them.
                            If svals(cSTATUS_BC).Trim <> "" Then
                                Dim r As DataRow = ODT.NewRow

                                r("exch") = "B"
                                r("exchtype") = "C"
                                r("scripcode") = svals(cSCRIPCODE_BC)
                                r("name") = svals(cSCRIP_ID_BC)
                                r("series") = "EQ"
                                r("allowedtotrade") = smsg
                                r("allowedinmaster") = smsg
                                r("mktlot") = svals(cMARKETLOT_BC)
                                ' Unlike the binary readers, this path also fills ISIN, category
                                ' (the raw status) and BrokerCirFilt from the text fields.
                                r("ISIN") = svals(cISINCODE_BC)
                                r("grpname") = svals(cGROUPNAME_BC)
                                r("category") = svals(cSTATUS_BC)
                                r("BrokerCirFilt") = svals(cFILLER3_BC)
                                ODT.Rows.Add(r)

                            End If
                        End If
                        line = buff.ReadLine


                    End While
                    RaiseEvent IncrementCounter(buff.BaseStream.Position)

                    If ODT.Rows.Count > 0 Then
                        RaiseEvent EchoMsg("Updating Scripmaster to database")
                        oData.BulkCopy(ODT, "scripmastertemp", sConnectionString)
                        RaiseEvent EchoMsg("Executing SP ")
                        oData.BuildNewSQLCommand("Proc_scripMasterUploadBCNew")
                        oData.ExecuteStoredProcedure(sConnectionString)

                        ODT.Clear()
                        RaiseEvent EchoMsg("Updated to database")
                    End If

                    buff.Close()
                End Using
                ' Completion is raised after the Using block has closed the file, whether or not
                ' any rows were staged.
                RaiseEvent UpdatingMasterComplete()
                Return True
            Else
                RaiseEvent ErrorUpdatingMaster("BSE Cash Master file not found")
            End If

        Catch ex As Exception
            ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
        End Try
    End Function

End Class
