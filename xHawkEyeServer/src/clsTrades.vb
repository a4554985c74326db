' Polls an exchange trade or order file on a timer and loads only the bytes added since the last
' read into a DataTable, with one string column per fixed width. It then pushes those rows into a
' SQL Server staging table, runs that upload type's stored procedure and recalculates margins.
' Setting isActive starts a Timers.Timer whose Elapsed handler ReadTrades calls ReadnUpdateFile;
' StartTradeReading does the same read once. The resume offset for each upload type lives in
' shared mdlCommon globals; it is advanced after that type's stored procedure completes and is
' reset to zero by StartReloadTrades. Counts and failures reach listeners through events that
' carry Row minus one.
#Region "API"
Imports System.Timers
Imports System.IO
Imports ClassLibrary
Imports xHawkEyeStructures.mdlStructures
Imports System.Data.SqlClient
Imports [Custom] = xHawkEyeStructures.Custom


Imports System.Threading
Imports Microsoft.Office.Interop
Imports UTIL.CLIENT_STRUCTURES
Imports CPath = System.IO.Path
Public Class ClsTrades
	''' <summary>
	''' Read state shared between timer ticks: 0 means the first batch is not yet validated, 1 means
	''' it passed, and 2 means ValidateTradeData rejected it. ReadTrades reads only in states 0 and
	''' 1, and no method of this class moves the state back from 2.
	''' </summary>
	Private shtCurrState As Int16 = 0
	Private sPosnFile As String = System.Windows.Forms.Application.StartupPath + "\SPAN\ReadPos" + Now.ToString("yyyyMMMdd") + ".dat"
	''' <summary>
	''' Row index supplied by the caller. Every event reports m_irow - 1, so an object built with
	''' Row 3 reports 2 to its listeners.
	''' </summary>
	Dim m_irow As Integer

#Region "DECLARATION OF PROPERTIES"
	Private m_sFileName As String
	Private m_UploadType As mdlCommon.eUploadType
	Private m_TradeUploaded As Short
	Private m_oTimer As Timers.Timer
	Private m_bisActive As Boolean

	Private m_iTimeInterval As Integer
	Private m_Stop As Boolean
	Private m_isError As Boolean
	Private M_SEG As [Custom].ExchSegment
	''' <summary>
	''' Guards ReadnUpdateFile in ReadTrades so that two Elapsed ticks, which System.Timers raises
	''' on pool threads, never read and upload the file at the same time.
	''' </summary>
	Private ReadOnly m_oReadLock As New Object

#End Region

#Region "CONSTRUCTOR"
	''' <summary>
	''' Only stores the settings. TimeInterval is not a parameter, so it must be set before isActive
	''' is switched on, because StartSending reads it.
	''' </summary>
	Public Sub New(ByVal UploadType As mdlCommon.eUploadType, ByVal sFilePath As String, ByVal iRow As Integer, ByVal isStop As Boolean, ByVal Seg As [Custom].ExchSegment)
		Try
			m_UploadType = UploadType
			m_sFileName = sFilePath
			m_Stop = isStop
			m_irow = iRow
			M_SEG = Seg

		Catch ex As Exception
			ClassLibrary.mdlCommon.ErrorLog(ex)
		End Try
	End Sub
	''' <summary>
	''' Private, so instances can only be built through the parameterised constructor.
	''' </summary>
	Private Sub New()
		Try
		Catch ex As Exception
			ClassLibrary.mdlCommon.ErrorLog(ex)
		End Try
	End Sub
#End Region

