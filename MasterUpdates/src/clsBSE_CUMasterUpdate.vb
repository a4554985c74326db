' Loads a comma-separated BSE currency contract master file into the ScripMasterBSESX table and
' then runs a stored procedure on what was loaded. ReadMaster empties the table and takes its
' empty schema as a DataTable. It then maps each data line's fields into a new row, using the
' fixed positions held in the constants below, and bulk copies all the rows in one pass. Null2Dbl
' converts the strike price text to a number. The host follows progress through the events:
' UpdatingMasterStarted, IncrementCounter and EchoMsg, ending in UpdatingMasterComplete on success
' or ErrorUpdatingMaster on failure.
Imports ClassLibrary

Public Class clsBSE_CUMasterUpdate


    ''' <summary>
    ''' The Long arguments of UpdatingMasterStarted and IncrementCounter are byte counts of the
    ''' file, not record counts, so a host can show the fraction of bytes read.
    ''' </summary>
    Event UpdatingMasterStarted(ByVal iApproxRecs As Long)
    Event IncrementCounter(ByVal nVal As Long)
    Event UpdatingMasterComplete()
    Event ErrorUpdatingMaster(ByVal sMsg As String)
    Event EchoMsg(ByVal sMsg As String)

    'Fields positions in the BSE curr satrt------------
    Private Const cSeriesID As Short = 0
    Private Const cAssetToken As Short = 1             '
    Private Const cInstrumentType As Short = 2         '
    Private Const cSymbol As Short = 3                 '
    Private Const cFiller0 As Short = 4                '
    Private Const cFiller1 As Short = 5                '
    Private Const cExpiry As Short = 6
    Private Const cStrikePrice As Short = 7            '
    Private Const cOptionType As Short = 8             '
    Private Const cPrecision As Short = 9              '
    Private Const cFiller2 As Short = 10               '
    Private Const cFiller3 As Short = 11
    Private Const cPartitionID As Short = 12
    Private Const cFiller4 As Short = 13
    Private Const cFiller5 As Short = 14
    Private Const cFiller6 As Short = 15
    Private Const cFiller7 As Short = 16
    Private Const cFiller8 As Short = 17
    Private Const cFiller9 As Short = 18
    Private Const cFiller10 As Short = 19
    Private Const cFiller11 As Short = 20
    Private Const cFiller12 As Short = 21
    Private Const cFiller13 As Short = 22
    Private Const cFiller14 As Short = 23
    Private Const cFiller15 As Short = 24
    Private Const cFiller16 As Short = 25
    Private Const cStartDate As Short = 26
    Private Const cSetlDate As Short = 27
    Private Const cProductID As Short = 28
    Private Const cFiller17 As Short = 29
    Private Const cLotSize As Short = 30
    Private Const cBoardLotQty As Short = 31
    Private Const cTickSize As Short = 32
    Private Const cFiller18 As Short = 33
    Private Const cFiller19 As Short = 34
    Private Const cFiller20 As Short = 35
    Private Const cInstruID As Short = 36
    Private Const cFiller21 As Short = 37
    Private Const cFiller22 As Short = 38
    Private Const cFiller23 As Short = 39
    Private Const cFiller24 As Short = 40
    Private Const cFiller25 As Short = 41
    Private Const cFiller26 As Short = 42
    Private Const cFiller27 As Short = 43
    Private Const cFiller28 As Short = 44
    Private Const cFiller29 As Short = 45
    Private Const cFiller30 As Short = 46
    Private Const cFiller31 As Short = 47
    Private Const cExStartDate As Short = 48
    Private Const cExEndDate As Short = 49
    Private Const cFiller32 As Short = 50
    Private Const cQtyMultiplier As Short = 51
    Private Const cFiller33 As Short = 52
    Private Const cInstrumentName As Short = 53
    Private Const cFiller34 As Short = 54
    Private Const cFiller35 As Short = 55
    Private Const cFiller36 As Short = 56
    Private Const cUnderlyingMarket As Short = 57
    Private Const cFiller37 As Short = 58
    Private Const cContractType As Short = 59
    Private Const cFiller38 As Short = 60
    Private Const cFiller39 As Short = 61
    Private Const cFiller40 As Short = 62
    Private Const cFiller41 As Short = 63
    Private Const cFiller42 As Short = 64
    Private Const cFiller43 As Short = 65
    Private Const cFiller44 As Short = 66
    Private Const cBasePrice As Short = 67
    ''' <summary>
    ''' cDeleteFlag is the highest index read, so each non-blank line with a non-blank first field
    ''' needs at least 69 comma-separated fields. A shorter line makes the array lookup throw, and
    ''' the Catch in ReadMaster then ends the whole load.
    ''' </summary>
    Private Const cDeleteFlag As Short = 68
    'end of fields position of txt file---------------

    ' Read the FO bse curr file
    Public Function ReadMaster(ByVal sFilePath As String, ByVal sConnectionString As String) As Boolean
        ' Returns True after a full load and False when the file is missing. It also returns False
        ' after any exception, because the Catch path has no Return and a Boolean function then
        ' yields its default False.
        Dim aryFldAsPerGrp() As String
        Dim nRecCount As Long = 0
        Dim sLine As String
        Dim fStream As System.IO.StreamReader
        Dim tblCurrMaster As DataTable
        Dim iTimeReqd As Int32
        Dim adoBase As clsADO
        Dim sSql As String
        Dim drNew As DataRow
        Try
            ' A missing file is reported before the table is touched, so the existing rows in
            ' ScripMasterBSESX stay in place.
            If Not System.IO.File.Exists(sFilePath.Trim) Then
                RaiseEvent ErrorUpdatingMaster("Currency Master File not found")
                Return False
            End If

            fStream = System.IO.File.OpenText(sFilePath)
            Using fStream
                ' Consumes the header line. The ReadLine after the truncate then holds the first
                ' data line, which is both the loop's first record and the sample for the progress
                ' estimate.
                sLine = fStream.ReadLine
                adoBase = New clsADO

                'Truncate the Bse Txn table and Empty the Bse Txn
                adoBase.ExecuteNonQuery("TRUNCATE TABLE ScripMasterBSESX", sConnectionString)
                ' The table is emptied before any line is parsed, so a failure later in the file
                ' leaves it empty rather than holding the previous load. WHERE 1=0 returns no rows
                ' but the full column schema, which gives a DataTable whose columns match the
                ' destination for BulkCopy.
                sSql = "SELECT * " & vbCrLf & _
                       " FROM ScripMasterBSESX WHERE 1=0"

                tblCurrMaster = adoBase.GetDataTable(sSql, sConnectionString)
                tblCurrMaster.TableName = "ScripMasterBSESX"

                'Leave the first record as it contains field names
                sLine = fStream.ReadLine
                ' StreamReader reads ahead into a buffer, so BaseStream.Position here and in
                ' IncrementCounter is the buffered position, which can run ahead of the line being
                ' parsed.
                RaiseEvent UpdatingMasterStarted(fStream.BaseStream.Length)
                ' Estimates the line count from the first data line's length and spaces about 50
                ' progress events across it; the +1 keeps the divisor above zero. Example:
                ' 1,000,000 bytes with 400-character lines gives 2500 \ 50 + 1 = 51, one event
                ' every 51 lines. A file with no data line or an empty first data line uses a
                ' divisor of 1 in place of the line's length.
                iTimeReqd = (fStream.BaseStream.Length \ Math.Max(Len(sLine), 1)) \ 50 + 1

                ' ReadLine returns Nothing only at end of file. Blank lines come back as empty
                ' strings, so they stay in the loop and are counted.
                Do Until sLine Is Nothing
                    nRecCount += 1
                    ' nRecCount counts every line, including blank and skipped ones, so progress
                    ' events keep to the estimated spacing.
                    If nRecCount Mod iTimeReqd = 0 Then
                        RaiseEvent IncrementCounter(fStream.BaseStream.Position)
                    End If
                    If sLine <> "" Then
                        'process only non blank lines
                        aryFldAsPerGrp = Split(sLine, ",")
                        If aryFldAsPerGrp(cSeriesID).Trim = "" Then
                            ' a record is getting inserted with a null value in the Series fld.
                            ' Bypass such illegal records.
                        Else
                            drNew = tblCurrMaster.NewRow
                            With drNew
                                .Item("SeriesID") = aryFldAsPerGrp(cSeriesID)
                                ' An empty InstruID or PartitionID is stored as 0 instead of an
                                ' empty string.
                                If aryFldAsPerGrp(cInstruID) <> "" Then
                                    .Item("InstruID") = aryFldAsPerGrp(cInstruID)
                                Else
                                    .Item("InstruID") = 0
                                End If


                                If aryFldAsPerGrp(cPartitionID) <> "" Then
                                    .Item("PartitionID") = aryFldAsPerGrp(cPartitionID)
                                Else
                                    .Item("PartitionID") = 0
                                End If
                                ' The remaining fields are assigned as raw strings and the DataRow
                                ' converts them to each column's type. A value that does not
                                ' convert throws, which ends the whole load in the Catch.
                                .Item("AssetToken") = aryFldAsPerGrp(cAssetToken)
                                .Item("InstrumentType") = aryFldAsPerGrp(cInstrumentType)

                                .Item("Symbol") = aryFldAsPerGrp(cSymbol)
                                .Item("Filler0") = aryFldAsPerGrp(cFiller0)
                                .Item("Filler1") = aryFldAsPerGrp(cFiller1)
                                .Item("Expiry") = aryFldAsPerGrp(cExpiry)
                                ' StrikePrice is the one field converted explicitly, through
                                ' Null2Dbl, so an empty or unparsable strike price becomes 0
                                ' instead of stopping the load.
                                .Item("StrikePrice") = Null2Dbl(aryFldAsPerGrp(cStrikePrice))
                                .Item("OptionType") = aryFldAsPerGrp(cOptionType)
                                .Item("Precision") = aryFldAsPerGrp(cPrecision)


                                .Item("Filler2") = aryFldAsPerGrp(cFiller2)
                                .Item("Filler3") = aryFldAsPerGrp(cFiller3)

                                .Item("Filler4") = aryFldAsPerGrp(cFiller4)
                                .Item("Filler5") = aryFldAsPerGrp(cFiller5)
                                .Item("Filler6") = aryFldAsPerGrp(cFiller6)
                                .Item("Filler7") = aryFldAsPerGrp(cFiller7)
                                .Item("Filler8") = aryFldAsPerGrp(cFiller8)
                                .Item("Filler9") = aryFldAsPerGrp(cFiller9)
                                .Item("Filler10") = aryFldAsPerGrp(cFiller10)
                                .Item("Filler11") = aryFldAsPerGrp(cFiller11)
                                .Item("Filler12") = aryFldAsPerGrp(cFiller12)
                                .Item("Filler13") = aryFldAsPerGrp(cFiller13)
                                .Item("Filler14") = aryFldAsPerGrp(cFiller14)
                                .Item("Filler15") = aryFldAsPerGrp(cFiller15)
                                .Item("Filler16") = aryFldAsPerGrp(cFiller16)
                                .Item("StartDate") = aryFldAsPerGrp(cStartDate)
                                .Item("SetlDate") = aryFldAsPerGrp(cSetlDate)
                                .Item("ProductID") = aryFldAsPerGrp(cProductID)

                                .Item("Filler17") = aryFldAsPerGrp(cFiller17)
                                .Item("LotSize") = aryFldAsPerGrp(cLotSize)
                                .Item("BoardLotQty") = aryFldAsPerGrp(cBoardLotQty)
                                .Item("TickSize") = aryFldAsPerGrp(cTickSize)
                                .Item("Filler18") = aryFldAsPerGrp(cFiller18)
                                .Item("Filler19") = aryFldAsPerGrp(cFiller19)
                                .Item("Filler20") = aryFldAsPerGrp(cFiller20)
                                If aryFldAsPerGrp(cInstruID) <> "" Then .Item("InstruID") = aryFldAsPerGrp(cInstruID)
                                .Item("Filler21") = aryFldAsPerGrp(cFiller21)
                                .Item("Filler22") = aryFldAsPerGrp(cFiller22)
                                .Item("Filler23") = aryFldAsPerGrp(cFiller23)
                                .Item("Filler24") = aryFldAsPerGrp(cFiller24)
                                .Item("Filler25") = aryFldAsPerGrp(cFiller25)
                                .Item("Filler26") = aryFldAsPerGrp(cFiller26)
                                .Item("Filler27") = aryFldAsPerGrp(cFiller27)
                                .Item("Filler28") = aryFldAsPerGrp(cFiller28)
                                .Item("Filler29") = aryFldAsPerGrp(cFiller29)
                                .Item("Filler30") = aryFldAsPerGrp(cFiller30)
                                .Item("Filler31") = aryFldAsPerGrp(cFiller31)
                                .Item("ExStartDate") = aryFldAsPerGrp(cExStartDate)
                                .Item("ExEndDate") = aryFldAsPerGrp(cExEndDate)
                                .Item("Filler32") = aryFldAsPerGrp(cFiller32)
                                .Item("QtyMultiplier") = aryFldAsPerGrp(cQtyMultiplier)
                                .Item("Filler33") = aryFldAsPerGrp(cFiller33)
                                .Item("InstrumentName") = aryFldAsPerGrp(cInstrumentName)
                                .Item("Filler34") = aryFldAsPerGrp(cFiller34)
                                .Item("Filler35") = aryFldAsPerGrp(cFiller35)
                                .Item("Filler36") = aryFldAsPerGrp(cFiller36)

                                .Item("UnderlyingMarket") = aryFldAsPerGrp(cUnderlyingMarket)
                                .Item("Filler37") = aryFldAsPerGrp(cFiller37)
                                .Item("ContractType") = aryFldAsPerGrp(cContractType)
                                .Item("Filler38") = aryFldAsPerGrp(cFiller38)
                                .Item("Filler39") = aryFldAsPerGrp(cFiller39)
                                .Item("Filler40") = aryFldAsPerGrp(cFiller40)
                                .Item("Filler41") = aryFldAsPerGrp(cFiller41)
                                .Item("Filler42") = aryFldAsPerGrp(cFiller42)
                                .Item("Filler43") = aryFldAsPerGrp(cFiller43)
                                .Item("Filler44") = aryFldAsPerGrp(cFiller44)
                                .Item("BasePrice") = aryFldAsPerGrp(cBasePrice)
                                .Item("DeleteFlag") = aryFldAsPerGrp(cDeleteFlag)
                            End With
                            ' All rows are held in memory until the file is finished; nothing
                            ' reaches the database during the loop.
                            tblCurrMaster.Rows.Add(drNew)
                        End If
                    End If
                    sLine = fStream.ReadLine
                Loop
                ' This final report shows the last position even when the line count is not a
                ' multiple of iTimeReqd.
                RaiseEvent IncrementCounter(fStream.BaseStream.Position)

                ' When no row was kept (header only, blank lines, or blank SeriesIDs), nothing is
                ' copied and the procedure does not run, so the table stays empty after the
                ' truncate.
                If tblCurrMaster.Rows.Count > 0 Then
                    RaiseEvent EchoMsg("Updating Scripmaster to database")
                    adoBase.BulkCopy(tblCurrMaster, "ScripMasterBSESX", sConnectionString, 300, 500)

                    ' The stored procedure runs only after BulkCopy returns, so it works on the
                    ' complete set of loaded rows.
                    adoBase.BuildNewSQLCommand("Proc_scripMasterUploadBSECurr")
                    adoBase.ExecuteStoredProcedure(sConnectionString, Nothing)

                    ' Clearing the rows releases the in-memory copy once the database holds the
                    ' data.
                    tblCurrMaster.Clear()

                    RaiseEvent EchoMsg("Updated to database")

                End If
                fStream.Close()
            End Using
            RaiseEvent UpdatingMasterComplete()
            Return True
        Catch ex As Exception
            ' The exception detail goes only to the log; the host receives a fixed message.
            ClassLibrary.ErrorLog(ex)
            RaiseEvent ErrorUpdatingMaster("Error uploading BSE Currency Master")
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 for an empty string and the CDbl value otherwise; CDbl follows the current
    ''' culture's number format. When CDbl throws, the error is logged and the function returns its
    ''' default 0, because the Catch has no Return. For example, "12.5" gives 12.5, while "" or
    ''' "abc" gives 0.
    ''' </summary>
    Private Function Null2Dbl(ByVal sval As String) As Double
        Try
            Dim dblVal As Double
            dblVal = 0
            If sval <> "" Then
                dblVal = CDbl(sval)
            End If
            Return dblVal
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
        End Try
    End Function

End Class
