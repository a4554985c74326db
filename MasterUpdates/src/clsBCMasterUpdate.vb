' Loads BSE cash-segment scrip master data and ISIN mappings from exchange files into database
' tables. Each reader clears a staging table and fetches an empty copy of its schema with a WHERE
' 1=0 query. It fills that copy row by row, from either a pipe-delimited text file or fixed-size
' binary records marshalled into structures. It then bulk copies the rows back and runs a stored
' procedure. Events report progress to the caller: UpdatingMasterStarted first, IncrementCounter
' during the read, then UpdatingMasterComplete or ErrorUpdatingMaster.
Imports System.Runtime.InteropServices
Imports ClassLibrary
Imports ClientServer.mdlCommon
Imports System.IO


Public Class clsBCMasterUpdate
#Region "Events"
    ''' <summary>
    ''' The argument is a total that later IncrementCounter values are measured against: a byte
    ''' length in ReadBCMaster and ReadBCMaster__MAS, and an approximate record count in
    ''' ReadBCMasterold and ReadBCISIN.
    ''' </summary>
    Public Event UpdatingMasterStarted(ByVal iApproxRecs As Long)
    Public Event IncrementCounter(ByVal nVal As Long)
    Public Event UpdatingMasterComplete()
    Public Event ErrorUpdatingMaster(ByVal sMsg As String)
    Public Event EchoMsg(ByVal sMsg As String)

#End Region

#Region "Private Variables"
    ''' <summary>
    ''' Zero-based field positions in a pipe-split line of the text master. ReadBCMaster reads only
    ''' fields 0, 2, 6, 9, 12, 17 and 23, so a non-blank line with fewer than 24 fields raises an
    ''' index error that ends the whole load through the outer Catch.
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
#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Binary-record rule: a suspension byte that converts to "1", or group "R", gives "N". Unlike
    ''' the text overload, "S" and "I" are not checked here. Any exception also yields "N".
    ''' </summary>
    Private Function isAllowedinMaster(ByVal oBseStructure As BSEScripMaster) As String
        Try
            If Chr(oBseStructure.SuspStatus) = "1" OrElse oBseStructure.GroupName = "R" Then
                Return "N"
            End If

            Return "Y"
        Catch ex As Exception
            ErrorLog(ex)
            Return "N"
        End Try

    End Function


    ''' <summary>
    ''' Text-file rule: status "1", "S" or "I", or group "R", gives "N". Comparisons are exact, so
    ''' ReadBCMaster trims the status before the call.
    ''' </summary>
    Private Function isAllowedinMaster(ByVal SuspStatus As String, ByVal GroupName As String) As String
        Try
            If SuspStatus = "1" OrElse GroupName = "R" Then
                Return "N"
            End If

            If SuspStatus = "S" OrElse SuspStatus = "I" Then
                Return "N"
            End If
            Return "Y"
        Catch ex As Exception
            ErrorLog(ex)
            Return "N"
        End Try

    End Function


#End Region

#Region "Public Functions and Subs"
    'This function will read BSE BC spotted master file
    Public Function ReadBCMaster(ByVal sFilePath As String, ByVal sConnStr As String) As Boolean
        Try

            Dim slines() As String
            Dim nRowNumber As Long = 0  'Represents row number
            ' When the file is missing, ErrorUpdatingMaster is raised and the function falls
            ' through to its default return of False. The same False comes back after any
            ' exception.
            If File.Exists(sFilePath) Then
                Using oSR As StreamReader = File.OpenText(sFilePath)
                    Dim sLine As String
                    sLine = oSR.ReadLine

                    Dim oADO As New clsADO
                    ' The staging table is emptied before any row is read, so a later failure
                    ' leaves it empty rather than half-filled with old data.
                    oADO.ExecuteNonQuery("DELETE FROM scripmastertemp", sConnStr)
                    Dim sSQL As String = "SELECT * FROM scripmastertemp WITH(NOLOCK) WHERE 1=0"
                    ' The query returns no rows, only the column layout, so NewRow below produces
                    ' rows whose column names match the table that BulkCopy writes to.
                    Dim oDT As DataTable = oADO.GetDataTable(sSQL, sConnStr)
                    oDT.TableName = "ScripMasterCM"


                    RaiseEvent UpdatingMasterStarted(oSR.BaseStream.Length)
                    ' Progress step from the first line's length. Example: a 1,000,000-byte file
                    ' with 200-character lines gives 1000000\200\500+1 = 11, so an event fires
                    ' every 11 rows (about 500 in all). An empty file or a blank first line uses
                    ' a divisor of 1 in place of the first line's length.
                    Dim nRows As Integer = (oSR.BaseStream.Length \ Math.Max(Len(sLine), 1) \ 500) + 1


                    ' ReadLine returns Nothing only at end of stream, so blank lines still advance
                    ' the row counter and the progress step but add no row.
                    Do Until sLine Is Nothing
                        nRowNumber += 1
                        If nRowNumber Mod nRows = 0 Then
                            RaiseEvent IncrementCounter(oSR.BaseStream.Position)
                        End If
                        If sLine <> "" Then
                            slines = Split(sLine, "|")
                            ' The flag comes from the trimmed status, but "category" stores the
                            ' raw field. Example: a status of " S " trims to "S", giving "N" in
                            ' both allowed columns while category keeps the spaces.
                            Dim sAllowed As String = isAllowedinMaster(slines(cSTATUS_BC).Trim(), slines(cGROUPNAME_BC))

                            ' Lines whose status field is empty or only spaces are skipped
                            ' entirely, even though a flag was computed for them.
                            If slines(cSTATUS_BC).Trim() <> "" Then
                                Dim oRow As DataRow = oDT.NewRow
                                oRow("exch") = "B"
                                oRow("exchtype") = "C"
                                oRow("scripcode") = slines(cSCRIPCODE_BC)
                                oRow("name") = slines(cSCRIP_ID_BC)
                                oRow("series") = "EQ"
                                oRow("allowedtotrade") = sAllowed
                                oRow("allowedinmaster") = sAllowed
                                oRow("mktlot") = slines(cMARKETLOT_BC)
                                oRow("ISIN") = slines(cISINCODE_BC)
                                oRow("grpname") = slines(cGROUPNAME_BC)
                                oRow("category") = slines(cSTATUS_BC)
                                oRow("BrokerCirFilt") = slines(cFILLER3_BC)
                                oDT.Rows.Add(oRow)
                            End If
                        End If

                        sLine = oSR.ReadLine()


                    Loop
                    ' A final update with the end position lets a listener reach the total
                    ' announced at start, whatever the row count modulo the step.
                    RaiseEvent IncrementCounter(oSR.BaseStream.Position)
                    If oDT.Rows.Count > 0 Then

                        RaiseEvent EchoMsg("Updating Scripmaster to database")

                        ' Rows go to the staging table first; the stored procedure then works from
                        ' that table. This is why the earlier DELETE must come before the bulk
                        ' copy.
                        oADO.BulkCopy(oDT, "scripmastertemp", sConnStr, 300, 500)

                        RaiseEvent EchoMsg("Executing SP ")
                        oADO.BuildNewSQLCommand("Proc_scripMasterUploadBCNew")
                        oADO.ExecuteStoredProcedure(sConnStr, Nothing)
                        oDT.Clear()
                        RaiseEvent EchoMsg("Updated to database")


                    End If

                    oSR.Close()
                End Using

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


    ''' <summary>
    ''' Reads a binary master of back-to-back BSEScripMaster records, one Marshal.SizeOf-sized block
    ''' per pass. Example: a 10,000-byte file with 100-byte records gives 100 passes and 100 rows.
    ''' PreMasterUpload supplies the cleared staging table, and a Nothing result returns False
    ''' before any record is read.
    ''' </summary>
    Public Function ReadBCMaster__MAS(ByVal sFilePath As String, ByVal sConnStr As String) As Boolean
        Try

            Dim oTable As DataTable
            If File.Exists(sFilePath) Then
                Using oStreamReader As FileStream = File.OpenRead(sFilePath)
                Dim lLength As Long = oStreamReader.Length
                Dim buff() As Byte
                Dim lBytesRead As Long
                Dim oStructure As New BSEScripMaster
                Dim nRowNumber As Integer

                RaiseEvent UpdatingMasterStarted(lLength)
                RaiseEvent EchoMsg("Reading file " & sFilePath)

                oTable = PreMasterUpload(sConnStr)
                If oTable Is Nothing Then
                    RaiseEvent ErrorUpdatingMaster("Unable to create datatable")
                    Return False
                End If

                lBytesRead = 0
                nRowNumber = 0

                ' The loop stops on the running total of bytes returned by Read rather than on a
                ' record count, so it ends once the summed reads reach the file length.
                Do Until lBytesRead >= lLength
                    ReDim buff(Marshal.SizeOf(oStructure) - 1)
                    lBytesRead += oStreamReader.Read(buff, 0, buff.Length)
                    oStructure = Bytes2Struct(buff, oStructure.GetType())
                    Dim sAllowed As String = isAllowedinMaster(oStructure)

                    Dim oRow As DataRow = oTable.NewRow
                    oRow("exch") = "B"
                    oRow("exchtype") = "C"
                    oRow("scripcode") = oStructure.Scripcode
                    oRow("name") = oStructure.ScripId
                    oRow("series") = "EQ"
                    oRow("allowedtotrade") = sAllowed
                    oRow("allowedinmaster") = sAllowed
                    oRow("mktlot") = oStructure.MarketLot
                    oRow("grpname") = oStructure.GroupName
                    oTable.Rows.Add(oRow)
                    nRowNumber = nRowNumber + 1
                    ' Progress is raised every 100 records, as a byte offset computed from the
                    ' record count times the record size.
                    If nRowNumber Mod 100 = 0 Then
                        RaiseEvent IncrementCounter(nRowNumber * Marshal.SizeOf(oStructure) - 1)
                    End If
                Loop


                RaiseEvent IncrementCounter(lLength)
                End Using


                ' The upload happens after the Using block closes the file, so the file is
                ' released before the database work begins.
                If oTable.Rows.Count > 0 Then
                    RaiseEvent EchoMsg("Updating Scripmaster to database")
                    Dim oADO As New clsADO
                    oADO.BulkCopy(oTable, "scripmastertemp", sConnStr, 300, 500)
                    oADO.BuildNewSQLCommand("Proc_ScripMasterUploadBCNEw")
                    oADO.ExecuteStoredProcedure(sConnStr, Nothing)

                    oTable.Clear()
                    RaiseEvent EchoMsg("Updated to database")

                End If

                RaiseEvent UpdatingMasterComplete()
                Return True
            Else
                RaiseEvent ErrorUpdatingMaster("BSE Cash Scrip Master file not found")
            End If
        Catch ex As Exception
            ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster(ex.ToString)

        End Try

    End Function


    ''' <summary>
    ''' Truncates scripmastertemp and returns an empty table with its columns, named ScripMasterCM.
    ''' It returns Nothing on any exception, which ReadBCMaster__MAS checks for.
    ''' </summary>
    Private Function PreMasterUpload(ByVal sConnStr As String) As DataTable
        Try

            Dim oADO As New clsADO
            Dim sSQL As String = "TRUNCATE TABLE scripmastertemp"
            oADO.ExecuteNonQuery(sSQL, sConnStr)

            sSQL = "SELECT * FROM scripmastertemp WHERE 1=0"
            Dim oDT As DataTable = oADO.GetDataTable(sSQL, sConnStr)
            oDT.TableName = "ScripMasterCM"

            oADO = Nothing

            Return oDT
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try

    End Function

    'This function will read BSE BC spotted master file
    Public Sub ReadBCMasterold(ByVal sFilePath As String, ByVal sConnectionString As String)
        Try
            Dim oFileIO As New clsFileIO
            If File.Exists(sFilePath) Then
                Dim oBytes As Byte()
                oBytes = oFileIO.ReadFromBin(sFilePath)
                Dim counter As Integer = 0

                'Code to ready from Binary file format
                If Not IsNothing(oBytes) Then
                    Dim oADO As New clsADO
                    Dim sSQL As String = "TRUNCATE TABLE scripmastertemp"
                    oADO.ExecuteNonQuery(sSQL, sConnectionString)

                    sSQL = "SELECT *  FROM scripmastertemp WHERE 1=0"
                    Dim oDT As DataTable = oADO.GetDataTable(sSQL, sConnectionString)
                    oDT.TableName = "ScripMasterCM"

                    Dim oStructure As New BSEScripMaster
                    ' Approximate record count from the upper bound. Example: 1,000 bytes with
                    ' 100-byte records gives 999 \ 100 = 9.
                    RaiseEvent UpdatingMasterStarted(oBytes.GetUpperBound(0) \ Marshal.SizeOf(oStructure))
                    ' The loop continues while at least two bytes remain. After the last whole
                    ' record, ChopOff returns a zero-length array whose upper bound is -1, ending
                    ' the loop.
                    Do While oBytes.GetUpperBound(0) >= 1
                        counter += 1
                        Dim aStructure(Marshal.SizeOf(oStructure) - 1) As Byte
                        If counter Mod 100 = 0 Then
                            ' Progress here is the number of records processed so far, not a byte
                            ' position.
                            RaiseEvent IncrementCounter(counter)
                        End If

                        Array.Copy(oBytes, 0, aStructure, 0, aStructure.Length)
                        oStructure = BuildStru(aStructure, oStructure.GetType())
                        Dim sAllowed As String = isAllowedinMaster(oStructure)
                        Dim oRow As DataRow = oDT.NewRow
                        oRow("exch") = "B"
                        oRow("exchtype") = "C"
                        oRow("scripcode") = oStructure.Scripcode
                        oRow("name") = oStructure.ScripId
                        oRow("series") = "EQ"
                        oRow("allowedtotrade") = sAllowed
                        oRow("allowedinmaster") = sAllowed
                        oRow("mktlot") = oStructure.MarketLot
                        oRow("grpname") = oStructure.GroupName

                        oDT.Rows.Add(oRow)

                        oBytes = ChopOff(oBytes, aStructure)

                    Loop

                    If oDT.Rows.Count > 0 Then
                        oADO.BulkCopy(oDT, "scripmastertemp", sConnectionString, 300, 500)
                        oADO.BuildNewSQLCommand("Proc_scripMasterUpload")
                        oADO.ExecuteStoredProcedure(sConnectionString, Nothing)
                        oDT.Clear()
                    End If
                End If


                counter = 0
                RaiseEvent UpdatingMasterComplete()
            Else
                RaiseEvent ErrorUpdatingMaster("BSE Cash Scrip Master file not found")
            End If
        Catch ex As Exception
            ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
        End Try
    End Sub

    'This method will read BSE Cash ISIN information
    Public Function ReadBCISIN(ByVal sFilePath As String, ByVal sConnectionString As String) As Boolean
        Try
            Dim nCounter As Integer
            Dim oFileIO As New clsFileIO
            Dim oBytes As Byte()
            oBytes = oFileIO.ReadFromBin(sFilePath)
            Dim counter As Integer = 0


            'Code to ready from Binary file format
            If Not IsNothing(oBytes) Then
                Dim oADO As New clsADO
                ' Unlike the master readers, the bulk copy targets bseisin itself, so the table is
                ' emptied before refilling and then handed to Proc_ScripISINMasterUploadnew.
                Dim sSQL As String = "DELETE FROM bseisin"
                oADO.ExecuteNonQuery(sSQL, sConnectionString)

                sSQL = "SELECT scripcode,isin  FROM bseisin WHERE 1=0"
                Dim oDT As DataTable = oADO.GetDataTable(sSQL, sConnectionString)
                oDT.TableName = "bseisin"

                Dim oStructure As New BSEISINScrip
                RaiseEvent UpdatingMasterStarted(oBytes.GetUpperBound(0) \ Marshal.SizeOf(oStructure))
                Do While oBytes.GetUpperBound(0) >= 1
                    counter += 1
                    Dim aStructure(Marshal.SizeOf(oStructure) - 1) As Byte
                    If counter Mod 100 = 0 Then
                        RaiseEvent IncrementCounter(counter)
                    End If

                    Array.Copy(oBytes, 0, aStructure, 0, aStructure.Length)
                    oStructure = BuildStru(aStructure, oStructure.GetType())

                    Dim oRow As DataRow = oDT.NewRow
                    oRow("scripcode") = oStructure.Scripcode
                    oRow("isin") = oStructure.ISIN

                    oDT.Rows.Add(oRow)

                    oBytes = ChopOff(oBytes, aStructure)
                    nCounter += 1
                    If nCounter Mod 100 = 0 Then
                        RaiseEvent IncrementCounter(nCounter)
                    End If
                Loop
                RaiseEvent IncrementCounter(nCounter)


                If oDT.Rows.Count > 0 Then
                    RaiseEvent EchoMsg("Updating Scripmaster to database")

                    oADO.BulkCopy(oDT, "bseisin", sConnectionString, 300, 500)
                    oADO.BuildNewSQLCommand("Proc_ScripISINMasterUploadnew")
                    oADO.ExecuteStoredProcedure(sConnectionString, Nothing)
                    oDT.Clear()
                    RaiseEvent EchoMsg("Updated to database")
                End If
            End If

            counter = 0
            RaiseEvent UpdatingMasterComplete()
            Return True
        Catch ex As Exception
            ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("")
        End Try
    End Function

    ''' <summary>
    ''' Pins the byte array so its address stays fixed while Marshal.PtrToStructure copies it into a
    ''' new instance of MyType, then releases the pin. Any exception is logged and Nothing is
    ''' returned.
    ''' </summary>
    Public Function BuildStru(ByVal Buff() As Byte, ByVal MyType As Type) As Object
        'Convert from buffer in to structure
        Try
            Dim ms As GCHandle = GCHandle.Alloc(Buff, GCHandleType.Pinned)
            Dim str As Object = Marshal.PtrToStructure(ms.AddrOfPinnedObject(), MyType)
            ms.Free()
            Return str
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns a new array holding aBytes1 without its first aBytes2.Length bytes; only the length
    ''' of aBytes2 is used, not its contents. Example: lengths 250 and 100 give a 150-byte array
    ''' copied from positions 100 to 249.
    ''' </summary>
    Public Function ChopOff(ByVal aBytes1 As Byte(), ByVal aBytes2 As Byte()) As Byte()
        Try
            Dim aBytes3(aBytes1.Length - aBytes2.Length - 1) As Byte
            Array.Copy(aBytes1, aBytes2.Length, aBytes3, 0, aBytes3.Length)
            Return aBytes3
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function
#End Region


End Class
