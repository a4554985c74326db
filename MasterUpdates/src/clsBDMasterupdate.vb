' Reads fixed-length binary records from a BSE scrip file, decodes each record into a marshalled
' structure, and collects the scrip code, ISIN and, in one path, the tick size into a DataTable.
' PreMasterUpload empties the scripmastertempbc staging table and returns an empty table with its
' columns. The reading methods fill that table, bulk copy it into staging, and then run
' Proc_ScripISINMasterUpload. Progress goes out through events: UpdatingMasterStarted first,
' IncrementCounter during the loop, then UpdatingMasterComplete or ErrorUpdatingMaster.
' ReadBCDetailsold does the same work on a whole-file buffer, using BuildStru to decode each
' record and ChopOff to drop it once consumed.
Imports System.Runtime.InteropServices

Public Class clsBDMasterUpdate
    Public Event UpdatingMasterStarted(ByVal iApproxRecs As Long)
    Public Event IncrementCounter(ByVal nVal As Long)
    Public Event UpdatingMasterComplete()
    Public Event ErrorUpdatingMaster(ByVal sMsg As String)
    Public Event EchoMsg(ByVal sMsg As String)
    ''' <summary>
    ''' Returns True only after the loop and upload finish. A missing file, a Nothing table from
    ''' PreMasterUpload or a caught exception all leave the default False. Progress here is measured
    ''' in bytes: the start event gets the file length, and each counter event gets records times
    ''' record size.
    ''' </summary>
    Public Function ReadBCDetails(ByVal sFilePath As String, ByVal sConnStr As String) As Boolean
        Dim dtBse As DataTable
        Dim oStr As System.IO.FileStream
        Dim m_StruLength As Long
        Dim BseSM As MdlBSEScripMaster.BSEScripmasterDet
        Dim MyBuff() As Byte
        Dim FileLength As Long
        Dim drdt As DataRow
        Dim oCsh As ClassLibrary.clsADO
        Try
            If System.IO.File.Exists(sFilePath) = True Then
                oStr = System.IO.File.OpenRead(sFilePath)
                FileLength = oStr.Length
                BseSM = New MdlBSEScripMaster.BSEScripmasterDet
                RaiseEvent UpdatingMasterStarted(FileLength)
                dtBse = Me.PreMasterUpload(sConnStr)
                If dtBse Is Nothing Then
                    RaiseEvent ErrorUpdatingMaster("Unable to create datatable")
                    ' Exit Function returns False, and the Finally block still closes the stream.
                    Exit Function
                End If
                m_StruLength = 0
                Dim i As Integer = 0
                ' The loop ends once the summed byte counts from Read reach the file length. ReDim
                ' makes a fresh zero-filled buffer on each pass, so a short final read leaves
                ' trailing zeros in the record it decodes.
                Do While m_StruLength < FileLength
                    ReDim MyBuff((Marshal.SizeOf(BseSM) - 1))
                    m_StruLength += oStr.Read(MyBuff, 0, MyBuff.Length)
                    BseSM = CType(ClientServer.mdlCommon.Bytes2Struct(MyBuff, BseSM.GetType), MdlBSEScripMaster.BSEScripmasterDet)
                    drdt = dtBse.NewRow
                    drdt("scripcode") = BseSM.scripcode
                    drdt("isin") = BseSM.ISIN
                    drdt("ticksize") = BseSM.TickSize_l
                    dtBse.Rows.Add(drdt)
                    i += 1
                    If i Mod 100 = 0 Then
                        ' With a 50-byte record, the 100th record reports 5000 and the 200th
                        ' reports 10000, matching the byte-based start value.
                        RaiseEvent IncrementCounter(i * Marshal.SizeOf(BseSM))
                    End If
                Loop
                ' Sends the full byte length so a listener scaled to the file size ends at its
                ' maximum.
                RaiseEvent IncrementCounter(FileLength)
                If dtBse.Rows.Count > 0 Then
                    RaiseEvent EchoMsg("Updating Scripmaster to database")
                    oCsh = New ClassLibrary.clsADO
                    ' The staging table was truncated in PreMasterUpload, so the procedure that
                    ' follows sees only this file's rows.
                    oCsh.BulkCopy(dtBse, "scripmastertempbc", sConnStr, 300, 500)
                    oCsh.BuildNewSQLCommand("Proc_ScripISINMasterUpload")
                    oCsh.ExecuteStoredProcedure(sConnStr, Nothing)
                    dtBse.Clear()
                    RaiseEvent EchoMsg("Updated to database")
                End If
                RaiseEvent UpdatingMasterComplete()
                Return True
            Else
                RaiseEvent ErrorUpdatingMaster("BSE Scrip Detail file not found")
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            ' The message is empty; the exception details go only to the error log.
            RaiseEvent ErrorUpdatingMaster("")
        Finally
            ' Runs on every path, including the early Exit Function, so the file handle is
            ' released.
            If oStr IsNot Nothing Then oStr.Close()
        End Try

    End Function
    ''' <summary>
    ''' Truncates the staging table, then uses a WHERE 1=0 query to get its three columns with no
    ''' rows, so callers can use NewRow with these column names. Any exception is logged and Nothing
    ''' is returned. If only the select fails, staging is left empty.
    ''' </summary>
    Private Function PreMasterUpload(ByVal sConnStr As String) As DataTable
        Dim oCsh As ClassLibrary.clsADO
        Dim sSQL As String
        Dim odt As DataTable = Nothing
        Try
            oCsh = New ClassLibrary.clsADO
            sSQL = "TRUNCATE TABLE scripmastertempbc"
            oCsh.ExecuteNonQuery(sSQL, sConnStr)
            sSQL = "SELECT scripcode, isin, ticksize FROM scripmastertempbc WHERE 1=0"

            odt = oCsh.GetDataTable(sSQL, sConnStr)
            odt.TableName = "ScripMasterBC"
            oCsh = Nothing
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
        Return odt
    End Function

    ''' <summary>
    ''' SuspStatus holds a character code that Chr turns back into a character. A suspended value of
    ''' "1" or group "R" yields "N". A conversion error also yields "N", so failures count as not
    ''' allowed.
    ''' </summary>
    Private Function isAllowedinMaster(ByVal oBseStructure As MdlBSEScripMaster.BSEScripMaster) As String
        Try
            If Chr(CInt(oBseStructure.SuspStatus)) = "1" OrElse oBseStructure.GroupName = "R" Then
                Return "N"
            End If
            Return "Y"
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return "N"
        End Try

    End Function
    ''' <summary>
    ''' Unlike ReadBCDetails, progress here is in records. A 1000-byte file with 50-byte records
    ''' starts at 1000 \ 50 = 20, and the counter reports the record count i. The ticksize column is
    ''' never set, so those rows carry DBNull into staging.
    ''' </summary>
    Public Function ReadBCISIN(ByVal sFilePath As String, ByVal sConnStr As String) As Boolean

        Dim dtBse As DataTable
        Dim oStr As System.IO.FileStream
        Dim m_StruLength As Long
        Dim MyBuff() As Byte
        Dim FileLength As Long
        Try
            If System.IO.File.Exists(sFilePath) = True Then
                oStr = System.IO.File.OpenRead(sFilePath)
                FileLength = oStr.Length
                Dim BseISIN As New MdlBSEScripMaster.BSEISINScrip
                RaiseEvent UpdatingMasterStarted(FileLength \ Marshal.SizeOf(BseISIN))
                dtBse = Me.PreMasterUpload(sConnStr)
                If dtBse Is Nothing Then
                    RaiseEvent ErrorUpdatingMaster("Unable to create datatable")
                    Exit Function
                End If
                m_StruLength = 0
                Dim i As Integer = 0
                Do While m_StruLength < FileLength
                    ReDim MyBuff((Marshal.SizeOf(BseISIN) - 1))
                    m_StruLength += oStr.Read(MyBuff, 0, MyBuff.Length)
                    BseISIN = CType(ClientServer.mdlCommon.Bytes2Struct(MyBuff, BseISIN.GetType), MdlBSEScripMaster.BSEISINScrip)

                    Dim drIsin As DataRow
                    drIsin = dtBse.NewRow
                    drIsin("scripcode") = BseISIN.Scripcode
                    drIsin("isin") = BseISIN.ISIN
                    dtBse.Rows.Add(drIsin)

                    i += 1
                    If (i Mod 100) = 0 Then RaiseEvent IncrementCounter(i)
                Loop
                ' Sends the final record count, which need not be a multiple of 100.
                RaiseEvent IncrementCounter(i)
                If dtBse.Rows.Count > 0 Then
                    RaiseEvent EchoMsg("Updating Scripmaster to database")
                    Dim oCsh As New ClassLibrary.clsADO
                    oCsh.BulkCopy(dtBse, "scripmastertempbc", sConnStr, 300, 500)
                    oCsh.BuildNewSQLCommand("Proc_ScripISINMasterUpload")
                    oCsh.ExecuteStoredProcedure(sConnStr, Nothing)
                    dtBse.Clear()
                    RaiseEvent EchoMsg("Updated to database")
                End If
                RaiseEvent UpdatingMasterComplete()
                Return True
            Else
                RaiseEvent ErrorUpdatingMaster("BSE ISIN DEtails file not found")
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
        Finally
            If oStr IsNot Nothing Then oStr.Close()
        End Try
    End Function



    ''' <summary>
    ''' Loads the whole file into memory through ReadFromBin and builds a two-column table without
    ''' ticksize. The start count uses GetUpperBound, which is the length minus 1. For example, 150
    ''' bytes with 50-byte records gives 149 \ 50 = 2.
    ''' </summary>
    Public Sub ReadBCDetailsold(ByVal sFilePath As String, ByVal sConnectionString As String)
        Dim bseScripmasterDet As MdlBSEScripMaster.BSEScripmasterDet

        Try
            Dim ofio As New ClassLibrary.clsFileIO
            If System.IO.File.Exists(sFilePath.Trim) Then
                Dim myBuff As Byte() = ofio.ReadFromBin(sFilePath)
                Dim cnt As Integer = 0

                ' If ReadFromBin returns Nothing, nothing is uploaded, but UpdatingMasterComplete
                ' is still raised below.
                If Not IsNothing(myBuff) Then

                    Dim oCsh As New ClassLibrary.clsADO
                    Dim sSQL As String
                    Dim odt As DataTable
                    sSQL = "TRUNCATE TABLE scripmastertempbc"
                    oCsh.ExecuteNonQuery(sSQL, sConnectionString)
                    sSQL = "SELECT scripcode,isin  FROM scripmastertempBC WHERE 1=0"
                    odt = oCsh.GetDataTable(sSQL, sConnectionString)
                    odt.TableName = "ScripMasterBC"


                    bseScripmasterDet = New MdlBSEScripMaster.BSEScripmasterDet
                    RaiseEvent UpdatingMasterStarted(CLng(myBuff.GetUpperBound(0) \ Marshal.SizeOf(bseScripmasterDet)))
                    ' Continues while at least two bytes remain. With 150 bytes and 50-byte
                    ' records, the buffer goes from 150 to 100, then 50, then to an empty array
                    ' whose upper bound is -1, which ends the loop. A remainder shorter than one
                    ' record makes Array.Copy throw, and the Catch logs it and raises
                    ' ErrorUpdatingMaster.
                    While myBuff.GetUpperBound(0) >= 1
                        cnt = cnt + 1
                        Dim myNewBuff() As Byte
                        ReDim myNewBuff(0 To Marshal.SizeOf(bseScripmasterDet) - 1)
                        If cnt Mod 100 = 0 Then RaiseEvent IncrementCounter(cnt)
                        Array.Copy(myBuff, 0, myNewBuff, 0, myNewBuff.Length)
                        bseScripmasterDet = CType(BuildStru(myNewBuff, bseScripmasterDet.GetType), MdlBSEScripMaster.BSEScripmasterDet)

                        Dim drsch As DataRow
                        drsch = odt.NewRow
                        drsch("scripcode") = bseScripmasterDet.scripcode
                        drsch("isin") = bseScripmasterDet.ISIN
                        odt.Rows.Add(drsch)
                        ' Replaces the buffer with everything after the record just decoded, so
                        ' index 0 always starts the next record.
                        myBuff = ChopOff(myBuff, myNewBuff)
                    End While
                    If odt.Rows.Count > 0 Then
                        oCsh.BulkCopy(odt, "scripmastertempbc", sConnectionString, 300, 500)
                        oCsh.BuildNewSQLCommand("Proc_scripisinMasterUpload")
                        oCsh.ExecuteStoredProcedure(sConnectionString, Nothing)
                        odt.Clear()

                    End If

                End If
                cnt = 0
                RaiseEvent UpdatingMasterComplete()



            Else
                RaiseEvent ErrorUpdatingMaster(" BSE Scrip Detail File Not Found.")

            End If
        Catch ex As Exception

            ClassLibrary.mdlCommon.ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
        End Try
    End Sub
    ''' <summary>
    ''' Pins the byte array so its address stays fixed while PtrToStructure copies a structure of
    ''' MyType out of it. The buffer must be at least the structure's marshalled size. On an
    ''' exception it logs and returns Nothing.
    ''' </summary>
    Public Function BuildStru(ByVal Buff() As Byte, ByVal MyType As Type) As Object
        Try
            Dim gh As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.Alloc(Buff, Runtime.InteropServices.GCHandleType.Pinned)
            Dim mys As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(gh.AddrOfPinnedObject, MyType)
            gh.Free()
            Return mys
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns aBytes1 without its first aBytes2.Length bytes; only the second array's length is
    ''' used. For example, 150 and 50 give a new 100-byte array copied from index 50. Equal lengths
    ''' give an empty array. A longer second array makes the size negative, which throws, and
    ''' Nothing is returned.
    ''' </summary>
    Public Function ChopOff(ByVal aBytes1() As Byte, ByVal aBytes2() As Byte) As Byte()
        Try
            Dim sByes(aBytes1.Length - aBytes2.Length - 1) As Byte
            Array.Copy(aBytes1, aBytes2.Length, sByes, 0, sByes.Length)
            Return sByes
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
