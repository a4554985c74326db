' Loads BSE master files made of fixed-size binary records into SQL Server tables. Each reader
' empties its target table, gets an empty DataTable with that table's columns, turns each record's
' bytes into a marshalled structure, and adds one row per record. It then bulk copies the rows and
' runs a stored procedure on the loaded data. Progress goes to listeners through events:
' UpdatingMasterStarted once, IncrementCounter periodically, EchoMsg around the database write,
' then UpdatingMasterComplete, or ErrorUpdatingMaster on failure. ReadBCDetailsold works on the
' whole file in memory, using BuildStru and ChopOff to take off one record at a time.
Imports ClassLibrary
Imports ClientServer
Imports MasterUpdates.MdlBSEScripMaster
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Public Class clsBFMasterUpdate
    ''' <summary>
    ''' The unit of iApproxRecs depends on the caller: ReadBFMaster passes the file size in bytes,
    ''' while ReadBCISIN and ReadBCDetailsold pass an estimated record count.
    ''' </summary>
    Public Event UpdatingMasterStarted(ByVal iApproxRecs As Long)
    ''' <summary>
    ''' nVal follows the same unit as UpdatingMasterStarted for each reader: bytes in ReadBFMaster
    ''' and records in the others.
    ''' </summary>
    Public Event IncrementCounter(ByVal nVal As Long)
    Public Event UpdatingMasterComplete()
    Public Event ErrorUpdatingMaster(ByVal sMsg As String)
    Public Event EchoMsg(ByVal sMsg As String)
    '' This function reads the BSE series master file and uploads it to the database
    '' @param sFilePath string 
    '' returns Boolean 
    Public Function ReadBFMaster(ByVal sFilePath As String, ByVal sConnStr As String) As Boolean
        ' Declared outside the Try so the Finally block can close the stream on every exit path.
        Dim oFile As IO.FileStream = Nothing
        Try
            If IO.File.Exists(sFilePath) Then

                Dim bseBFrDETStru As BSESERIES

                oFile = IO.File.OpenRead(sFilePath)

                Dim BFfileSize As Long = oFile.Length


                bseBFrDETStru = New BSESERIES()

                RaiseEvent UpdatingMasterStarted(BFfileSize)
                Dim oADO As New clsADO
                ' The table is emptied before any record is parsed. It is refilled only by the
                ' bulk copy further down.
                oADO.ExecuteNonQuery("DELETE FROM BSESERIES_Mst", sConnStr)
                ' WHERE 1=0 returns no rows but brings back the table's column schema, so NewRow
                ' produces rows whose column names match BSESERIES_Mst.
                Dim sSQL As String = "SELECT * FROM BSESERIES_Mst WITH(NOLOCK) WHERE 1=0"
                Dim oDT As DataTable

                oDT = oADO.GetDataTable(sSQL, sConnStr)
                If oDT Is Nothing Then
                    RaiseEvent ErrorUpdatingMaster("Unable to create datatable")
                    ' Exit Try jumps to Finally, and the function returns its default False.
                    Exit Try
                End If
                oDT.TableName = "ScripMasterBF"

                Dim lngBytesFetched As Long = 0
                Dim nCnt As Integer = 0

                Dim byteVal As Byte()

                ' Each pass consumes one record-sized read. If the file length is not a multiple
                ' of the record size, the last read is short: with 100-byte records and a 250-byte
                ' file, the third pass reads 50 bytes and the rest of its buffer stays zero.
                Do While lngBytesFetched < BFfileSize
                    ' ReDim allocates a fresh zero-filled buffer each pass, so a short final read
                    ' leaves no bytes from the previous record.
                    ReDim byteVal(Marshal.SizeOf(bseBFrDETStru) - 1)
                    lngBytesFetched += oFile.Read(byteVal, 0, byteVal.Length)

                    bseBFrDETStru = CType(Bytes2Struct(byteVal, bseBFrDETStru.GetType()), BSESERIES)

                    Dim oDR As DataRow = oDT.NewRow
                    ' Every row from this file is stamped with the same fixed exch and exchtype
                    ' values; the record itself does not carry them.
                    oDR.Item("exch") = "B"
                    oDR.Item("exchtype") = "D"
                    oDR.Item("ProductID") = bseBFrDETStru.ProductID
                    oDR.Item("AssetID") = bseBFrDETStru.AssetID
                    oDR.Item("Scripcode") = bseBFrDETStru.Scripcode
                    oDR.Item("MultipleFactor") = bseBFrDETStru.MultipleFactor
                    oDR.Item("BCastNumber") = bseBFrDETStru.BCastNumber
                    oDR.Item("MarketLot") = bseBFrDETStru.MarketLot
                    oDR.Item("CeilingDepth") = bseBFrDETStru.CeilingDepth
                    oDR.Item("StrikePrice") = bseBFrDETStru.StrikePrice
                    oDR.Item("Filler1") = bseBFrDETStru.Filler1
                    oDR.Item("Filler2") = bseBFrDETStru.Filler2
                    oDR.Item("DecimalFactor") = bseBFrDETStru.DecimalFactor
                    oDR.Item("PQFactor") = bseBFrDETStru.PQFactor
                    oDR.Item("TickSize") = bseBFrDETStru.TickSize
                    oDR.Item("ExpirtaionTime") = bseBFrDETStru.ExpirtaionTime
                    oDR.Item("UnderlyingID") = bseBFrDETStru.UnderlyingID
                    oDR.Item("ProductType") = bseBFrDETStru.ProductType
                    oDR.Item("ProductCode") = bseBFrDETStru.ProductCode
                    oDR.Item("ScripName") = bseBFrDETStru.ScripName
                    oDR.Item("ContractType") = bseBFrDETStru.ContractType
                    oDR.Item("SeriesType") = bseBFrDETStru.SeriesType
                    oDR.Item("CallPutFlag") = bseBFrDETStru.CallPutFlag
                    oDR.Item("OptionStyle") = bseBFrDETStru.OptionStyle
                    oDR.Item("StartDate") = bseBFrDETStru.StartDate
                    oDR.Item("ExpirationDate") = bseBFrDETStru.ExpirationDate
                    oDR.Item("ContractMonth") = bseBFrDETStru.ContractMonth
                    oDR.Item("ScripID") = bseBFrDETStru.ScripID
                    oDR.Item("AssetCode") = bseBFrDETStru.AssetCode
                    oDR.Item("AssetType") = bseBFrDETStru.AssetType
                    oDR.Item("SettelmentType") = bseBFrDETStru.SettelmentType
                    oDR.Item("ScripGroup") = bseBFrDETStru.ScripGroup

                    oDT.Rows.Add(oDR)
                    nCnt += 1
                    ' Every 100 rows, the bytes consumed so far are reported as count times record
                    ' size. For example, 200 records of 100 bytes report 20000, which matches the
                    ' byte total sent in UpdatingMasterStarted.
                    If nCnt Mod 100 = 0 Then
                        RaiseEvent IncrementCounter(nCnt * Marshal.SizeOf(bseBFrDETStru))
                    End If
                Loop
                ' The final report equals the file size, so a listener reaches its total even when
                ' the row count is not a multiple of 100.
                RaiseEvent IncrementCounter(BFfileSize)
                If oDT.Rows.Count > 0 Then

                    RaiseEvent EchoMsg("Updating Scripmaster to database")
                    Dim obj = New clsADO
                    ' The rows must be in BSESERIES_Mst before the stored procedure runs, because
                    ' the procedure is invoked right after on the same connection string.
                    obj.BulkCopy(oDT, "BSESERIES_Mst", sConnStr, 300, 500)
                    obj.BuildNewSQLCommand("Proc_ScripMasterUploadBD")
                    obj.ExecuteStoredProcedure(sConnStr, Nothing)
                    oDT.Clear()

                    RaiseEvent EchoMsg("Updated to database")
                End If

                RaiseEvent UpdatingMasterComplete()
                ' True is set only on this path. The missing-file, empty-DataTable and exception
                ' paths all return False.
                ReadBFMaster = True
            Else
                RaiseEvent ErrorUpdatingMaster("BSE Scrip Detail file not found")
            End If
        Catch ex As Exception

            ErrorLog(ex)
            ' The exception details go only to ErrorLog; listeners receive an empty message.
            RaiseEvent ErrorUpdatingMaster("")
        Finally
            If oFile IsNot Nothing Then oFile.Close()
        End Try

    End Function

    '' For Pre BSE Scripmaster Upload

    Private Function PreMasterUpload(ByVal sConnStr As String) As DataTable
        ' On any failure the result stays Nothing, which ReadBCISIN checks before using it.
        PreMasterUpload = Nothing
        Try
            Dim obj = New clsADO
            Dim sSQL As String
            ' The staging table is truncated, and then its three-column schema is fetched.
            ' ReadBCISIN fills only scripcode and isin, leaving ticksize unset in each row.
            sSQL = "TRUNCATE TABLE scripmastertempbc"
            obj.ExecuteNonQuery(sSQL, sConnStr)
            sSQL = "SELECT scripcode, isin, ticksize FROM scripmastertempbc WHERE 1=0"

            PreMasterUpload = obj.GetDataTable(sSQL, sConnStr)
            PreMasterUpload.TableName = "ScripMasterBC"
            obj = Nothing
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    '' For Trading Allow Setting in BSE

    Private Function isAllowedinMaster(ByVal oBseStructure As BSEScripMaster) As String
        Try
            ' Chr turns the numeric status into a character, so a SuspStatus of 49 gives "1" and
            ' yields "N". "Y" requires both a status other than "1" and a group other than "R".
            If Chr(oBseStructure.SuspStatus) <> "1" AndAlso oBseStructure.GroupName <> "R" Then
                isAllowedinMaster = "Y"
            Else
                isAllowedinMaster = "N"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            isAllowedinMaster = "N"
        End Try
    End Function
    Public Function ReadBCISIN(ByVal sFilePath As String, ByVal sConnStr As String) As Boolean
        Dim oFile As IO.FileStream = Nothing
        Try
            If IO.File.Exists(sFilePath) Then

                Dim bseISINStru As BSEISINScrip

                oFile = IO.File.OpenRead(sFilePath)

                Dim BCfileSize As Long = oFile.Length

                bseISINStru = New BSEISINScrip

                ' The integer division gives the number of whole records. A 1050-byte file with
                ' 100-byte records announces 10, but the loop processes 11 because it includes the
                ' short trailing record.
                RaiseEvent UpdatingMasterStarted(BCfileSize \ Marshal.SizeOf(bseISINStru))

                Dim oDT As DataTable = PreMasterUpload(sConnStr)
                If oDT Is Nothing Then
                    RaiseEvent ErrorUpdatingMaster("Unable to create datatable")
                    Exit Try
                End If

                Dim lngBytesFetched As Long = 0
                Dim nCnt As Integer = 0

                Dim byteVal As Byte()

                Do While lngBytesFetched < BCfileSize
                    ReDim byteVal(Marshal.SizeOf(bseISINStru) - 1)
                    lngBytesFetched += oFile.Read(byteVal, 0, byteVal.Length)

                    bseISINStru = CType(Bytes2Struct(byteVal, bseISINStru.GetType()), BSEISINScrip)

                    Dim oDR As DataRow = oDT.NewRow
                    oDR.Item("scripcode") = bseISINStru.Scripcode
                    oDR.Item("isin") = bseISINStru.ISIN
                    oDT.Rows.Add(oDR)

                    nCnt += 1
                    If nCnt Mod 100 = 0 Then
                        ' This reader reports records counted, not bytes.
                        RaiseEvent IncrementCounter(nCnt)
                    End If
                Loop

                ' A final count is sent only when the last multiple-of-100 report did not already
                ' cover every record.
                If nCnt Mod 100 <> 0 Then
                    RaiseEvent IncrementCounter(nCnt)
                End If

                If oDT.Rows.Count > 0 Then

                    RaiseEvent EchoMsg("Updating Scripmaster to database")

                    Dim obj = New clsADO
                    ' The records go into the staging table first, and Proc_ScripISINMasterUpload
                    ' is called only afterward, so it sees the full load.
                    obj.BulkCopy(oDT, "scripmastertempbc", sConnStr, 300, 500)
                    obj.BuildNewSQLCommand("Proc_ScripISINMasterUpload")
                    obj.ExecuteStoredProcedure(sConnStr, Nothing)
                    oDT.Clear()

                    RaiseEvent EchoMsg("Updated to database")
                End If

                RaiseEvent UpdatingMasterComplete()
                ReadBCISIN = True
            Else
                RaiseEvent ErrorUpdatingMaster("BSE ISIN DEtails file not found")
            End If
        Catch ex As Exception

            ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
        Finally
            If oFile IsNot Nothing Then oFile.Close()
        End Try
    End Function

    ''' <summary>
    ''' Reads the BC Details File
    ''' </summary>
    ''' <param name="sFilePath"></param>
    ''' <param name="sConnectionString"></param>
    Public Sub ReadBCDetailsold(ByVal sFilePath As String, ByVal sConnectionString As String)
        Try

            Dim ofd As New clsFileIO
            Dim fileContents() As Byte

            If IO.File.Exists(sFilePath.Trim) = True Then
                ' The whole file is read into memory and consumed from the front, one record per
                ' pass.
                fileContents = ofd.ReadFromBin(sFilePath)
                Dim iCounter As Integer = 0
                If Not (IsNothing(fileContents)) Then


                    Dim obj = New clsADO

                    Dim sSQL As String
                    sSQL = "TRUNCATE TABLE scripmastertempbc"
                    obj.ExecuteNonQuery(sSQL, sConnectionString)
                    sSQL = "SELECT scripcode,isin  FROM scripmastertempBC WHERE 1=0"
                    Dim oDT As DataTable
                    oDT = obj.GetDataTable(sSQL, sConnectionString)
                    oDT.TableName = "ScripMasterBC"

                    Dim bseDETStru As BSEScripmasterDet
                    bseDETStru = New BSEScripmasterDet

                    ' GetUpperBound is Length minus 1, so the estimate can undercount: a 1000-byte
                    ' file with 100-byte records gives 999\100 = 9.
                    RaiseEvent UpdatingMasterStarted(fileContents.GetUpperBound(0) \ Marshal.SizeOf(bseDETStru))

                    ' The loop continues while at least two bytes remain. An empty array has upper
                    ' bound -1, which ends the loop.
                    Do While fileContents.GetUpperBound(0) >= 1

                        iCounter += 1
                        Dim BSEDiffArrData() As Byte
                        ReDim BSEDiffArrData(Marshal.SizeOf(bseDETStru) - 1)

                        If iCounter Mod 100 = 0 Then
                            RaiseEvent IncrementCounter(iCounter)
                        End If

                        ' A short tail is zero-padded up to one record so Array.Copy has enough
                        ' source bytes. ChopOff then returns an empty array, which ends the loop.
                        ' For example, a 50-byte tail is padded to 100 bytes, and 100 - 100 - 1 =
                        ' -1 gives an empty result.
                        If fileContents.Length < BSEDiffArrData.Length Then
                            ReDim Preserve fileContents(BSEDiffArrData.Length - 1)
                        End If
                        Array.Copy(fileContents, 0, BSEDiffArrData, 0, BSEDiffArrData.Length)

                        bseDETStru = CType(BuildStru(BSEDiffArrData, bseDETStru.GetType()), BSEScripmasterDet)
                        Dim oDR As DataRow = oDT.NewRow

                        oDR.Item("scripcode") = bseDETStru.scripcode
                        oDR.Item("isin") = bseDETStru.ISIN
                        oDT.Rows.Add(oDR)
                        ' Each pass copies all remaining bytes into a new array that is one record
                        ' shorter.
                        fileContents = ChopOff(fileContents, BSEDiffArrData)
                    Loop
                    If oDT.Rows.Count > 0 Then
                        obj.BulkCopy(oDT, "scripmastertempbc", sConnectionString, 300, 500)
                        obj.BuildNewSQLCommand("Proc_scripisinMasterUpload")
                        obj.ExecuteStoredProcedure(sConnectionString, Nothing)
                        oDT.Clear()
                    End If
                End If
                iCounter = 0
                ' This event is raised even when ReadFromBin returned Nothing and no rows were
                ' loaded.
                RaiseEvent UpdatingMasterComplete()

            Else
                RaiseEvent ErrorUpdatingMaster(" BSE Scrip Detail File Not Found.")
            End If


        Catch ex As Exception
            ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
        End Try
    End Sub


    ''' <summary>
    ''' Pinning keeps the garbage collector from moving the buffer while PtrToStructure reads from
    ''' its address. On an exception, the error is logged and Nothing is returned.
    ''' </summary>
    Public Function BuildStru(ByVal Buff() As Byte, ByVal MyType As Type) As Object
        Try
            Dim gch As GCHandle = GCHandle.Alloc(Buff, GCHandleType.Pinned)
            Dim st As Object = Marshal.PtrToStructure(gch.AddrOfPinnedObject, MyType)
            gch.Free()
            Return st
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Removes as many leading bytes from the first array as the second array holds
    ''' </summary>
    ''' <param name="aBytes1"></param>
    ''' <param name="aBytes2"></param>
    Public Function ChopOff(ByVal aBytes1() As Byte, ByVal aBytes2() As Byte) As Byte()
        Try
            Dim abytResult() As Byte
            ' The result length is the first length minus the second. For example, 250 and 100
            ' give 150 bytes copied from index 100 onward. Equal lengths give ReDim(-1), an empty
            ' array. A longer second array gives a negative size that throws, which is logged, and
            ' Nothing is returned.
            ReDim abytResult(aBytes1.Length - aBytes2.Length - 1)
            Array.Copy(aBytes1, aBytes2.Length, abytResult, 0, abytResult.Length)
            Return abytResult
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