#Region "PROPERTIES"
	Public Property [FileName]() As String
		Get
			Return m_sFileName
		End Get
		Set(ByVal value As String)
			m_sFileName = value
		End Set
	End Property
	Public Property [UploadType]() As mdlCommon.eUploadType
		Get
			Return m_UploadType
		End Get
		Set(ByVal value As mdlCommon.eUploadType)
			m_UploadType = value
		End Set
	End Property
	Public Property [TradeUploaded]() As Int16
		Get
			Return m_TradeUploaded
		End Get
		Set(ByVal Value As Int16)
			m_TradeUploaded = Value
		End Set
	End Property
	Public Property Row() As Integer
		Get
			Return m_irow
		End Get
		Set(ByVal Value As Integer)
			m_irow = Value
		End Set
	End Property
	''' <summary>
	''' Each call builds a new timer from TimeInterval. An interval of zero or less makes Timer
	''' throw ArgumentException; that is logged here and reading stays off.
	''' </summary>
	Public Sub StartSending()
		Try
			m_oTimer = New Timers.Timer

			AddHandler m_oTimer.Elapsed, AddressOf ReadTrades

			m_oTimer.Interval = m_iTimeInterval
			m_oTimer.Enabled = True
			m_oTimer.Start()
		Catch ex As Exception
			ClassLibrary.mdlCommon.ErrorLog(ex)
		End Try
	End Sub
	''' <summary>
	''' Stops the timer but keeps the object; a later StartSending creates a fresh one.
	''' </summary>
	Public Sub StopSending()
		Try
			'Stop Timer
			If Not IsNothing(m_oTimer) Then
				m_oTimer.Stop()
				m_oTimer.Enabled = False
			End If
		Catch ex As Exception
			ClassLibrary.mdlCommon.ErrorLog(ex)
		End Try
	End Sub
	''' <summary>
	''' One-off read outside the timer. The count is the number of rows loaded, or 0 when nothing
	''' was loaded or the read failed.
	''' </summary>
	Public Sub StartTradeReading()
		Try
			RaiseEvent UpdateNoofTradeCount(ReadnUpdateFile(), m_irow - 1)
		Catch ex As Exception
			ClassLibrary.mdlCommon.ErrorLog(ex)
		End Try
	End Sub
	''' <summary>
	''' Setting the flag also starts or stops the timer. ReadTrades checks the flag again on each
	''' tick, so a tick already queued when it turns False does nothing.
	''' </summary>
	Public Property [isActive]() As Boolean
		Get
			Return m_bisActive
		End Get
		Set(ByVal Value As Boolean)
			m_bisActive = Value
			Select Case Value
				Case True
					Me.StartSending()
				Case False
					Me.StopSending()
			End Select
		End Set
	End Property
	Public Property TimeInterval() As Integer
		Get
			Return m_iTimeInterval
		End Get
		Set(ByVal Value As Integer)
			m_iTimeInterval = Value
		End Set
	End Property
	Public Property [isTradeStop]() As Boolean
		Get
			Return m_Stop
		End Get
		Set(ByVal value As Boolean)
			m_Stop = value
		End Set
	End Property
	Public Property [IsErrorOccured]() As Boolean
		Get
			Return m_isError
		End Get
		Set(ByVal value As Boolean)
			m_isError = value
		End Set
	End Property
	Public Property [Seg]() As [Custom].ExchSegment
		Get
			Return M_SEG
		End Get
		Set(ByVal value As [Custom].ExchSegment)
			M_SEG = value
		End Set
	End Property
#End Region

#Region "DECLARATION OF EVENTS"
	Public Event UpdateNoofTradeCount(ByVal iTradeCount As Long, ByVal Row As Integer)
	Public Event ReloadDone(ByVal Row As Integer)
	Public Event ErrorOccured(ByVal Row As Integer)
	Public Event TradeFileContinuousRead(ByVal iTradeCount As Long, ByVal Row As Integer)
#End Region

#Region "METHODS"
	''' <summary>
	''' Elapsed handler. If an earlier tick still holds the lock, this tick skips reading instead of
	''' waiting, but TradeFileContinuousRead is still raised, with 0. The counter is local, so each
	''' event carries only this tick's rows.
	''' </summary>
	Public Sub ReadTrades(ByVal sender As Object, ByVal e As ElapsedEventArgs)
		Try
			Dim m_iTimerCount As Long
			If m_bisActive = True Then

				If shtCurrState = 0 OrElse shtCurrState = 1 Then
					If Monitor.TryEnter(m_oReadLock) Then
						Try
							m_iTimerCount += ReadnUpdateFile() 'This Function returns nooftradecount to update in GUI
						Finally
							Monitor.Exit(m_oReadLock)
						End Try
					End If
				End If
				'Raise Event of Continuos trade Reading
				RaiseEvent TradeFileContinuousRead(m_iTimerCount, m_irow - 1)
			End If
		Catch ex As Exception
			ClassLibrary.mdlCommon.ErrorLog(ex)
		End Try

	End Sub
	''' <summary>
	''' Returns the rows loaded in this pass. It returns 0 when the file name is empty, the file is
	''' missing, no new line was read, validation rejected the batch, or an exception was caught.
	''' </summary>
	Private Function ReadnUpdateFile() As Long
		Dim sr As StreamReader = Nothing
		Try
			' The length of the chosen width array fixes the number of DataTable columns; each
			' entry is the most characters kept for that field.
			Dim icolwidth() As Short = Nothing
			Dim icurrfilepos As Long
			Select Case m_UploadType
				Case mdlCommon.eUploadType.NCash
					icurrfilepos = mdlCommon.g_iNCLinesRead

					'New Format
					icolwidth = {16, 2, 10, 2, 25, 2, 2, 2, 5, 3, 1, 9, 12, 1, 10, 12, 1, 4, 2, 20, 20, 16, 5, 20, 15}


				Case mdlCommon.eUploadType.NDeriv, mdlCommon.eUploadType.NDPro
					icurrfilepos = mdlCommon.g_iNDLinesRead
					' NDPro uses the NDeriv layout but resumes from its own offset.
					If m_UploadType = mdlCommon.eUploadType.NDPro Then icurrfilepos = g_iNDPLinesRead
					icolwidth = {8, 2, 6, 10, 9, 10, 2, 25, 2, 3, 2, 5, 3, 1, 9, 12, _
					   1, 10, 12, 5, 7, 20, 20, 16, 5, 20, 15}

				Case mdlCommon.eUploadType.MXSymbol
					icurrfilepos = mdlCommon.g_iMXScripLinesRead
					icolwidth = {8, 12, 10, 10, 2, 10, 20, 5, 10, 10, 10, 10, 10, _
					10, 10, 10, 10, 12, 10, 12, 10, 10, 25, 10, 10, 10, _
					12, 12, 10, 10, 10, 10, 10, 10, 10, 10, 10, 12, 10, _
					50, 10, 12, 12, 50, 25, 10, 10, 10, 10, 10, 10, 10, _
					10, 6, 12, 10, 10, 10, 10, 10, 10, 10, 10, 10, 10, _
					10, 10, 10, 10, 10, 10, 10, 10, 10, 10, 10, 10, 10, _
					10, 100, 10, 10, 10, 10, 10, 10, 10, 10, 10, 10, 10, _
					10, 10, 10, 10, 10, 10, 10, 10}
				Case mdlCommon.eUploadType.MXCurr
					icurrfilepos = mdlCommon.g_iMXLinesRead
					icolwidth = {7, 2, 2, 6, 10, 9, 2, 10, 2, 25, 2, 3, 2, 10, _
					 2, 1, 9, 12, 1, 10, 12, 12, 5, 7, 20, 20, 15, _
					 5, 50, 20, 20, 15, 12}
				Case mdlCommon.eUploadType.NCDEX
					icurrfilepos = mdlCommon.g_iDXLinesRead
					icolwidth = {8, 2, 6, 10, 25, 10, 2, 25, 2, 3, 2, 10, 10, _
					 5, 9, 15, 10, 20, 12, 5, 10, 25, 25, 20, 10}
				Case mdlCommon.eUploadType.MXCurrBC
					icurrfilepos = mdlCommon.g_iTXlinesRead
					icolwidth = {8, 2, 2, 6, 10, 12, 10, 2, 10, 25, 2, 3, 2, 10, _
					 10, 5, 6, 10, 10, 20, 10, 5, 10, 12, 12, 12, _
					 20, 5, 50, 12, 12}

				Case mdlCommon.eUploadType.NCurr
					icurrfilepos = mdlCommon.g_iCULinesRead
					icolwidth = {8, 2, 6, 10, 9, 10, 2, 25, 2, 3, 2, 5, 3, 1, 9, _
								 12, 1, 10, 12, 5, 7, 20, 20, 16, 5, 20}
				Case mdlCommon.eUploadType.NOrder
					icurrfilepos = mdlCommon.g_iOrderRecds
					' Width 0 stores the field as an empty string: PadRight(1) followed by
					' Remove(0) leaves nothing.
					icolwidth = {16, 1, 6, 9, 5, 0, 0, 17, 1, 2, 1, 5, 1, 1, 1, _
									   1, 4, 4, 1, 1, 1, 5, 5, 1, 0, 1, 1, 5, _
									   0, 4, 5, 16, 2, 16, 5}
			End Select
			' An upload type with no case above leaves icolwidth Nothing, so icolwidth.Length
			' below throws and the pass is treated as a failure.
			If m_sFileName <> "" Then
				If File.Exists(m_sFileName) Then
					' FileShare.ReadWrite lets the file be opened while another process is still
					' writing to it.
					Dim fs As New FileStream(m_sFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
					sr = New StreamReader(fs)

					' Seek to the byte offset saved by the last successful pass; an offset of 0
					' rereads the whole file.
					sr.BaseStream.Position = icurrfilepos
					Dim tradebook As New DataTable
					' ReadToEnd leaves BaseStream.Position at the end of the file, and that
					' position is what each case below stores as the next offset.
					Dim str As String = sr.ReadToEnd
					' Blank entries, from empty lines or from the text after a final line break,
					' are skipped below. A last line with no line break is still loaded.
					Dim lines() As String = Split(str, vbNewLine)
					Dim cCh As Char = ","c
					' NCDEX files are pipe-separated; every other type uses commas.
					If m_UploadType = mdlCommon.eUploadType.NCDEX Then
						cCh = "|"c
					End If
					' Columns are named Col0, Col1 and so on. The SPAN calls and the Select below
					' refer to these names, such as Col3 and Col17.
					For i As Integer = 0 To icolwidth.Length - 1
						Dim thiscol As New DataColumn
						thiscol.ColumnName = "Col" & i
						thiscol.DataType = GetType(String)
						tradebook.Columns.Add(thiscol)
					Next
					For iCnt As Integer = 0 To lines.GetUpperBound(0)
						If lines(iCnt) <> "" Then 'if not last line
							Dim field() As String = Split(lines(iCnt), cCh)
							Dim r As DataRow = tradebook.NewRow

							' The field count need not match the width count. An extra field
							' throws an index error that is logged here for that field only; a
							' missing field leaves DBNull.
							For k As Integer = 0 To field.GetUpperBound(0)
								Try
									' Padding to width+1 guarantees that Remove has a position to
									' cut at. For width 2, "ABCD" stays "ABCD" after PadRight(3)
									' and becomes "AB"; "A" becomes "A  ", then "A ", then "A".
									r(k) = field(k).ToString().PadRight(icolwidth(k) + 1).Remove(icolwidth(k)).TrimEnd()
								Catch ex As Exception
									ClassLibrary.mdlCommon.ErrorLog(ex)
								End Try
							Next
							tradebook.Rows.Add(r)

						End If
					Next
					If Not IsNothing(tradebook) Then
						If tradebook.Rows.Count > 0 Then
							'VALIDATE TRADE FILE
							'Carry out this step only in case of first upload
							If shtCurrState = 0 AndAlso Not ValidateTradeData(tradebook) Then
								shtCurrState = 2
								Exit Function
							End If
							' From here on, later batches skip validation.
							shtCurrState = 1
							'to connect with SQLServer
							Dim adoCon As New clsADO
							Select Case UploadType
								Case mdlCommon.eUploadType.NCash
									' Each case follows the same pattern: empty the staging table,
									' bulk copy the batch, then run the matching procedure. NCash
									' reads the table back because the client push needs named
									' columns such as TradersAccNo, which tradebook lacks.
									adoCon.ExecuteNonQuery("TRUNCATE TABLE TradeNSEUpload", g_sConnStr)
									adoCon.BulkCopy(tradebook, "TradeNSEUpload", g_sConnStr, 300, 500)
									Dim dtCash As DataTable = adoCon.GetDataTable("SELECT * FROM TradeNSEUpload WITH (NOLOCK)", g_sConnStr)
									adoCon.BuildNewSQLCommand("Proc_TradeNSEUpload")
									adoCon.ExecuteStoredProcedure(g_sConnStr)

									If gblPref.AutoSendTrades = True Then
										SendNewNSETrades2Client(dtCash, "N")
									End If

									' The offset is saved only after the procedure, so a failure
									' earlier in this case leaves the same bytes to be read again
									' on the next tick.
									g_iNCLinesRead = sr.BaseStream.Position
								Case mdlCommon.eUploadType.NDeriv
									adoCon.ExecuteNonQuery("TRUNCATE TABLE TradeNSEFNOUpload", g_sConnStr)
									adoCon.BulkCopy(tradebook, "TradeNSEFNOUpload", g_sConnStr, 300, 500)

									adoCon.BuildNewSQLCommand("Proc_TradeNSEFNOUpload")
									adoCon.ExecuteStoredProcedure(g_sConnStr)
									If gblPref.AutoSendTrades = True Then
										' Passes "F", for which SendNewNSETrades2Client sends
										' nothing.
										SendNewNSETrades2Client(tradebook, "F")
									End If

									'****************************** SPAN
									g_iNDLinesRead = sr.BaseStream.Position
									'calculation of Exposure and Span Maintainence margin
									xSPAN.mdlSPAN.CalcSpanExp(tradebook, "Col3", "Col17", Seg, True, True, True, False, False, False, False, False)
									' After the margin calculation, null margin columns are set to
									' zero.
									Dim sUpdSql As String = "UPDATE SPANExposureMgn SET initspanmgn=0 WHERE initspanmgn IS NULL;" & _
									"UPDATE SPANExposureMgn SET initexpmgn=0 WHERE initexpmgn IS NULL;" & _
									"UPDATE SPANExposureMgn SET initAddExpmgn=0 WHERE initAddExpmgn IS NULL"
									adoCon.ExecuteNonQuery(sUpdSql, g_sConnStr)
									'****************************** SPAN
									Dim s As String = ""
									' Takes rows whose Col1 is 12 and builds a quoted list of
									' their Col17 values with apostrophes doubled, so A'B becomes
									' 'A''B'. Margins are then recalculated for the TradeStatus 12
									' orders of those accounts.
									Dim drr() As DataRow = tradebook.Select("Col1=12")
									If drr.GetUpperBound(0) >= 0 Then
										Dim SAccnt As String = ""
										For ji As Integer = 0 To drr.GetUpperBound(0)
											If ji <> 0 Then SAccnt += ","
											SAccnt += "'" & drr(ji)("Col17").ToString.Replace("'", "''") & "'"
										Next
										Dim dd As DataTable = adoCon.GetDataTable("SELECT Distinct ScripID,OrgClCd FROM TradeNseFNOOrder WITH(NOLOCK) WHERE TradeStatus=12 and TradersAccNo in(" & SAccnt & ")", g_sConnStr)
										If Not IsNothing(dd) Then
											xSPAN.mdlSPAN.CalcSpanExp(dd, "ScripId", "OrgClCd", Seg, True, True, True, False, False, False, False, False)
										End If
									End If
									' The flag is shared across uploads. The first NDeriv batch
									' that finds it False sets it and runs the exposure update and
									' StartAutoProcess; while it stays True, later batches skip
									' this block.
									If g_bisAutoSpanRunning = False Then
										g_bisAutoSpanRunning = True
										SpanFile.UpdateExposureMargin()
										'***************************************
										Call mdlCommon.StartAutoProcess("SN", [Custom].ExchSegment.FO)
									End If
								Case mdlCommon.eUploadType.NDPro
									adoCon.ExecuteNonQuery("TRUNCATE TABLE TradeNSEFNOUpload", g_sConnStr)
									adoCon.BulkCopy(tradebook, "TradeNSEFNOUpload", g_sConnStr, 300, 500)


									'******************************
									adoCon.BuildNewSQLCommand("Proc_TradeNSEFNOUpload")
									adoCon.ExecuteStoredProcedure(g_sConnStr)
									' The NDPro offset is saved after the first procedure and
									' before the Pro table steps, so a failure in those steps does
									' not cause the bytes to be reread.
									g_iNDPLinesRead = sr.BaseStream.Position
									' The same batch is also loaded into the Pro staging table,
									' and margins are recomputed from the ScripID and UserId pairs
									' read back from it.
									adoCon.ExecuteNonQuery("TRUNCATE TABLE TradeNSEFNOProUpload", g_sConnStr)
									adoCon.BulkCopy(tradebook, "TradeNSEFNOProUpload", g_sConnStr, 300, 500)

									'CALCULATION OF EXPOSURE
									adoCon.BuildNewSQLCommand("Proc_TradeNSEFNOProUpload")
									adoCon.ExecuteStoredProcedure(g_sConnStr)

									Dim dtrecalculate As DataTable = adoCon.GetDataTable("SELECT ScripID,UserId FROM TradeNSEFNOProUpload WITH(NOLOCK)", g_sConnStr)
									xSPAN.mdlSPAN.CalcSpanExp(dtrecalculate, "ScripId", "UserId", Seg, True, True, True, False, False, False, False, False)
									'******************************
									Dim sUpdSql As String = "UPDATE SPANExposureMgn SET initspanmgn=0 WHERE initspanmgn IS NULL;" & _
														"UPDATE SPANExposureMgn SET initexpmgn=0 WHERE initexpmgn IS NULL"
									adoCon.ExecuteNonQuery(sUpdSql, g_sConnStr)

								Case mdlCommon.eUploadType.NCurr
									adoCon.ExecuteNonQuery("TRUNCATE TABLE TradeNSECurrupload", g_sConnStr)
									adoCon.BulkCopy(tradebook, "TradeNSECurrupload", g_sConnStr, 300, 500)
									adoCon.BuildNewSQLCommand("Proc_TradeNSECurrupload")
									adoCon.ExecuteStoredProcedure(g_sConnStr)

									' The NCurr offset is stored before the margin calculation, so
									' a failure there does not cause the bytes to be reread.
									g_iCULinesRead = sr.BaseStream.Position

									'****************************** SPAN
									'calculation of Exposure and Span Maintainence margin

									xSPAN.mdlSPAN.CalcSpanExp(tradebook, "Col3", "Col17", Seg, True, True, False, False, False, False, False, False)
									Dim sUpdSql As String = "UPDATE SPANExposureMgnRest SET initspanmgn=0 WHERE initspanmgn IS NULL;" & _
									"UPDATE SPANExposureMgnRest SET initexpmgn=0 WHERE initexpmgn IS NULL"
									adoCon.ExecuteNonQuery(sUpdSql, g_sConnStr)
									'******************************

								Case mdlCommon.eUploadType.MXCurr
									adoCon.ExecuteNonQuery("TRUNCATE TABLE TradesMCXUpload", g_sConnStr)
									adoCon.BulkCopy(tradebook, "TradesMCXUpload", g_sConnStr, 300, 500)
									adoCon.BuildNewSQLCommand("Proc_TradesMCXUpload")
									adoCon.ExecuteStoredProcedure(g_sConnStr)
									'****************************** SPAN
									g_iMXLinesRead = sr.BaseStream.Position
									' The MCX layouts pass Col4 and Col19 where the NSE cases pass
									' Col3 and Col17.
									xSPAN.mdlSPAN.CalcSpanExp(tradebook, "Col4", "Col19", Seg, True, True, False, True, False, False, False, False)
									Dim sUpdSql As String = "UPDATE SPANExposureMgnMCX SET initspanmgn=0 WHERE initspanmgn IS NULL;" & _
									"UPDATE SPANExposureMgnMCX SET initexpmgn=0 WHERE initexpmgn IS NULL"
									adoCon.ExecuteNonQuery(sUpdSql, g_sConnStr)

									'******************************

								Case mdlCommon.eUploadType.MXCurrBC
									adoCon.ExecuteNonQuery("TRUNCATE TABLE TradesMCXCurrUpload", g_sConnStr)
									adoCon.BulkCopy(tradebook, "TradesMCXCurrUpload", g_sConnStr, 300, 500)
									adoCon.BuildNewSQLCommand("Proc_TradesMCXCurrUpload")
									adoCon.ExecuteStoredProcedure(g_sConnStr)
									'****************************** SPAN
									g_iTXlinesRead = sr.BaseStream.Position
									xSPAN.mdlSPAN.CalcSpanExp(tradebook, "Col4", "Col19", Seg, True, True, True, True, False, False, False, False)
									Dim sUpdSql As String = "UPDATE SPANExposureMgnMCX SET initspanmgn=0 WHERE initspanmgn IS NULL;" & _
												 "UPDATE SPANExposureMgnMCX SET initexpmgn=0 WHERE initexpmgn IS NULL"
									adoCon.ExecuteNonQuery(sUpdSql, g_sConnStr)
									'******************************
								Case mdlCommon.eUploadType.NCDEX
									adoCon.ExecuteNonQuery("TRUNCATE TABLE TradesNCDEXUpload", g_sConnStr)
									adoCon.BulkCopy(tradebook, "TradesNCDEXUpload", g_sConnStr, 300, 500)
									adoCon.BuildNewSQLCommand("Proc_TradesNCDEXUpload")
									adoCon.ExecuteStoredProcedure(g_sConnStr)
									'****************************** SPAN
									g_iDXLinesRead = sr.BaseStream.Position

									'calculation of Exposure and Span Maintainence margin
									xSPAN.mdlSPAN.CalcSpanNCDEX(tradebook, "Col3", "Col17", True, True)
									' NCDEX uses its own margin routine and its own margin table.
									Dim sUpdSql As String = "UPDATE SPANExposureMgnNCDEX SET initspanmgn=0 WHERE initspanmgn IS NULL;" & _
														"UPDATE SPANExposureMgnNCDEX SET initexpmgn=0 WHERE initexpmgn IS NULL"
									adoCon.ExecuteNonQuery(sUpdSql, g_sConnStr)
									'******************************
								Case mdlCommon.eUploadType.NOrder
									adoCon.ExecuteNonQuery("TRUNCATE TABLE OrderDataUpload", g_sConnStr)
									adoCon.BulkCopy(tradebook, "OrderDataUpload", g_sConnStr, 300, 500)
									adoCon.BuildNewSQLCommand("Proc_OrderUpload")
									adoCon.ExecuteStoredProcedure(g_sConnStr)
									g_iOrderRecds = sr.BaseStream.Position
								Case Else
									' MXSymbol has widths above but reaches this branch. The
									' message is shown, the offset is not advanced and the row
									' count is still returned with no error flag.
									MsgBox("File Type is Invalid")

							End Select
							SaveLastReadPosn()
						Else
							Exit Function
						End If
					End If

					' Reached only after a non-empty batch has gone through the upload Select.
					m_isError = False
					Return tradebook.Rows.Count
				End If
			End If
		Catch ex As SqlException

			' On this path ErrorOccured is raised before the flag is set, so a handler that reads
			' IsErrorOccured still sees the previous value.
			ClassLibrary.mdlCommon.ErrorLog(ex)
			'We need to communicate to claling function that an error has occured
			RaiseEvent ErrorOccured(m_irow - 1)
			m_isError = True
			Exit Function
		Catch ex As Exception

			ClassLibrary.mdlCommon.ErrorLog(ex)
			m_isError = True
			'We need to communicate to claling function that an error has occured
			RaiseEvent ErrorOccured(m_irow - 1)

			Exit Function
		Finally
			' Closing the StreamReader also closes the FileStream under it.
			If sr IsNot Nothing Then sr.Close()
		End Try
	End Function
	''' <summary>
	''' Checks only the first row of the first batch. If its date column is later than
	''' N2D(g_DTExpiry), a message is shown and End stops the whole process. Returns True when the
	''' batch is accepted, and False when the user answers No or an exception occurs.
	''' </summary>
	Private Function ValidateTradeData(ByVal dt As DataTable) As Boolean
		Try
			Dim dtSystemDate As Date = N2D(g_DTExpiry)
			' Column 19 stays in use for any upload type without a case below.
			Dim iExpiryCol As Short = 19
			Select Case UploadType
				Case mdlCommon.eUploadType.NCash
					iExpiryCol = 19
					If CDate(dt.Rows(0).Item(19)) > dtSystemDate Then
						MsgBox("Application expired")
						End
					End If
				Case mdlCommon.eUploadType.NDeriv, mdlCommon.eUploadType.NDPro
					iExpiryCol = 22
					If CDate(dt.Rows(0).Item(22)) > dtSystemDate Then
						MsgBox("Application expired")
						End
					End If
				Case mdlCommon.eUploadType.NCurr, mdlCommon.eUploadType.NCDEX
					iExpiryCol = 21
					If CDate(dt.Rows(0).Item(21)) > dtSystemDate Then
						MsgBox("Application expired")
						End
					End If
				Case mdlCommon.eUploadType.NOrder
					iExpiryCol = 31
					If CDate(dt.Rows(0).Item(31)) > dtSystemDate Then
						MsgBox("Application expired")
						End
					End If
				Case mdlCommon.eUploadType.MXCurr
					iExpiryCol = 24
					If CDate(dt.Rows(0).Item(iExpiryCol)) > dtSystemDate Then
						MsgBox("Application expired")
						End
					End If
				Case mdlCommon.eUploadType.MXCurrBC
					iExpiryCol = 24
					If CDate(dt.Rows(0).Item(iExpiryCol)) > dtSystemDate Then
						MsgBox("Application expired")
						End
					End If
				' This case reads the second row and converts it with N2D instead of CDate.
				Case mdlCommon.eUploadType.NDPro_Trade
					iExpiryCol = 47
					If N2D(dt.Rows(1).Item(iExpiryCol)) > dtSystemDate Then
						MsgBox("Application expired")
						End
					End If

			End Select

			'Validate date
			If UploadType = mdlCommon.eUploadType.NCDEX Then
				Return True
			End If

			' Compares only the short date, so a file whose row is dated yesterday triggers the
			' prompt.
			If FormatDateTime(Now, DateFormat.ShortDate) <> FormatDateTime(CDate(dt.Rows(0).Item(iExpiryCol)), DateFormat.ShortDate) Then
				If MsgBox("You Have Not Selected Today's Trade File, do you want to continue?Y/N", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
					Return True
				End If
			Else
				Return True

			End If
		Catch ex As Exception
			ClassLibrary.mdlCommon.ErrorLog(ex)
			m_isError = True
			'We need to communicate to claling function that an error has occured
			RaiseEvent ErrorOccured(m_irow - 1)
		End Try
	End Function
	''' <summary>
	''' Sends only when sExch is "N". Each row's TradersAccNo is looked up in g_slClientsForSummary,
	''' and the trade goes to every client id in the ArrayList found there, with code TradeNCREQ.
	''' </summary>
	Private Sub SendNewNSETrades2Client(ByVal dt As DataTable, ByVal sExch As String)
		Try

			If sExch = "N" Then

				For i As Integer = 0 To dt.Rows.Count - 1
					If Not IsNothing(g_slClientsForSummary.Item(dt.Rows(i)("TradersAccNo"))) Then
						Dim alClients As ArrayList = CType(g_slClientsForSummary.Item(dt.Rows(i)("TradersAccNo")), ArrayList)
						If Not IsNothing(alClients) Then
							' Each row is converted once and the same structure is sent to every
							' listed client.
							Dim stTrd As SingleTradeResponse = ConvertDT2Stru(dt.Rows(i), sExch)
							For k As Integer = 0 To alClients.Count - 1
								'Send Data
								mdlServer.SendData2Clients(stTrd, MessageCodes.TradeNCREQ, CInt(alClients(k)))
							Next
						End If
					End If
				Next
			End If
		Catch ex As Exception
			ClassLibrary.mdlCommon.ErrorLog(ex)
		End Try
	End Sub
	''' <summary>
	''' Builds the message from named columns. If a conversion fails, the error is logged and the
	''' partly filled structure is still returned.
	''' </summary>
	Private Function ConvertDT2Stru(ByVal Dt As DataRow, ByVal exch As String) As SingleTradeResponse
		Dim stTrd As New SingleTradeResponse
		Try
			stTrd.ClientCode = CStr(Dt("TradersAccNo"))
			stTrd.Exchange = exch
			stTrd.ScripCode = CStr(Dt("scripID"))
			' ScripCode and ScripName both take the scripID value.
			stTrd.ScripName = CStr(Dt("scripID"))
			stTrd.TradeFileData.BuySell = CByte(Dt("Buysell"))
			stTrd.TradeFileData.Qty = CInt(Dt("Tradeqty"))
			stTrd.TradeFileData.Rate = CSng(Dt("TrdPrice"))
			stTrd.TradeFileData.TradeTime = ClassLibrary.mdlCommon.SecondsFrom1980(CDate(Dt("OrderTime")))
		Catch ex As Exception
			ClassLibrary.mdlCommon.ErrorLog(ex)
		End Try
		Return stTrd
	End Function
	Public Sub RetrieveLastReadPosn()
	End Sub
	Public Sub SaveLastReadPosn()
	End Sub
	Public Sub StartReloadTrades(ByVal sSegment As String)
		Try
			Dim iAns As Integer = MsgBox("This Process will take some time..Want To Continue?", _
										 MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
			' 6 is the value of MsgBoxResult.Yes.
			If iAns = 6 Then
				'Yes
				If sSegment <> "TB" Then
					If ReloadTrades(sSegment) Then
						' After the procedure succeeds, the matching offset and record count are
						' zeroed so the next read starts at byte 0, and ReloadDone is raised. For
						' an unlisted code the procedure runs but nothing is reset and no event
						' fires.
						Select Case sSegment
							Case "TB"
								g_iBCLinesRead = 0
								g_iBCRecds = 0
								RaiseEvent ReloadDone(m_irow - 1)
							Case "TN"
								g_iNCLinesRead = 0
								g_iNCRecds = 0
								RaiseEvent ReloadDone(m_irow - 1)
							Case "TD"
								g_iNDLinesRead = 0
								g_iNDRecds = 0
								RaiseEvent ReloadDone(m_irow - 1)
							Case "TU"
								g_iCULinesRead = 0
								g_iCURecds = 0
								RaiseEvent ReloadDone(m_irow - 1)
							Case "TM"
								g_iMXLinesRead = 0
								g_iMXRecds = 0
								RaiseEvent ReloadDone(m_irow - 1)
							Case "TE"
								g_iDXLinesRead = 0
								g_iDXRecds = 0
								RaiseEvent ReloadDone(m_irow - 1)
							Case "TX"
								g_iTXlinesRead = 0
								g_iTXRecds = 0
								RaiseEvent ReloadDone(m_irow - 1)
							Case "MN"
								g_iMXGULinesRead = 0
								g_iMXGURecds = 0
								RaiseEvent ReloadDone(m_irow - 1)
						End Select

					End If
				Else
					If ReloadTrades(sSegment) Then

					End If
				End If
			End If
		Catch ex As Exception
			ClassLibrary.mdlCommon.ErrorLog(ex)
		End Try
	End Sub
	''' <summary>
	''' Runs PROC_ReloadTrades with the trimmed segment code. Returns True when the procedure
	''' completes, and False, after logging, when it throws.
	''' </summary>
	Public Function ReloadTrades(ByVal sSegment As String) As Boolean
		Dim adoCon As ClassLibrary.clsADO
		Try
			adoCon = New clsADO
			adoCon.BuildNewSQLCommand("PROC_ReloadTrades")
			adoCon.AddParameterToSQLCommand(SqlDbType.VarChar, "@Segment", sSegment.Trim(), ParameterDirection.Input)
			adoCon.ExecuteStoredProcedure(g_sConnStr)
			ReloadTrades = True
		Catch ex As Exception
			ClassLibrary.mdlCommon.ErrorLog(ex)
			ReloadTrades = False
		End Try
	End Function
#End Region
End Class
#End Region
