Imports System.IO
Imports ClassLibrary
Module mdlMaalPhodo
    ''' <summary>
    ''' One pick of the lot search run by CalcBestFit and its helpers: iElem is the row of the lots
    ''' array, which ProcessOptFut maps back to a position row by adding the start of its block,
    ''' iQty is the number of lots taken from that row, and dblValue is the amount by which the
    ''' value of the picked lots exceeds the requirement.
    ''' </summary>
    Public Structure BestFit
        Dim iElem, iQty As Int32
        Dim dblValue As Double
    End Structure

    ''' <summary>
    ''' The values match the ProductCode numbers read by getCustomerType and the segment codes set
    ''' in CreateMaalFodoValtavo4Client, so they must keep these numbers.
    ''' </summary>
    Public Enum eCustomerType
        None = 0
        Offline = 1
        Online = 2
        Third = 3
        NEAT = 6
        BSE = 7
    End Enum

    ''' <summary>
    ''' Only Normal and T30 are named here, while the integer iMaalFodoType passed around this
    ''' module also takes values such as 1, 2, 5 and 6, which GetClientPosition4MaalPhodo and
    ''' AddRecord test as plain numbers.
    ''' </summary>
    Public Enum eMaalPhodoType
        Normal = 0
        T30 = 1
    End Enum

    Public Enum eMaalPhodoTypeCalleren
        Normal = 0
        Intraday = 1
        FiveDayDebit = 2
    End Enum

    Public Enum eSegment
        NEAT = 0
        BSE = 1
    End Enum

    ''' <summary>
    ''' Segment chooses the output layout and the position procedure; in CreateMaalPhodo4Valtavo
    ''' only NEAT and BSE lead to files. PercFrom and Percto go to the procedure as decimal
    ''' parameters.
    ''' </summary>
    Public Structure stElmeVexMaalPhodo
        Dim MaalPhodoType As eMaalPhodoType
        Dim PercFrom As Single
        Dim Percto As Single
        ''' <summary>
        ''' Typed as eCustomerType rather than eSegment, so NEAT and BSE are held as 6 and 7;
        ''' CreateMaalPhodo4Valtavo uses this one value both as the customer type that makes
        ''' AddRecord pick the NEAT or BSE layout and to choose between the NEAT and BSE position
        ''' procedures.
        ''' </summary>
        Dim Segment As eCustomerType
    End Structure

    ''' <summary>
    ''' Column indexes into the second dimension of the lots array that ProcessOptFut builds: column
    ''' cQTY holds how many lots a position has and column cMGN the margin of one lot.
    ''' GetBaseSolution, GetBaseSolution1 and Calc read the same two columns as literal 0 and 1, so
    ''' these numbers must stay as they are.
    ''' </summary>
    Private Const cQTY As Integer = 0
    Private Const cMGN As Integer = 1

#Region "Segment Wise"
    ''' <summary>
    ''' Fetches the clients in the given percentage range from Proc_GetClients4MaalPhodo_Valtavo,
    ''' runs them through CreateMaalPhodo4Valtavo as one request and reports the outcome in a
    ''' message box. When the procedure returns no table nothing is shown, and an exception is only
    ''' logged.
    ''' </summary>
    Public Sub CreateMaalFodoValtavo(ByVal ostElmeVexMaalPhodo As stElmeVexMaalPhodo)
        Try
            Dim sSQL As String
            Dim dt, dtNew As DataTable
            Dim odb As ClassLibrary.clsADO

            odb = New ClassLibrary.clsADO

            odb.BuildNewSQLCommand("Proc_GetClients4MaalPhodo_Valtavo")

            ' The enum is sent as its integer value, 0 for Normal and 1 for T30.
            odb.AddParameterToSQLCommand(SqlDbType.Int, "@MaalPhodoType", ostElmeVexMaalPhodo.MaalPhodoType, ParameterDirection.Input)
            odb.AddParameterToSQLCommand(SqlDbType.[Decimal], "@PerFrom", ostElmeVexMaalPhodo.PercFrom, ParameterDirection.Input)
            odb.AddParameterToSQLCommand(SqlDbType.[Decimal], "@PerTo", ostElmeVexMaalPhodo.Percto, ParameterDirection.Input)
            dt = odb.GetDataTableFromSP(g_sConnStr)
            If Not IsNothing(dt) Then

                Dim xMaalFodoRequest As New xHawkEyeStructures.mdlStructures.MaalFodoRequest
                ' ReDim takes the upper bound, so this makes Rows.Count + 1 entries. The last one
                ' has no client code, and CreateMaalPhodo4Valtavo skips entries without one.
                ReDim xMaalFodoRequest.MaalFodoReqDet(dt.Rows.Count)


                For Trav As Integer = 0 To dt.Rows.Count - 1
                    ' The cell values are converted implicitly to the field types, so a null
                    ' ClientCode or NetMargin cell throws here and the whole batch ends in the
                    ' Catch with no file written.
                    xMaalFodoRequest.MaalFodoReqDet(Trav).ClientCode = dt.Rows(Trav)("ClientCode")
                    ' NetMargin is copied unscaled, unlike the intraday, five-day and request
                    ' paths that multiply by 100, because CreateMaalPhodo4Valtavo only negates
                    ' LedgBal: a NetMargin of -2500 becomes a requirement of 2500.
                    xMaalFodoRequest.MaalFodoReqDet(Trav).LedgBal = dt.Rows(Trav)("NetMargin")
                Next
                Dim oalMaalfodo As New ArrayList
                oalMaalfodo.Add(xMaalFodoRequest)
                ' The request travels as the single item of an ArrayList because
                ' CreateMaalPhodo4Valtavo loops over a list of requests and then over each
                ' request's entries.
                If CreateMaalPhodo4Valtavo(oalMaalfodo, ostElmeVexMaalPhodo) Then
                    ' MsgBox is modal, so this method does not return until the message is
                    ' dismissed.
                    MsgBox("Square Off File Created")
                Else
                    MsgBox("Unable to Square Off File Created")
                End If
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Like CreateMaalFodoValtavo, for the segment in the first cell of dtNew: "N" selects NEAT
    ''' and "B" BSE. Any other value leaves Segment at None, and CreateMaalPhodo4Valtavo then
    ''' writes no order file for the clients. Returns False when the procedure gives no table or
    ''' something throws, an empty dtNew included.
    ''' </summary>
    Public Function CreateMaalFodoValtavo4Client(ByVal dtNew As DataTable) As Boolean

        Try
            Dim ostElmeVexMaalPhodo As New stElmeVexMaalPhodo
            Dim dt As DataTable
            Dim odb As ClassLibrary.clsADO
            ' Always Normal on this path, and it is the only parameter the client procedure below
            ' receives.
            ostElmeVexMaalPhodo.MaalPhodoType = 0

            If dtNew.Rows(0)(0).ToString = "N" Then
                ' 6 is eCustomerType.NEAT, which makes CreateMaalPhodo4Valtavo load positions with
                ' the NEAT procedure and write the NEAT layout.
                ostElmeVexMaalPhodo.Segment = 6
            ElseIf dtNew.Rows(0)(0).ToString = "B" Then
                ' 7 is eCustomerType.BSE, which selects the BSE position procedure, code 6 in
                ' GetClientPosition4MaalPhodo, and the BSE layout.
                ostElmeVexMaalPhodo.Segment = 7
            End If

            odb = New ClassLibrary.clsADO

            odb.BuildNewSQLCommand("Proc_GetClients4MaalPhodo_Valtavo4Client")

            ' Unlike CreateMaalFodoValtavo, no percentage range is sent, so the procedure alone
            ' decides which clients come back.
            odb.AddParameterToSQLCommand(SqlDbType.Int, "@MaalPhodoType", ostElmeVexMaalPhodo.MaalPhodoType, ParameterDirection.Input)
            dt = odb.GetDataTableFromSP(g_sConnStr)
            If Not IsNothing(dt) Then

                Dim xMaalFodoRequest As New xHawkEyeStructures.mdlStructures.MaalFodoRequest
                ' Same sizing as in CreateMaalFodoValtavo: one more entry than rows, the empty
                ' last one being skipped downstream.
                ReDim xMaalFodoRequest.MaalFodoReqDet(dt.Rows.Count)

                For Trav As Integer = 0 To dt.Rows.Count - 1
                    xMaalFodoRequest.MaalFodoReqDet(Trav).ClientCode = dt.Rows(Trav)("ClientCode")
                    xMaalFodoRequest.MaalFodoReqDet(Trav).LedgBal = dt.Rows(Trav)("NetMargin")

                Next
                Dim oalMaalfodo As New ArrayList
                oalMaalfodo.Add(xMaalFodoRequest)
                ' The result of CreateMaalPhodo4Valtavo is passed back unchanged; when the
                ' procedure gave no table, control reaches the end of the function, which yields
                ' False.
                If CreateMaalPhodo4Valtavo(oalMaalfodo, ostElmeVexMaalPhodo) Then
                    Return True
                Else
                    Return False
                End If

            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Collects the clients that Proc_GetSummaryReportNew4Maalphodo returns for the given risk
    ''' percentage and passes them to CreateMaalPhodo with iSelected as the position type, reporting
    ''' the result in a message box.
    ''' </summary>
    Public Sub CreateMaalFodoIntra(ByVal sPercent As String, ByVal sCreatedBy As String, ByVal iSelected As Integer)

        Try
            Dim sSQL As String
            Dim dt As DataTable
            Dim odb As ClassLibrary.clsADO
            odb = New ClassLibrary.clsADO
            odb.BuildNewSQLCommand("Proc_GetSummaryReportNew4Maalphodo")
            ' sPercent must be numeric: CInt throws on anything else and the Catch only logs it.
            ' CInt also rounds half to even, so "12.5" is sent as 12.
            odb.AddParameterToSQLCommand(SqlDbType.Int, "@RiskPer", CInt(sPercent), ParameterDirection.Input)
            dt = odb.GetDataTableFromSP(g_sConnStr)
            If Not IsNothing(dt) Then
                Dim xMaalFodoRequest As New xHawkEyeStructures.mdlStructures.MaalFodoRequest
                ' Rows.Count is used as the upper bound, leaving one empty entry at the end that
                ' CreateMaalPhodo passes over because it has no client code.
                ReDim xMaalFodoRequest.MaalFodoReqDet(dt.Rows.Count)
                For Trav As Integer = 0 To dt.Rows.Count - 1
                    xMaalFodoRequest.MaalFodoReqDet(Trav).ClientCode = dt.Rows(Trav)("ClientCode")
                    ' CLng rounds NetMargin to a whole number before the ×100 scaling that
                    ' CreateMaalPhodo undoes by dividing by -100: -1234.56 becomes -1235, then
                    ' -123500, then a requirement of 1235.
                    xMaalFodoRequest.MaalFodoReqDet(Trav).LedgBal = CLng(dt.Rows(Trav)("NetMargin")) * 100
                Next
                Dim oalMaalfodo As New ArrayList
                oalMaalfodo.Add(xMaalFodoRequest)
                ' iSelected arrives as iMaalFodoType, which picks the position procedure in
                ' GetClientPosition4MaalPhodo, 1 for intraday and 5 for five-day debit, and the
                ' product type written in the OMNYSYS layout.
                If CreateMaalPhodo(oalMaalfodo, sCreatedBy, iSelected) Then
                    MsgBox("Square Off File Created")
                Else
                    MsgBox("Unable to Square Off File Created")
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as CreateMaalFodoIntra for the clients that Proc_GetClient45DaysDebit4MaalFodo
    ''' returns; that procedure receives no parameters.
    ''' </summary>
    Public Sub CreateMaalFodo5Day(ByVal sPercent As String, ByVal sCreatedBy As String, ByVal iSelected As Integer)

        Try
            Dim sSQL As String
            Dim dt As DataTable
            Dim odb As ClassLibrary.clsADO

            odb = New ClassLibrary.clsADO
            odb.BuildNewSQLCommand("Proc_GetClient45DaysDebit4MaalFodo")

            dt = odb.GetDataTableFromSP(g_sConnStr)
            If Not IsNothing(dt) Then
                Dim xMaalFodoRequest As New xHawkEyeStructures.mdlStructures.MaalFodoRequest
                ReDim xMaalFodoRequest.MaalFodoReqDet(dt.Rows.Count)
                For Trav As Integer = 0 To dt.Rows.Count - 1
                    xMaalFodoRequest.MaalFodoReqDet(Trav).ClientCode = dt.Rows(Trav)("ClientCode")
                    ' The same whole-number rounding and ×100 scaling as the intraday path,
                    ' matching the division by -100 in CreateMaalPhodo.
                    xMaalFodoRequest.MaalFodoReqDet(Trav).LedgBal = CLng(dt.Rows(Trav)("NetMargin")) * 100
                Next
                Dim oalMaalfodo As New ArrayList
                oalMaalfodo.Add(xMaalFodoRequest)
                If CreateMaalPhodo(oalMaalfodo, sCreatedBy, iSelected) Then
                    MsgBox("Square Off File Created")
                Else
                    MsgBox("Unable to Square Off File Created")
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Chooses how many lots to take from each row of aNos so that their value covers dblReqAmt
    ''' with as little excess as possible. It starts from GetBaseSolution and keeps asking Calc to
    ''' rearrange the current picks and add one more, accepting each new answer only while its
    ''' rounded overshoot is strictly smaller; every accepted round makes the result one entry
    ''' longer. Returns Nothing after a logged exception.
    ''' </summary>
    Public Function CalcBestFit(ByVal aNos(,) As Double, ByVal dblReqAmt As Double) As BestFit()
        Try
            ' The base solution works on the absolute requirement, so a negative amount is handled
            ' like the same positive one.
            Dim pRetVal() As BestFit = GetBaseSolution(aNos, Math.Abs(dblReqAmt))
            ' Entry 0 carries the overshoot that every later round is compared against.
            Dim dblPrevValue As Double = pRetVal(0).dblValue
            Dim tempBestFit() As BestFit
            Do While True

                dblPrevValue = dblPrevValue
                tempBestFit = Calc(pRetVal, aNos, dblReqAmt)

                ' Rounded values are compared, so a round must lower the overshoot by about one
                ' unit to count: 800.4 followed by 799.8 both round to 800 and the search stops
                ' there.
                If Math.Round(tempBestFit(0).dblValue) < Math.Round(dblPrevValue) Then
                    dblPrevValue = tempBestFit(0).dblValue
                    pRetVal = tempBestFit
                Else
                    Exit Do
                End If
            Loop

            Return pRetVal
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds a first answer. If GetBaseSolution1 finds one row whose lots overshoot the
    ''' requirement, that single pick is the answer. Otherwise it takes every lot of row 0, then of
    ''' row 1 and so on, each time asking GetBaseSolution1 whether one pick from the rows left now
    ''' covers the rest. Example: rows of 2 lots at 1000 and 1 lot at 2000 against 3500: neither row
    ''' alone passes 3500, so it takes both lots of row 0, leaving 1500, which 1 lot of row 1 covers
    ''' with 500 to spare.
    ''' </summary>
    Private Function GetBaseSolution(ByVal aNos(,) As Double, ByVal dblReqAmt As Double) As BestFit()
        Try
            ' The copy has the same shape as aNos when aNos has two columns, as ProcessOptFut
            ' builds it; Array.Copy copies multi-dimensional arrays element by element in row
            ' order, so the lot counts in aCalc can be zeroed without touching aNos.
            Dim aCalc(aNos.GetUpperBound(0), 1) As Double
            Array.Copy(aNos, aCalc, aNos.Length)

            Dim pRetVal(0) As BestFit

            pRetVal(0) = GetBaseSolution1(aCalc, dblReqAmt)

            Dim Trav As Int32 = 0

            ' Runs while the latest pick found nothing, an iQty of 0, and rows remain; the entry
            ' at Trav is then replaced by all the lots of row Trav.
            While pRetVal(Trav).iQty = 0 AndAlso Trav <= aNos.GetUpperBound(0)
                pRetVal(Trav).iQty = CInt(aNos(Trav, 0))
                pRetVal(Trav).iElem = Trav
                ' dblReqAmt now holds what is still uncovered; zero or below means the rows taken
                ' so far cover the requirement.
                dblReqAmt -= pRetVal(Trav).iQty * aNos(Trav, 1)
                If dblReqAmt > 0 Then
                    ' Zeroing the row's lots in the working copy stops GetBaseSolution1 from
                    ' choosing it again, because its capped lot count becomes 0 and its overshoot
                    ' negative.
                    aCalc(Trav, 0) = 0
                    Trav += 1
                    ReDim Preserve pRetVal(Trav)
                    pRetVal(Trav) = GetBaseSolution1(aCalc, dblReqAmt)
                Else
                    ' The overshoot is -dblReqAmt; it is written on every entry so that entry 0
                    ' carries it back to CalcBestFit.
                    For cnt As Integer = 0 To pRetVal.Length - 1
                        pRetVal(cnt).dblValue = dblReqAmt * -1
                    Next
                End If

            End While

            Return pRetVal
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Finds the single row whose lots exceed dblReqAmt by the smallest positive amount. For each
    ''' row it takes the fewest whole lots worth more than the requirement, Int(req / margin) + 1,
    ''' capped by the lots available. An exact fit is pushed one lot further, so 3000 with lots of
    ''' 1000 takes 4 lots when 4 are available and overshoots by 1000. Example: 4200 with rows of 3
    ''' lots at 1000 and 2 lots at 2500: row 0 is capped at 3000 and falls short, while row 1 takes
    ''' 2 lots worth 5000 and overshoots by 800.
    ''' </summary>
    Private Function GetBaseSolution1(ByVal aNos(,) As Double, ByVal dblReqAmt As Double) As BestFit
        Try
            Dim pRetVal As New BestFit

            ' The starting bound is the larger of the requirement and the margin of row 0, and
            ' only an overshoot below it is accepted; when none is, iQty stays 0, which the
            ' callers read as no pick.
            pRetVal.dblValue = Math.Max(dblReqAmt, aNos(0, 1))

            For Trav As Int32 = 0 To aNos.GetUpperBound(0)
                ' The division gives a fraction that Int drops: 4200 / 2500 = 1.68, Int gives 1,
                ' and one more makes 2 lots.
                Dim tempVal As Double = (Math.Min(Int(dblReqAmt / aNos(Trav, 1)) + 1, aNos(Trav, 0)) * aNos(Trav, 1)) - dblReqAmt

                If tempVal > 0 AndAlso tempVal < pRetVal.dblValue Then
                    pRetVal.dblValue = tempVal
                    ' Recomputes the same capped lot count that produced tempVal.
                    pRetVal.iQty = Math.Min(Int(dblReqAmt / aNos(Trav, 1)) + 1, aNos(Trav, 0))
                    pRetVal.iElem = Trav
                End If
            Next
            Return pRetVal
        Catch ex As Exception
            ' With no Return after the log, the function yields a default BestFit whose iQty is 0,
            ' the same as finding no pick.
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Tries every way of keeping 0 up to iQty lots for each current pick. For each way it asks
    ''' GetBaseSolution1 for one extra pick on what remains, with the kept lots taken out of their
    ''' rows. The combination whose extra pick overshoots least, and by less than dblReqAmt, is
    ''' returned as the kept counts followed by the extra pick in the last slot. When no combination
    ''' qualifies, the copy comes back with its last slot left at defaults.
    ''' </summary>
    Private Function Calc(ByVal pRetVal() As BestFit, ByVal aNos(,) As Double, ByVal dblReqAmt As Double) As BestFit()

        Try
            ' The upper bound equals pRetVal.Length, which gives one more slot than pRetVal has,
            ' for the extra pick.
            Dim oLocalBF(pRetVal.Length) As BestFit
            Array.Copy(pRetVal, oLocalBF, pRetVal.Length)

            ' iWSize(i) is the highest number of lots tried for pick i.
            Dim iWSize(pRetVal.Length - 1) As Int32

            For cnt As Int32 = 0 To pRetVal.Length - 1
                iWSize(cnt) = pRetVal(cnt).iQty
            Next

            ' For picks of 2 and 1 lots this yields six strings: "0, 0", "0, 1", "1, 0", "1, 1",
            ' "2, 0" and "2, 1".
            Dim aCombi() As String = GetAllCombi(iWSize)
            ' An extra pick must overshoot by less than the requirement itself, and each accepted
            ' pick lowers this bound further.
            Dim dblOldVal As Double = dblReqAmt
            Dim tempBestFit As BestFit
            Dim dblWrkAmt As Double
            If Not IsNothing(aCombi) Then
                For Trav As Int32 = 0 To aCombi.Length - 1

                    ' A fresh copy for each combination, so lots taken out for one combination do
                    ' not carry over into the next.
                    Dim aCalc(aNos.GetUpperBound(0), 1) As Double
                    Array.Copy(aNos, aCalc, aNos.Length)

                    dblWrkAmt = dblReqAmt
                    ' Splitting on "," keeps the space that GetCombiString writes after each
                    ' comma; the numeric conversions below ignore that leading space.
                    Dim aSplit() As String = Split(aCombi(Trav), ",")

                    For Trav1 As Int32 = 0 To aSplit.Length - 1
                        Dim iElem As Int32 = pRetVal(Trav1).iElem
                        ' The row keeps only the lots this combination does not hold, so the extra
                        ' pick may take the rest of the same row.
                        aCalc(iElem, 0) = (aNos(iElem, 0) - CType(aSplit(Trav1), Double))
                        ' Subtracts the value of the kept lots: 2 lots at 1000 lower a 3500
                        ' requirement to 1500.
                        dblWrkAmt -= CType(aSplit(Trav1), Double) * aNos(iElem, 1)
                    Next
                    ' A combination that already covers the requirement on its own gets no extra
                    ' pick and is not considered.
                    If dblWrkAmt > 0 Then
                        tempBestFit = GetBaseSolution1(aCalc, dblWrkAmt)
                        ' iQty > 0 rejects the default result that GetBaseSolution1 returns when
                        ' no row overshoots.
                        If tempBestFit.dblValue < dblOldVal And tempBestFit.iQty > 0 Then
                            dblOldVal = tempBestFit.dblValue

                            oLocalBF(pRetVal.Length) = tempBestFit

                            For Trav2 As Int32 = 0 To aSplit.Length - 1
                                ' Each kept count is stored back as a number, and every entry gets
                                ' the overshoot of the extra pick so CalcBestFit can read it from
                                ' entry 0.
                                oLocalBF(Trav2).iQty = aSplit(Trav2)
                                oLocalBF(Trav2).dblValue = tempBestFit.dblValue
                            Next
                        End If
                    End If
                Next
            End If

            Return oLocalBF
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Expands the per-pick upper counts into every combination of counts, written as
    ''' comma-separated strings with the first pick varying slowest. The number of strings is the
    ''' product of (count + 1), for example 3 × 2 = 6 for counts 2 and 1; an empty input gives an
    ''' empty array.
    ''' </summary>
    Private Function GetAllCombi(ByVal aNos() As Integer) As String()
        Try
            Dim aCombi() As String = New String() {}
            For Trav As Int32 = 0 To aNos.Length - 1
                aCombi = GetCombiString(aCombi, aNos(Trav))
            Next

            Return aCombi
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' With an empty aNo it starts the list with "0" up to iNo; otherwise each existing string is
    ''' followed once by each of ", 0" up to ", iNo", so the new array holds aNo.Length × (iNo + 1)
    ''' strings.
    ''' </summary>
    Private Function GetCombiString(ByVal aNo() As String, ByVal iNo As Int32) As String()
        Try

            If aNo.Length = 0 Then
                Dim aRet(iNo) As String
                For Trav As Int32 = 0 To iNo
                    aRet(Trav) = Trav.ToString
                Next
                Return aRet
            Else
                Dim aNewArray(aNo.Length * (iNo + 1) - 1) As String
                For Trav As Int32 = 0 To aNo.Length - 1
                    For Trav1 As Int32 = 0 To iNo
                        ' The index Trav * (iNo + 1) + Trav1 keeps all extensions of one prefix
                        ' together and in order.
                        aNewArray(Trav * (iNo + 1) + Trav1) = aNo(Trav) & ", " & Trav1
                    Next
                Next
                Return aNewArray
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Function


    ''' <summary>
    ''' Loads the client's open positions from the procedure picked by iMaalFodoType: 1 intraday, 5
    ''' five-day debit, 4 Valtavo NEAT, 6 Valtavo BSE, and any other value the normal procedure.
    ''' </summary>
    Public Function GetClientPosition4MaalPhodo(ByVal sClientCode As String, ByVal iMaalFodoType As Integer) As DataTable
        Try
            Dim odb As New ClassLibrary.clsADO : Dim dt As DataTable

            If iMaalFodoType = 1 Then
                odb.BuildNewSQLCommand("Proc_MaalFodoClientPositionIntraDay")
            ElseIf iMaalFodoType = 5 Then
                odb.BuildNewSQLCommand("proc_maalfodoclientposition5daysdebit")
            ElseIf iMaalFodoType = 4 Then
                odb.BuildNewSQLCommand("Proc_MaalFodoClientPositionValtavoNEAT")
            ElseIf iMaalFodoType = 6 Then
                odb.BuildNewSQLCommand("Proc_MaalFodoClientPositionValtavoBSE")
            Else
                odb.BuildNewSQLCommand("Proc_MaalFodoClientPosition")
            End If

            ' The client code is trimmed before it is sent to the procedure.
            odb.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", sClientCode.Trim, ParameterDirection.Input)

            dt = odb.GetDataTableFromSP(g_sConnStr)

            ' Numbers the rows 0, 1, 2 and so on in the identifier column that the procedure
            ' returns; AddRecord copies this number into the order built from each row and
            ' UpdateRecord finds that order again by it, which works because every row gets its
            ' own number. A missing table throws here, and after logging the function returns
            ' Nothing.
            For Trav As Int32 = 0 To dt.Rows.Count - 1
                dt.Rows(Trav)("identifier") = Trav
            Next

            Return dt

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads ProductCode from CustomerMaster for the client and returns it as the customer type, so
    ''' its numbers must match eCustomerType. No matching row or an exception gives None; a table
    ''' that is Nothing reaches the end of the function, which returns the default 0, also None.
    ''' </summary>
    Public Function getCustomerType(ByVal sClientCode As String) As eCustomerType
        Try
            Dim dt As DataTable
            Dim master As New ClassLibrary.clsADO
            ' Single quotes inside the code are doubled so they stay part of the SQL string
            ' literal.
            Dim sSQL As String = "SELECT ProductCode FROM CustomerMaster WITH(NOLOCK) where ClientCode='" & Replace(sClientCode, "'", "''") & "'"
            dt = master.GetDataTable(sSQL, g_sConnStr)
            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then

                    ' The enum conversion keeps any number, so a ProductCode such as 4 arrives as
                    ' 4 and takes the Else branches of getMaalPhodoDetails and AddRecord.
                    Return dt.Rows(0)("ProductCode")
                Else
                    Return eCustomerType.None
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return eCustomerType.None
        End Try
    End Function


    ''' <summary>
    ''' Turns one client's position rows into square-off orders worth at least ReqAmt, in the layout
    ''' for oCustomerType. Rows are taken in the order given: priority 1 rows are squared off whole
    ''' or in part, and the first block of priority 2 to 4 rows goes to ProcessOptFut. If the orders
    ''' then overshoot, quantities are cut back from the last row used towards the first; if they
    ''' still fall short, a second pass continues from the first unused row. Returns the layout
    ''' table without zero-quantity rows, or Nothing after an exception.
    ''' </summary>
    Public Function getMaalPhodoDetails(ByVal dt As DataTable, ByVal ReqAmt As Double, ByVal sClientCode As String, ByVal oCustomerType As eCustomerType, ByVal sOrderPlacedBy As String, Optional ByVal iMaalFodoType As Integer = eMaalPhodoType.Normal, Optional ByRef odtOMNYSYS As DataTable = Nothing) As DataTable
        Try
            Dim dblSqOffPos As Double
            Dim dblReqAmt As Double
            Dim dblEachLot As Double
            Dim iNetPos As Int32
            Dim iMktLot As Int32
            Dim iQty As Int32
            Dim dblAmt As Double
            Dim dr As DataRow
            Dim iRow As Int32
            ' dblReqAmt is the amount still to cover, while ReqAmt stays as given and is written
            ' into the Requirement column of every order.
            dblReqAmt = ReqAmt
            Dim dtONLINE As New DataTable
            Dim dtOFF As New DataTable
            Dim dtTHIRD As New DataTable
            Dim dtElmeVex As New DataTable
            Dim dtElmeVexNEAT As New DataTable
            Dim dtElmeVexBSE As New DataTable

            ' Every layout table is built, but only the one for oCustomerType receives rows;
            ' customer types without their own layout use the Third table.
            CreateNewDTOnline(dtONLINE)
            CreateNewDTOffline(dtOFF)
            CreateNewDTThird(dtTHIRD)
            CreateNewDTNBangNEAT(dtElmeVexNEAT)
            CreateNewDTNBangBSE(dtElmeVexBSE)

            For Trav As Integer = 0 To dt.Rows.Count - 1
                dr = dt.Rows(Trav)
                If CInt(dr("priority")) = 1 Then 'Existing Debit
                    dblEachLot = dr("EachLot")
                    iNetPos = dr("NetPosition")
                    iMktLot = dr("MktLot")
                    ' Value of squaring off the whole row: lots held times margin per lot.
                    ' Dividing two integers with / gives a Double, so 300 held in lots of 50 at
                    ' 1000 per lot is |1000 × 6| = 6000, and a short position gives the same
                    ' positive value.
                    dblSqOffPos = Math.Abs(dblEachLot * (iNetPos / iMktLot))
                    ' When the shortfall exceeds the whole row's value the entire position is
                    ' ordered, with iNetPos as quantity; AddRecord takes its absolute value and
                    ' gets the side from the status column.
                    If dblReqAmt > dblSqOffPos Then

                        If oCustomerType = eCustomerType.Online Then
                            AddRecord(dtONLINE, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                        ElseIf oCustomerType = eCustomerType.Offline Then
                            AddRecord(dtOFF, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                        ElseIf oCustomerType = eCustomerType.Third Then
                            AddRecord(dtTHIRD, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                        ElseIf oCustomerType = eCustomerType.NEAT Then
                            AddRecord(dtElmeVexNEAT, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                        ElseIf oCustomerType = eCustomerType.BSE Then
                            AddRecord(dtElmeVexBSE, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                        Else
                            AddRecord(dtTHIRD, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                        End If


                        ' For ClientType UNI the same order also goes into the caller's OMNYSYS
                        ' table, which must then have the OMNYSYS layout.
                        If gblVar.ClientType = "UNI" Then
                            AddRecord(odtOMNYSYS, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, True)
                        End If


                    Else
                        ' A zero value, from a flat position or a zero margin, adds no order, and
                        ' subtracting that zero below leaves the shortfall unchanged.
                        If dblSqOffPos > 0 Then
                            ' Lots needed in proportion to the shortfall, rounded up, turned into
                            ' contracts and given the position's sign. With 6 lots of 50 worth
                            ' 6000 and 2500 to cover: ceiling(6 × 2500 / 6000) = 3 lots, 150
                            ' contracts.
                            iQty = CInt(Math.Ceiling(Math.Abs(iNetPos) / iMktLot * dblReqAmt / dblSqOffPos) * iMktLot * (Math.Abs(iNetPos) / iNetPos))

                            If oCustomerType = eCustomerType.Online Then
                                AddRecord(dtONLINE, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)

                            ElseIf oCustomerType = eCustomerType.Offline Then
                                AddRecord(dtOFF, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            ElseIf oCustomerType = eCustomerType.Third Then
                                AddRecord(dtTHIRD, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            ElseIf oCustomerType = eCustomerType.NEAT Then
                                AddRecord(dtElmeVexNEAT, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            ElseIf oCustomerType = eCustomerType.BSE Then
                                AddRecord(dtElmeVexBSE, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            Else
                                AddRecord(dtTHIRD, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            End If

                            If gblVar.ClientType = "UNI" Then
                                AddRecord(odtOMNYSYS, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, True)
                            End If

                            ' Value actually ordered, 3 lots × 1000 = 3000, and its overshoot over
                            ' the shortfall, 3000 - 2500 = 500, which the trimming below tries to
                            ' give back.
                            dblSqOffPos = Math.Abs(iQty / iMktLot * dblEachLot)
                            dblAmt = dblSqOffPos - dblReqAmt
                        End If
                    End If
                    ' iRow is one past the last row used: trimming starts at iRow - 1 and the
                    ' second pass at iRow.
                    iRow = Trav + 1

                    ' After a whole-row order this can stay positive and the loop moves to the
                    ' next row; zero or below means the shortfall is covered.
                    dblReqAmt = dblReqAmt - dblSqOffPos
                    If dblReqAmt <= 0 Then Exit For

                ElseIf CInt(dr("priority")) >= 2 AndAlso CInt(dr("priority")) <= 4 Then 'Opt + Fut
                    Dim dblOriginalAmt As Double
                    ' ProcessOptFut changes dblReqAmt by reference, so the amount from before that
                    ' call is kept for the OMNYSYS call, which must work on the same figure.
                    dblOriginalAmt = dblReqAmt

                    If oCustomerType = eCustomerType.Online Then
                        ' ProcessOptFut returns the index after the option and future block and
                        ' leaves in dblReqAmt either what is still short or, when negative, the
                        ' overshoot.
                        iRow = ProcessOptFut(dt, Trav, dblReqAmt, dtONLINE, sClientCode, eCustomerType.Online, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)

                    ElseIf oCustomerType = eCustomerType.Offline Then
                        iRow = ProcessOptFut(dt, Trav, dblReqAmt, dtOFF, sClientCode, 2, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                    ElseIf oCustomerType = eCustomerType.Third Then
                        iRow = ProcessOptFut(dt, Trav, dblReqAmt, dtTHIRD, sClientCode, 2, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                    ElseIf oCustomerType = eCustomerType.NEAT Then
                        iRow = ProcessOptFut(dt, Trav, dblReqAmt, dtElmeVexNEAT, sClientCode, 2, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                    ElseIf oCustomerType = eCustomerType.BSE Then
                        iRow = ProcessOptFut(dt, Trav, dblReqAmt, dtElmeVexBSE, sClientCode, 2, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                    Else
                        iRow = ProcessOptFut(dt, Trav, dblReqAmt, dtTHIRD, sClientCode, 2, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                    End If
                    If gblVar.ClientType = "UNI" Then
                        ProcessOptFut(dt, Trav, dblOriginalAmt, odtOMNYSYS, sClientCode, eCustomerType.Online, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, True)
                    End If


                    ' A negative remainder is the overshoot, which becomes the amount to give back
                    ' by trimming.
                    If dblReqAmt < 0 Then dblAmt = -1 * dblReqAmt
                    ' Only the first option and future block is handled in this loop; rows after
                    ' it are reached by the second pass when a shortfall remains.
                    Exit For
                Else
                    ' Rows with other priorities add no order here and do not move iRow, so the
                    ' second pass reaches them when a shortfall is left.
                    dblReqAmt = Math.Abs(dblReqAmt)
                End If
            Next

            ' dblAmt > 0 means the orders exceed the shortfall; it is set only when a partial
            ' order was made or the option and future block overshot, and stays 0 otherwise.
            If dblAmt > 0 Then
                Try


                    ' Walks back from the last row used, cutting from each order whole lots worth
                    ' no more than the remaining excess.
                    For iTravline As Int32 = iRow - 1 To 0 Step -1

                        dr = dt.Rows(iTravline)
                        ' A margin below 1 is taken as 1, so the division below cannot be by zero.
                        dblEachLot = Math.Max(CDbl(dr("EachLot")), 1)
                        iNetPos = dr("NetPosition")
                        iMktLot = dr("MktLot")
                        ' Only an excess larger than one lot's margin can be cut: 500 against 1000
                        ' per lot leaves the order as it is.
                        If dblAmt > dblEachLot Then
                            ' Lots to cut, as a negative quantity limited to the size of the
                            ' position: an excess of 2600 at 1000 per lot in lots of 50 gives
                            ' -100, which a 50-contract position limits to -50.
                            iQty = Math.Max(CInt(Math.Floor(dblAmt / dblEachLot) * iMktLot * -1), Math.Abs(iNetPos) * -1)
                            Dim bRetVal As Boolean = False
                            If oCustomerType = eCustomerType.Online Then
                                bRetVal = UpdateRecord(dtONLINE, dr, iQty, oCustomerType, False)
                            ElseIf oCustomerType = eCustomerType.Offline Then
                                bRetVal = UpdateRecord(dtOFF, dr, iQty, oCustomerType, False)
                            ElseIf oCustomerType = eCustomerType.Third Then
                                bRetVal = UpdateRecord(dtTHIRD, dr, iQty, oCustomerType, False)
                            ElseIf oCustomerType = eCustomerType.NEAT Then
                                bRetVal = UpdateRecord(dtElmeVexNEAT, dr, iQty, oCustomerType, False)
                            ElseIf oCustomerType = eCustomerType.BSE Then
                                bRetVal = UpdateRecord(dtElmeVexBSE, dr, iQty, oCustomerType, False)
                            Else
                                bRetVal = UpdateRecord(dtTHIRD, dr, iQty, oCustomerType, False)
                            End If


                            ' When ClientType is UNI, bRetVal takes the result of the OMNYSYS
                            ' update, and that result decides whether dblAmt is reduced.
                            If gblVar.ClientType = "UNI" Then
                                bRetVal = UpdateRecord(odtOMNYSYS, dr, iQty, oCustomerType, True)
                            End If

                            If bRetVal Then
                                ' iQty is negative, so the excess falls by the value of the lots
                                ' cut: -50 / 50 × 1000 lowers 2600 to 1600.
                                dblAmt += iQty / iMktLot * dblEachLot
                            End If

                        End If
                    Next
                Catch ex As Exception
                    ' Rethrown to the outer handler, which logs the error, shows it and returns
                    ' Nothing.
                    Throw
                End Try

                ' Orders that trimming brought down to zero are dropped here.
                If oCustomerType = eCustomerType.Online Then
                    RemoveRecords(dtONLINE)
                ElseIf oCustomerType = eCustomerType.Offline Then
                    RemoveRecords(dtOFF)
                ElseIf oCustomerType = eCustomerType.Third Then
                    RemoveRecords(dtTHIRD)
                ElseIf oCustomerType = eCustomerType.NEAT Then
                    RemoveRecords(dtElmeVexNEAT)
                ElseIf oCustomerType = eCustomerType.BSE Then
                    RemoveRecords(dtElmeVexBSE)
                Else
                    RemoveRecords(dtTHIRD)
                End If
                If gblVar.ClientType = "UNI" Then
                    RemoveRecords(odtOMNYSYS)
                End If
            Else
                ' Second pass: each row from iRow on, whatever its priority, is squared off whole
                ' or in part by the same rules as a priority 1 row until the shortfall is covered.
                If dblReqAmt > 0 Then
                    For Trav2 As Integer = iRow To dt.Rows.Count - 1
                        dr = dt.Rows(Trav2)


                        dblEachLot = dr("EachLot")
                        iNetPos = dr("NetPosition")
                        iMktLot = dr("MktLot")
                        dblSqOffPos = Math.Abs(dblEachLot * (iNetPos / iMktLot))
                        If dblReqAmt > dblSqOffPos Then

                            If oCustomerType = eCustomerType.Online Then
                                AddRecord(dtONLINE, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)

                            ElseIf oCustomerType = eCustomerType.Offline Then
                                AddRecord(dtOFF, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            ElseIf oCustomerType = eCustomerType.Third Then
                                AddRecord(dtTHIRD, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            ElseIf oCustomerType = eCustomerType.NEAT Then
                                AddRecord(dtElmeVexNEAT, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            ElseIf oCustomerType = eCustomerType.BSE Then
                                AddRecord(dtElmeVexBSE, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            Else
                                AddRecord(dtTHIRD, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            End If
                            If gblVar.ClientType = "UNI" Then
                                AddRecord(odtOMNYSYS, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, True)
                            End If


                        Else
                            If dblSqOffPos > 0 Then

                                ' The same rounding-up rule as for priority 1 rows, giving whole
                                ' lots with the position's sign.
                                iQty = CInt(Math.Ceiling((Math.Abs(iNetPos) / iMktLot) * dblReqAmt / dblSqOffPos) * iMktLot * (Math.Abs(iNetPos) / iNetPos))
                                If oCustomerType = eCustomerType.Online Then
                                    AddRecord(dtONLINE, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                                ElseIf oCustomerType = eCustomerType.Offline Then
                                    AddRecord(dtOFF, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                                ElseIf oCustomerType = eCustomerType.Third Then
                                    AddRecord(dtTHIRD, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                                ElseIf oCustomerType = eCustomerType.NEAT Then
                                    AddRecord(dtElmeVexNEAT, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                                ElseIf oCustomerType = eCustomerType.BSE Then
                                    AddRecord(dtElmeVexBSE, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                                Else
                                    AddRecord(dtTHIRD, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                                End If

                                If gblVar.ClientType = "UNI" Then
                                    AddRecord(odtOMNYSYS, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, True)
                                End If

                                dblSqOffPos = Math.Abs(iQty / iMktLot * dblEachLot)
                                dblAmt = dblSqOffPos - dblReqAmt
                            End If
                        End If

                        iRow = Trav2 + 1


                        dblReqAmt = dblReqAmt - dblSqOffPos
                        If dblReqAmt <= 0 Then Exit For
                    Next
                    ' Trimming after the second pass; unlike the first, it writes a zero margin to
                    ' a log file before treating it as 1.
                    If dblAmt > 0 Then
                        For iTravline As Int32 = iRow - 1 To 0 Step -1

                            dr = dt.Rows(iTravline)
                            dblEachLot = dr("EachLot")
                            If dblEachLot = 0 Then
                                dblEachLot = 1
                                Dim objWriter As New ClassLibrary.clsFileIO
                                With objWriter
                                    ' Writes the NSE scrip code and a comma to
                                    ' eachlotexception.txt in the logs folder under the startup
                                    ' path.
                                    .WriteToFile(Application.StartupPath & "\logs\" & "eachlotexception.txt", dr("ScripCodeNSE").ToString & "," & vbCrLf, False)
                                End With
                            End If
                            iNetPos = dr("NetPosition")
                            iMktLot = dr("MktLot")
                            If dblAmt > dblEachLot Then
                                iQty = Math.Max(CInt(Math.Floor(dblAmt / dblEachLot) * iMktLot * -1), Math.Abs(iNetPos) * -1)
                                Dim bRetVal As Boolean = False
                                If oCustomerType = eCustomerType.Online Then
                                    bRetVal = UpdateRecord(dtONLINE, dr, iQty, oCustomerType, False)
                                ElseIf oCustomerType = eCustomerType.Offline Then
                                    bRetVal = UpdateRecord(dtOFF, dr, iQty, oCustomerType, False)
                                ElseIf oCustomerType = eCustomerType.Third Then
                                    bRetVal = UpdateRecord(dtTHIRD, dr, iQty, oCustomerType, False)
                                ElseIf oCustomerType = eCustomerType.NEAT Then
                                    bRetVal = UpdateRecord(dtElmeVexNEAT, dr, iQty, oCustomerType, False)
                                ElseIf oCustomerType = eCustomerType.BSE Then
                                    bRetVal = UpdateRecord(dtElmeVexBSE, dr, iQty, oCustomerType, False)
                                Else
                                    bRetVal = UpdateRecord(dtTHIRD, dr, iQty, oCustomerType, False)
                                End If

                                If gblVar.ClientType = "UNI" Then
                                    bRetVal = UpdateRecord(odtOMNYSYS, dr, iQty, oCustomerType, True)
                                End If

                                If bRetVal Then
                                    dblAmt += iQty / iMktLot * dblEachLot
                                End If

                            End If
                            ' The backward walk ends after the first row, counted from the end,
                            ' whose priority is below 5.
                            If CInt(dr("priority")) < 5 Then Exit For
                        Next

                        If oCustomerType = eCustomerType.Online Then
                            RemoveRecords(dtONLINE)
                            ' Identifier is not needed once trimming is over and is removed from
                            ' the layout table on this path; the file writers remove it themselves
                            ' where it is still present.
                            dtONLINE.Columns.Remove("Identifier")
                        ElseIf oCustomerType = eCustomerType.Offline Then
                            RemoveRecords(dtOFF)
                            dtOFF.Columns.Remove("Identifier")
                        ElseIf oCustomerType = eCustomerType.Third Then
                            RemoveRecords(dtTHIRD)
                            dtTHIRD.Columns.Remove("Identifier")
                        ElseIf oCustomerType = eCustomerType.NEAT Then
                            RemoveRecords(dtElmeVexNEAT)
                            dtElmeVexNEAT.Columns.Remove("Identifier")
                        ElseIf oCustomerType = eCustomerType.BSE Then
                            RemoveRecords(dtElmeVexBSE)
                            dtElmeVexBSE.Columns.Remove("Identifier")
                        Else
                            RemoveRecords(dtTHIRD)
                            dtTHIRD.Columns.Remove("Identifier")
                        End If

                        If gblVar.ClientType = "UNI" Then
                            RemoveRecords(odtOMNYSYS)
                        End If


                    End If


                End If
            End If
            ' Runs on every path; quantities reach zero only through UpdateRecord, since AddRecord
            ' skips zero quantities, so on paths without trimming this removes nothing.
            If oCustomerType = eCustomerType.Online Then
                RemoveRecords(dtONLINE)
            ElseIf oCustomerType = eCustomerType.Offline Then
                RemoveRecords(dtOFF)
            ElseIf oCustomerType = eCustomerType.Third Then
                RemoveRecords(dtTHIRD)
            ElseIf oCustomerType = eCustomerType.NEAT Then
                RemoveRecords(dtElmeVexNEAT)
            ElseIf oCustomerType = eCustomerType.BSE Then
                RemoveRecords(dtElmeVexBSE)
            Else
                RemoveRecords(dtTHIRD)
            End If
            If gblVar.ClientType = "UNI" Then
                RemoveRecords(odtOMNYSYS)
            End If

            If oCustomerType = eCustomerType.Online Then Return dtONLINE
            If oCustomerType = eCustomerType.Offline Then Return dtOFF
            If oCustomerType = eCustomerType.Third Then Return dtTHIRD
            If oCustomerType = eCustomerType.NEAT Then Return dtElmeVexNEAT
            If oCustomerType = eCustomerType.BSE Then Return dtElmeVexBSE
            Return dtOFF
        Catch ex As Exception
            ErrorLog(ex)
            ' The message box is modal, so the caller waits until it is closed before Nothing
            ' comes back.
            MsgBox(ex.ToString)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Same position walk as getMaalPhodoDetails, but it builds its own OMNYSYS table and returns a
    ''' DataSet: table 0 is the layout table for oCustomerType and table 1, for ClientType UNI only,
    ''' the OMNYSYS orders. The tables are added only at the end, so after an exception the DataSet
    ''' comes back with no tables, a case CreateMaalPhodo checks for.
    ''' </summary>
    Public Function getMaalPhodoDetailsNew(ByVal dt As DataTable, ByVal ReqAmt As Double, ByVal sClientCode As String, ByVal oCustomerType As eCustomerType, ByVal sOrderPlacedBy As String, Optional ByVal iMaalFodoType As Integer = eMaalPhodoType.Normal) As DataSet
        ' Created before the Try so that the function can return it on both the normal and the
        ' error path.
        Dim dsmpdetail As New DataSet
        Try
            Dim dblSqOffPos As Double
            Dim dblReqAmt As Double
            Dim dblEachLot As Double
            Dim iNetPos As Int32
            Dim iMktLot As Int32
            Dim iQty As Int32
            Dim dblAmt As Double
            Dim dr As DataRow
            Dim iRow As Int32
            dblReqAmt = ReqAmt

            Dim dtONLINE As New DataTable
            Dim dtOFF As New DataTable
            Dim dtTHIRD As New DataTable
            Dim dtElmeVex As New DataTable
            Dim dtElmeVexNEAT As New DataTable
            Dim dtElmeVexBSE As New DataTable
            Dim dtOMNYSYS As New DataTable

            CreateNewDTOnline(dtONLINE)
            CreateNewDTOffline(dtOFF)
            CreateNewDTThird(dtTHIRD)
            CreateNewDTNBangNEAT(dtElmeVexNEAT)
            CreateNewDTNBangBSE(dtElmeVexBSE)
            ' The OMNYSYS table is built here rather than passed in, so UNI orders always land in
            ' a table with the OMNYSYS layout.
            CreateNewDTOMNYSYS(dtOMNYSYS)

            For Trav As Integer = 0 To dt.Rows.Count - 1
                dr = dt.Rows(Trav)
                If CInt(dr("priority")) = 1 Then 'Existing Debit
                    dblEachLot = dr("EachLot")
                    iNetPos = dr("NetPosition")
                    iMktLot = dr("MktLot")
                    ' Value of the whole row as in getMaalPhodoDetails; 300 held in lots of 50 at
                    ' 1000 per lot is 6000.
                    dblSqOffPos = Math.Abs(dblEachLot * (iNetPos / iMktLot))
                    If dblReqAmt > dblSqOffPos Then

                        If oCustomerType = eCustomerType.Online Then
                            AddRecord(dtONLINE, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                        ElseIf oCustomerType = eCustomerType.Offline Then
                            AddRecord(dtOFF, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                        ElseIf oCustomerType = eCustomerType.Third Then
                            AddRecord(dtTHIRD, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                        ElseIf oCustomerType = eCustomerType.NEAT Then
                            AddRecord(dtElmeVexNEAT, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                        ElseIf oCustomerType = eCustomerType.BSE Then
                            AddRecord(dtElmeVexBSE, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                        Else
                            AddRecord(dtTHIRD, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                        End If


                        If gblVar.ClientType = "UNI" Then
                            AddRecord(dtOMNYSYS, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, True)
                        End If


                    Else
                        If dblSqOffPos > 0 Then
                            ' ceiling(lots held × shortfall / row value) lots with the position's
                            ' sign: 4 lots worth 4000 against a 1500 shortfall give ceiling(1.5) =
                            ' 2 lots.
                            iQty = CInt(Math.Ceiling(Math.Abs(iNetPos) / iMktLot * dblReqAmt / dblSqOffPos) * iMktLot * (Math.Abs(iNetPos) / iNetPos))

                            If oCustomerType = eCustomerType.Online Then
                                AddRecord(dtONLINE, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            ElseIf oCustomerType = eCustomerType.Offline Then
                                AddRecord(dtOFF, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            ElseIf oCustomerType = eCustomerType.Third Then
                                AddRecord(dtTHIRD, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            ElseIf oCustomerType = eCustomerType.NEAT Then
                                AddRecord(dtElmeVexNEAT, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            ElseIf oCustomerType = eCustomerType.BSE Then
                                AddRecord(dtElmeVexBSE, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            Else
                                AddRecord(dtTHIRD, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            End If

                            If gblVar.ClientType = "UNI" Then
                                AddRecord(dtOMNYSYS, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, True)
                            End If

                            dblSqOffPos = Math.Abs(iQty / iMktLot * dblEachLot)
                            ' Overshoot of the partial order: 2 lots at 1000 make 2000 against
                            ' 1500, an excess of 500.
                            dblAmt = dblSqOffPos - dblReqAmt
                        End If
                    End If
                    iRow = Trav + 1

                    dblReqAmt = dblReqAmt - dblSqOffPos
                    If dblReqAmt <= 0 Then Exit For

                ElseIf CInt(dr("priority")) >= 2 AndAlso CInt(dr("priority")) <= 4 Then 'Opt + Fut
                    Dim dblOriginalAmt As Double
                    ' The OMNYSYS call below uses the amount from before ProcessOptFut changed it
                    ' by reference.
                    dblOriginalAmt = dblReqAmt

                    If oCustomerType = eCustomerType.Online Then
                        iRow = ProcessOptFut(dt, Trav, dblReqAmt, dtONLINE, sClientCode, eCustomerType.Online, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)

                    ElseIf oCustomerType = eCustomerType.Offline Then
                        iRow = ProcessOptFut(dt, Trav, dblReqAmt, dtOFF, sClientCode, 2, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                    ElseIf oCustomerType = eCustomerType.Third Then
                        iRow = ProcessOptFut(dt, Trav, dblReqAmt, dtTHIRD, sClientCode, 2, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                    ElseIf oCustomerType = eCustomerType.NEAT Then
                        iRow = ProcessOptFut(dt, Trav, dblReqAmt, dtElmeVexNEAT, sClientCode, 2, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                    ElseIf oCustomerType = eCustomerType.BSE Then
                        iRow = ProcessOptFut(dt, Trav, dblReqAmt, dtElmeVexBSE, sClientCode, 2, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                    Else
                        iRow = ProcessOptFut(dt, Trav, dblReqAmt, dtTHIRD, sClientCode, 2, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                    End If
                    If gblVar.ClientType = "UNI" Then
                        ' The index this call returns is not kept; iRow comes from the layout call
                        ' above.
                        ProcessOptFut(dt, Trav, dblOriginalAmt, dtOMNYSYS, sClientCode, eCustomerType.Online, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, True)
                    End If


                    If dblReqAmt < 0 Then dblAmt = -1 * dblReqAmt
                    Exit For
                Else
                    dblReqAmt = Math.Abs(dblReqAmt)
                End If
            Next

            ' The same backward trimming as in getMaalPhodoDetails, with the margin floored at 1.
            If dblAmt > 0 Then
                Try


                    For iTravline As Int32 = iRow - 1 To 0 Step -1

                        dr = dt.Rows(iTravline)
                        dblEachLot = Math.Max(CDbl(dr("EachLot")), 1)
                        iNetPos = dr("NetPosition")
                        iMktLot = dr("MktLot")
                        If dblAmt > dblEachLot Then
                            ' Lots worth at most the excess, limited to the position: 1500 excess
                            ' at 1000 per lot in lots of 25 gives floor(1.5) = 1 lot, -25.
                            iQty = Math.Max(CInt(Math.Floor(dblAmt / dblEachLot) * iMktLot * -1), Math.Abs(iNetPos) * -1)
                            Dim bRetVal As Boolean = False
                            If oCustomerType = eCustomerType.Online Then
                                bRetVal = UpdateRecord(dtONLINE, dr, iQty, oCustomerType, False)
                            ElseIf oCustomerType = eCustomerType.Offline Then
                                bRetVal = UpdateRecord(dtOFF, dr, iQty, oCustomerType, False)
                            ElseIf oCustomerType = eCustomerType.Third Then
                                bRetVal = UpdateRecord(dtTHIRD, dr, iQty, oCustomerType, False)
                            ElseIf oCustomerType = eCustomerType.NEAT Then
                                bRetVal = UpdateRecord(dtElmeVexNEAT, dr, iQty, oCustomerType, False)
                            ElseIf oCustomerType = eCustomerType.BSE Then
                                bRetVal = UpdateRecord(dtElmeVexBSE, dr, iQty, oCustomerType, False)
                            Else
                                bRetVal = UpdateRecord(dtTHIRD, dr, iQty, oCustomerType, False)
                            End If


                            If gblVar.ClientType = "UNI" Then
                                bRetVal = UpdateRecord(dtOMNYSYS, dr, iQty, oCustomerType, True)
                            End If

                            If bRetVal Then
                                ' Lowers the excess by the value cut: -25 / 25 × 1000 takes 1500
                                ' down to 500, which only an earlier row with a margin below 500
                                ' can still reduce.
                                dblAmt += iQty / iMktLot * dblEachLot
                            End If

                        End If
                    Next
                Catch ex As Exception
                    Throw
                End Try

                If oCustomerType = eCustomerType.Online Then
                    RemoveRecords(dtONLINE)
                ElseIf oCustomerType = eCustomerType.Offline Then
                    RemoveRecords(dtOFF)
                ElseIf oCustomerType = eCustomerType.Third Then
                    RemoveRecords(dtTHIRD)
                ElseIf oCustomerType = eCustomerType.NEAT Then
                    RemoveRecords(dtElmeVexNEAT)
                ElseIf oCustomerType = eCustomerType.BSE Then
                    RemoveRecords(dtElmeVexBSE)
                Else
                    RemoveRecords(dtTHIRD)
                End If
                If gblVar.ClientType = "UNI" Then
                    RemoveRecords(dtOMNYSYS)
                End If
            Else
                If dblReqAmt > 0 Then
                    ' Second pass from the first unused row, with the same whole-or-partial rules
                    ' as in getMaalPhodoDetails.
                    For Trav2 As Integer = iRow To dt.Rows.Count - 1
                        dr = dt.Rows(Trav2)


                        dblEachLot = dr("EachLot")
                        iNetPos = dr("NetPosition")
                        iMktLot = dr("MktLot")
                        dblSqOffPos = Math.Abs(dblEachLot * (iNetPos / iMktLot))
                        If dblReqAmt > dblSqOffPos Then

                            If oCustomerType = eCustomerType.Online Then
                                AddRecord(dtONLINE, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)

                            ElseIf oCustomerType = eCustomerType.Offline Then
                                AddRecord(dtOFF, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            ElseIf oCustomerType = eCustomerType.Third Then
                                AddRecord(dtTHIRD, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            ElseIf oCustomerType = eCustomerType.NEAT Then
                                AddRecord(dtElmeVexNEAT, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            ElseIf oCustomerType = eCustomerType.BSE Then
                                AddRecord(dtElmeVexBSE, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            Else
                                AddRecord(dtTHIRD, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                            End If
                            If gblVar.ClientType = "UNI" Then
                                AddRecord(dtOMNYSYS, dr, iNetPos, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, True)
                            End If


                        Else
                            If dblSqOffPos > 0 Then

                                iQty = CInt(Math.Ceiling((Math.Abs(iNetPos) / iMktLot) * dblReqAmt / dblSqOffPos) * iMktLot * (Math.Abs(iNetPos) / iNetPos))
                                If oCustomerType = eCustomerType.Online Then
                                    AddRecord(dtONLINE, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                                ElseIf oCustomerType = eCustomerType.Offline Then
                                    AddRecord(dtOFF, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                                ElseIf oCustomerType = eCustomerType.Third Then
                                    AddRecord(dtTHIRD, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                                ElseIf oCustomerType = eCustomerType.NEAT Then
                                    AddRecord(dtElmeVexNEAT, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                                ElseIf oCustomerType = eCustomerType.BSE Then
                                    AddRecord(dtElmeVexBSE, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                                Else
                                    AddRecord(dtTHIRD, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, False)
                                End If

                                If gblVar.ClientType = "UNI" Then
                                    AddRecord(dtOMNYSYS, dr, iQty, sClientCode, oCustomerType, sOrderPlacedBy, ReqAmt, iMaalFodoType, True)
                                End If

                                dblSqOffPos = Math.Abs(iQty / iMktLot * dblEachLot)
                                dblAmt = dblSqOffPos - dblReqAmt
                            End If
                        End If

                        iRow = Trav2 + 1


                        dblReqAmt = dblReqAmt - dblSqOffPos
                        If dblReqAmt <= 0 Then Exit For
                    Next
                    If dblAmt > 0 Then
                        For iTravline As Int32 = iRow - 1 To 0 Step -1

                            dr = dt.Rows(iTravline)
                            dblEachLot = dr("EachLot")
                            If dblEachLot = 0 Then
                                dblEachLot = 1
                                Dim objWriter As New ClassLibrary.clsFileIO
                                With objWriter
                                    .WriteToFile(Application.StartupPath & "\logs\" & "eachlotexception.txt", dr("ScripCodeNSE").ToString & "," & vbCrLf, False)
                                End With
                            End If
                            iNetPos = dr("NetPosition")
                            iMktLot = dr("MktLot")
                            If dblAmt > dblEachLot Then
                                iQty = Math.Max(CInt(Math.Floor(dblAmt / dblEachLot) * iMktLot * -1), Math.Abs(iNetPos) * -1)
                                Dim bRetVal As Boolean = False
                                If oCustomerType = eCustomerType.Online Then
                                    bRetVal = UpdateRecord(dtONLINE, dr, iQty, oCustomerType, False)
                                ElseIf oCustomerType = eCustomerType.Offline Then
                                    bRetVal = UpdateRecord(dtOFF, dr, iQty, oCustomerType, False)
                                ElseIf oCustomerType = eCustomerType.Third Then
                                    bRetVal = UpdateRecord(dtTHIRD, dr, iQty, oCustomerType, False)
                                ElseIf oCustomerType = eCustomerType.NEAT Then
                                    bRetVal = UpdateRecord(dtElmeVexNEAT, dr, iQty, oCustomerType, False)
                                ElseIf oCustomerType = eCustomerType.BSE Then
                                    bRetVal = UpdateRecord(dtElmeVexBSE, dr, iQty, oCustomerType, False)
                                Else
                                    bRetVal = UpdateRecord(dtTHIRD, dr, iQty, oCustomerType, False)
                                End If

                                If gblVar.ClientType = "UNI" Then
                                    bRetVal = UpdateRecord(dtOMNYSYS, dr, iQty, oCustomerType, True)
                                End If

                                If bRetVal Then
                                    dblAmt += iQty / iMktLot * dblEachLot
                                End If

                            End If
                            ' As in getMaalPhodoDetails, the backward walk ends after the first
                            ' row, counted from the end, whose priority is below 5.
                            If CInt(dr("priority")) < 5 Then Exit For
                        Next

                        If oCustomerType = eCustomerType.Online Then
                            RemoveRecords(dtONLINE)
                            dtONLINE.Columns.Remove("Identifier")
                        ElseIf oCustomerType = eCustomerType.Offline Then
                            RemoveRecords(dtOFF)
                            dtOFF.Columns.Remove("Identifier")
                        ElseIf oCustomerType = eCustomerType.Third Then
                            RemoveRecords(dtTHIRD)
                            dtTHIRD.Columns.Remove("Identifier")
                        ElseIf oCustomerType = eCustomerType.NEAT Then
                            RemoveRecords(dtElmeVexNEAT)
                            dtElmeVexNEAT.Columns.Remove("Identifier")
                        ElseIf oCustomerType = eCustomerType.BSE Then
                            RemoveRecords(dtElmeVexBSE)
                            dtElmeVexBSE.Columns.Remove("Identifier")
                        Else
                            RemoveRecords(dtTHIRD)
                            dtTHIRD.Columns.Remove("Identifier")
                        End If

                        If gblVar.ClientType = "UNI" Then
                            RemoveRecords(dtOMNYSYS)
                            dtOMNYSYS.Columns.Remove("Identifier")
                        End If


                    End If


                End If
            End If
            If oCustomerType = eCustomerType.Online Then
                RemoveRecords(dtONLINE)
            ElseIf oCustomerType = eCustomerType.Offline Then
                RemoveRecords(dtOFF)
            ElseIf oCustomerType = eCustomerType.Third Then
                RemoveRecords(dtTHIRD)
            ElseIf oCustomerType = eCustomerType.NEAT Then
                RemoveRecords(dtElmeVexNEAT)
            ElseIf oCustomerType = eCustomerType.BSE Then
                RemoveRecords(dtElmeVexBSE)
            Else
                RemoveRecords(dtTHIRD)
            End If
            If gblVar.ClientType = "UNI" Then
                RemoveRecords(dtOMNYSYS)
            End If

            ' Table order matters: CreateMaalPhodo reads the layout orders from Tables(0) and the
            ' OMNYSYS orders from Tables(1).
            If oCustomerType = eCustomerType.Online Then
                dsmpdetail.Tables.Add(dtONLINE)
            ElseIf oCustomerType = eCustomerType.Offline Then
                dsmpdetail.Tables.Add(dtOFF)
            ElseIf oCustomerType = eCustomerType.Third Then
                dsmpdetail.Tables.Add(dtTHIRD)
            ElseIf oCustomerType = eCustomerType.NEAT Then
                dsmpdetail.Tables.Add(dtElmeVexNEAT)
            ElseIf oCustomerType = eCustomerType.BSE Then
                dsmpdetail.Tables.Add(dtElmeVexBSE)
            Else
                dsmpdetail.Tables.Add(dtOFF)
            End If
            If gblVar.ClientType = "UNI" Then
                dsmpdetail.Tables.Add(dtOMNYSYS)
            End If

        Catch ex As Exception
            ErrorLog(ex)
            MsgBox(ex.ToString)
        End Try
        Return dsmpdetail
    End Function

    ''' <summary>
    ''' Handles the run of priority 2 to 4 rows that starts at iRow. It lists each row's lots and
    ''' per-lot margin; if their total value fits within dblBalAmt every row is squared off whole
    ''' and the balance reduced, otherwise CalcBestFit picks lot counts and the balance becomes
    ''' minus the overshoot. Returns the index after the run, or iRow after a logged exception.
    ''' </summary>
    Private Function ProcessOptFut(ByVal dt As DataTable, ByVal iRow As Int32, ByRef dblBalAmt As Double, ByRef newDt As DataTable, ByVal sClientCode As String, ByVal iPriority As Integer, ByVal oCustomerType As eCustomerType, ByVal sOrderPlacedBy As String, ByVal reqAmt As Double, ByVal iMaalFodoType As Integer, ByVal isOMNYSYS As Boolean) As Int32
        Try
            Dim dblAmt As Double
            Dim iCnt As Int32

            Dim aNoOfLots(,) As Double
            Dim dr As DataRow

            ' Counts the consecutive rows of the run; callers reach this only when row iRow is in
            ' it, so iCnt is at least 1.
            For Trav As Int32 = iRow To dt.Rows.Count - 1
                dr = dt.Rows(Trav)

                If CInt(dr("priority")) >= 2 AndAlso CInt(dr("priority")) <= 4 Then
                    iCnt += 1
                Else
                    Exit For
                End If

            Next

            ' One row per member of the run and two columns, cQTY and cMGN.
            ReDim aNoOfLots(iCnt - 1, 1)
            Dim iStCnt1 As Int32

            For Trav1 As Int32 = iRow To dt.Rows.Count - 1



                dr = dt.Rows(Trav1)
                If CInt(dr("priority")) >= 2 AndAlso CInt(dr("priority")) <= 4 Then
                    ' Lots held, always positive: -150 in lots of 50 gives 3; CInt rounds both
                    ' values before the division.
                    aNoOfLots(Trav1 - iRow, cQTY) = Math.Abs(CInt(dr("NetPosition")) / CInt(dr("MktLot")))
                    aNoOfLots(Trav1 - iRow, cMGN) = CDbl(dr("EachLot"))
                    ' Running total value of the run: 3 lots at 1200 plus 2 lots at 800 make 5200.
                    dblAmt += aNoOfLots(Trav1 - iRow, cQTY) * aNoOfLots(Trav1 - iRow, cMGN)
                    ' Ends one past the last row of the run, which is the value returned.
                    iStCnt1 = Trav1 + 1
                Else
                    Exit For
                End If
            Next

            ' When the whole run is worth no more than the balance, squaring everything off gives
            ' the closest fit.
            If dblAmt <= dblBalAmt Then
                For Trav1 As Int32 = iRow To dt.Rows.Count - 1
                    dr = dt.Rows(Trav1)
                    If CInt(dr("priority")) >= 2 AndAlso CInt(dr("priority")) <= 4 Then
                        ' Each row is ordered with its full absolute position.
                        AddRecord(newDt, dr, Math.Abs(CInt(dr("NetPosition"))), sClientCode, oCustomerType, sOrderPlacedBy, reqAmt, iMaalFodoType, isOMNYSYS)

                    End If
                Next
                ' What remains to cover, zero or more.
                dblBalAmt = dblBalAmt - dblAmt
            Else
                Dim _bestfit() As BestFit
                _bestfit = CalcBestFit(aNoOfLots, dblBalAmt)

                ' With no result from CalcBestFit no order is added and the balance stays as it
                ' was.
                If Not _bestfit Is Nothing Then
                    For Trav1 As Int32 = 0 To _bestfit.Length - 1
                        ' iElem is an offset within the run, so adding iRow gives the position
                        ' row.
                        dr = dt.Rows(_bestfit(Trav1).iElem + iRow)
                        ' Lots times market lot gives contracts: 2 lots of 50 make 100.
                        AddRecord(newDt, dr, _bestfit(Trav1).iQty * CInt(dr("MktLot")), sClientCode, oCustomerType, sOrderPlacedBy, reqAmt, iMaalFodoType, isOMNYSYS)
                    Next
                    ' A negative balance carries the overshoot: an overshoot of 800 comes back as
                    ' -800, which the caller turns into the amount to trim.
                    dblBalAmt = -1 * _bestfit(0).dblValue
                End If

            End If
            Return iStCnt1
        Catch ex As Exception
            ErrorLog(ex)
            Return iRow
        End Try

    End Function

    ''' <summary>
    ''' Column layout of Online orders. Columns are added by name only, so every one holds strings,
    ''' and the names must match those that AddRecord, UpdateRecord and RemoveRecords address, which
    ''' DataTable resolves without regard to case. NewScrip, Requirement and Identifier are the last
    ''' three columns of every layout.
    ''' </summary>
    Private Sub CreateNewDTOnline(ByRef newDt As DataTable)
        Try

            Dim aColNames() As Object
            ' An upper bound of 20 gives 21 names, indexes 0 to 20.
            ReDim aColNames(20)

            aColNames(0) = "ClientCode"
            aColNames(1) = "Exchange"
            aColNames(2) = "BuySellIndicator"
            aColNames(3) = "Scrip"
            aColNames(4) = "Quantity"
            aColNames(5) = "Price_Value"
            aColNames(6) = "TradingAccount"
            aColNames(7) = "TriggerPrice"
            aColNames(8) = "Market"
            aColNames(9) = "OrderType"
            aColNames(10) = "OrderTerms"
            aColNames(11) = "DeliveryTerms"
            aColNames(12) = "OrderPlacedBy"
            aColNames(13) = "CounterPartyBrokerID"
            aColNames(14) = "DisclosedQuantity"
            aColNames(15) = "ProductType"
            aColNames(16) = "AMOBulkIndicator"
            aColNames(17) = "DeliveryFlag"
            aColNames(18) = "NewScrip"
            aColNames(19) = "Requirement"
            aColNames(20) = "Identifier"

            For Trav As Int32 = 0 To aColNames.GetUpperBound(0)
                newDt.Columns.Add(aColNames(Trav).ToString)
            Next

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Layout for Third orders, identical to the Offline layout; AddRecord fills both from its last
    ''' branch, and its "BOOK Type" and "Client_ID" reach "Book Type" and "CLIENT_ID" because column
    ''' names are matched without regard to case.
    ''' </summary>
    Private Sub CreateNewDTThird(ByRef newDt As DataTable)

        Try
            Dim aColNames() As Object
            ' An upper bound of 32 gives 33 names, indexes 0 to 32.
            ReDim aColNames(32)

            aColNames(0) = "Reference Number"
            aColNames(1) = "Book Type"
            aColNames(2) = "Buy/Sell"
            aColNames(3) = "symbol code"
            aColNames(4) = "ScripCode"
            aColNames(5) = "Series"
            aColNames(6) = "ExchangeSegmentID"
            aColNames(7) = "InstrumentType"
            aColNames(8) = "ExpiryDate"
            aColNames(9) = "StikePrice"
            aColNames(10) = "OptionType"
            aColNames(11) = "Instructions"
            aColNames(12) = "GTDate"
            aColNames(13) = "Special Terms"
            aColNames(14) = "MF Qty"
            aColNames(15) = "Price"
            aColNames(16) = "Trg Price"
            aColNames(17) = "MktProtect%"
            aColNames(18) = "QTY"
            aColNames(19) = "DQ"
            aColNames(20) = "Participant"
            aColNames(21) = "PRO/CLI/WHS"
            aColNames(22) = "CLIENT_ID"
            aColNames(23) = "Remarks"
            aColNames(24) = "Order Number"
            aColNames(25) = "Error Code"
            aColNames(26) = "OpenClose"
            aColNames(27) = "CoverUncover"
            aColNames(28) = "Product Type"
            aColNames(29) = "MktPriceVar%"
            aColNames(30) = "NewScrip"
            aColNames(31) = "Requirement"
            aColNames(32) = "Identifier"


            For Trav As Int32 = 0 To aColNames.GetUpperBound(0)
                newDt.Columns.Add(aColNames(Trav).ToString)
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Layout for Offline orders, the same 33 columns in the same order as the Third layout.
    ''' </summary>
    Private Sub CreateNewDTOffline(ByRef newDt As DataTable)

        Try

            Dim aColNames() As Object
            ReDim aColNames(32)

            aColNames(0) = "Reference Number"
            aColNames(1) = "Book Type"
            aColNames(2) = "Buy/Sell"
            aColNames(3) = "symbol code"
            aColNames(4) = "ScripCode"
            aColNames(5) = "Series"
            aColNames(6) = "ExchangeSegmentID"
            aColNames(7) = "InstrumentType"
            aColNames(8) = "ExpiryDate"
            aColNames(9) = "StikePrice"
            aColNames(10) = "OptionType"
            aColNames(11) = "Instructions"
            aColNames(12) = "GTDate"
            aColNames(13) = "Special Terms"
            aColNames(14) = "MF Qty"
            aColNames(15) = "Price"
            aColNames(16) = "Trg Price"
            aColNames(17) = "MktProtect%"
            aColNames(18) = "QTY"
            aColNames(19) = "DQ"
            aColNames(20) = "Participant"
            aColNames(21) = "PRO/CLI/WHS"
            aColNames(22) = "CLIENT_ID"
            aColNames(23) = "Remarks"
            aColNames(24) = "Order Number"
            aColNames(25) = "Error Code"
            aColNames(26) = "OpenClose"
            aColNames(27) = "CoverUncover"
            aColNames(28) = "Product Type"
            aColNames(29) = "MktPriceVar%"
            aColNames(30) = "NewScrip"
            aColNames(31) = "Requirement"
            aColNames(32) = "Identifier"
            For Trav As Int32 = 0 To aColNames.GetUpperBound(0)
                newDt.Columns.Add(aColNames(Trav).ToString)
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' NEAT layout; AddRecord writes the account column both as "acNo" and as "ACNO", which resolve
    ''' to the same column.
    ''' </summary>
    Private Sub CreateNewDTNBangNEAT(ByRef newDt As DataTable)

        Try
            Dim aColNames() As Object
            ReDim aColNames(20)

            aColNames(0) = "Reference Number"
            aColNames(1) = "Book Type"
            aColNames(2) = "Buy/Sell"
            aColNames(3) = "symbol"
            aColNames(4) = "Series"
            aColNames(5) = "Instructions"
            aColNames(6) = "GTDate"
            aColNames(7) = "Special Terms"
            aColNames(8) = "MF Qty"
            aColNames(9) = "Price"
            aColNames(10) = "Trg Price"
            aColNames(11) = "QTY"
            aColNames(12) = "DQ"
            aColNames(13) = "Participant"
            aColNames(14) = "PRO/CLI/WHS"
            aColNames(15) = "ACNO"
            aColNames(16) = "Remarks"
            aColNames(17) = "Order Number"
            aColNames(18) = "NewScrip"
            aColNames(19) = "Requirement"
            aColNames(20) = "Identifier"
            For Trav As Int32 = 0 To aColNames.GetUpperBound(0)
                newDt.Columns.Add(aColNames(Trav).ToString)
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' BSE layout; AddRecord sets QTY and DQ to the same quantity and UpdateRecord keeps them
    ''' equal.
    ''' </summary>
    Private Sub CreateNewDTNBangBSE(ByRef newDt As DataTable)
        Try
            Dim aColNames() As Object
            ReDim aColNames(11)

            aColNames(0) = "Buy/Sell"
            aColNames(1) = "QTY"
            aColNames(2) = "DQ"
            aColNames(3) = "ScripCode"
            aColNames(4) = "Price"
            aColNames(5) = "ClientCode"
            aColNames(6) = "REFL"
            aColNames(7) = "Inst"
            aColNames(8) = "Order Type"
            aColNames(9) = "NewScrip"
            aColNames(10) = "Requirement"
            aColNames(11) = "Identifier"
            For Trav As Int32 = 0 To aColNames.GetUpperBound(0)
                newDt.Columns.Add(aColNames(Trav).ToString)
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' OMNYSYS layout, also produced by conv2OmnySysFormat; AddRecord's "Participant code" and
    ''' "Client_ID" resolve to "Participant Code" and "CLIENT_ID" because names are matched without
    ''' regard to case.
    ''' </summary>
    Private Sub CreateNewDTOMNYSYS(ByRef newDt As DataTable)

        Try

            Dim aColNames() As Object
            ReDim aColNames(22)


            aColNames(0) = "Segment"
            aColNames(1) = "InstrumentName"
            aColNames(2) = "Symbol code"
            aColNames(3) = "Option Type"
            aColNames(4) = "Strike Price"
            aColNames(5) = "ExpiryDate"
            aColNames(6) = "Price"
            aColNames(7) = "QTY"
            aColNames(8) = "Disclosed Qty"
            aColNames(9) = "Buy/Sell"
            aColNames(10) = "Order Type"
            aColNames(11) = "LTP"
            aColNames(12) = "Pro/Cli"
            aColNames(13) = "P Type"
            aColNames(14) = "Validity"
            aColNames(15) = "CLIENT_ID"
            aColNames(16) = "Good Till Days"
            aColNames(17) = "Participant Code"
            aColNames(18) = "Strategy"
            aColNames(19) = "Market Protection"
            aColNames(20) = "NewScrip"
            aColNames(21) = "Requirement"
            aColNames(22) = "Identifier"

            For Trav As Int32 = 0 To aColNames.GetUpperBound(0)
                newDt.Columns.Add(aColNames(Trav).ToString)
            Next

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Appends one order for position row dr with quantity iQty to newDt, in the OMNYSYS layout
    ''' when isOMNYSYS is set and otherwise in the layout for oCustomerType: Online, NEAT, BSE, or
    ''' the Offline and Third layout for every other type. A zero quantity adds nothing. The
    ''' quantity is written as its absolute value and the side comes from the row's status. The
    ''' row's Identifier is copied so UpdateRecord can find the order again. An exception is logged
    ''' and the row is not added.
    ''' </summary>
    Private Sub AddRecord(ByRef newDt As DataTable, ByVal dr As DataRow, ByVal iQty As Int32, ByVal sClientcode As String, ByVal oCustomerType As eCustomerType, ByVal sOrderPlacedBy As String, ByVal ReqAmt As Double, ByVal iMaalFodoType As Integer, ByVal isOMNYSYS As Boolean)
        Try
            If Not iQty = 0 Then

                ' Static keeps one reference counter for the whole process, across clients and
                ' calls; it is raised before use, so the first reference number written is 2.
                Static iRefNo As Int32 = 1

                Dim nRow As DataRow
                nRow = newDt.NewRow
                sClientcode = sClientcode.Trim
                If isOMNYSYS Then


                    Static iOMNYSYS As Int32 = 1
                    nRow("Client_ID") = sClientcode
                    iOMNYSYS += 1
                    ' Status "S" gives SELL; any other value, an empty one included, gives BUY.
                    If dr("status").ToString = "S" Then
                        nRow("Buy/Sell") = "SELL"
                    Else
                        nRow("Buy/Sell") = "BUY"
                    End If



                    nRow("symbol code") = dr("SymbolSeries").ToString.Trim
                    nRow("Option Type") = "NA"
                    nRow("Strike Price") = "NA"
                    nRow("ExpiryDate") = "NA"
                    nRow("Participant code") = ""
                    nRow("Validity") = "DAY"
                    nRow("Good Till Days") = "NA"
                    nRow("Market Protection") = "0"
                    nRow("Strategy") = ""


                    ' Rows whose AZCat is not "F" get the cash fields below; "F" rows get expiry,
                    ' strike and option fields instead.
                    If Not dr("AZCat").ToString = "F" Then
                        nRow("Order Type") = "MARKET"
                        ' A numeric ScripCodeNSE puts the order in the BSE segment with ScripCode
                        ' as instrument name; any other code goes to NSE with the SERIES column.
                        If IsNumeric(dr("ScripCodeNSE")) Then
                            ' P Type is CNC for types 0 and 5 and MIS for every other type.
                            If iMaalFodoType = 0 Then
                                nRow("P Type") = "CNC"
                            ElseIf iMaalFodoType = 5 Then
                                nRow("P Type") = "CNC"
                            Else
                                nRow("P Type") = "MIS"
                            End If


                            nRow("Segment") = "BSE"
                            nRow("Validity") = "EOS"

                            nRow("InstrumentName") = dr("ScripCode").ToString.Trim
                            nRow("Price") = 0
                            nRow("LTP") = "NA"
                        Else
                            If iMaalFodoType = 0 Then
                                nRow("P Type") = "CNC"
                            ElseIf iMaalFodoType = 5 Then
                                nRow("P Type") = "CNC"
                            Else
                                nRow("P Type") = "MIS"
                            End If

                            nRow("Segment") = "NSE"
                            nRow("InstrumentName") = dr("SERIES").ToString.Trim
                            nRow("Price") = 0
                            nRow("LTP") = "NA"
                        End If
                        nRow("Disclosed Qty") = "0"
                    Else
                        nRow("Segment") = "NFO"
                        nRow("InstrumentName") = dr("InstrumentType").ToString.Trim
                        ' The first letter of InstrumentType tells futures from options, and
                        ' futures get NA for strike and option type. An empty InstrumentType makes
                        ' Substring throw, and the order is not added.
                        If dr("InstrumentType").ToString.Substring(0, 1) = "F" Then
                            nRow("Strike Price") = "NA"
                            nRow("Option Type") = "NA"
                        Else
                            nRow("Strike Price") = dr("StrikePrice")
                            nRow("Option Type") = dr("NewSeries").ToString.Trim
                        End If

                        ' The expiry is written as dd/MM/yyyy here, while NewScrip below uses
                        ' dd-MMM-yy.
                        nRow("ExpiryDate") = Format(dr("Expiry"), "dd/MM/yyyy")
                        nRow("Price") = dr("LastRate")
                        nRow("LTP") = "NA"
                        nRow("P Type") = "MIS"

                        nRow("Order Type") = "MARKET"


                        nRow("Disclosed Qty") = "NA"

                    End If
                    ' NewScrip is the scrip key: code~F:expiry when NewSeries is empty, otherwise
                    ' code~O:expiry:series:strike, with the expiry as dd-MMM-yy.
                    If dr("Newseries").ToString = "" Then
                        nRow("NewScrip") = dr("ScripCodeNSE").ToString & "~F:" & Format(dr("Expiry"), "dd-MMM-yy")
                    Else
                        nRow("NewScrip") = dr("ScripCodeNSE").ToString & "~O:" & Format(dr("Expiry"), "dd-MMM-yy") & ":" & dr("NewSeries").ToString & ":" & dr("StrikePrice").ToString.Trim
                    End If
                    ' The quantity is written without sign; the side was already set from the
                    ' status.
                    nRow("QTY") = Math.Abs(iQty)
                    If iMaalFodoType = 2 Then
                        nRow("Order Type") = "MARKET"
                    Else

                    End If

                    nRow("Pro/Cli") = "CLI"
                    nRow("Requirement") = ReqAmt
                    nRow("Identifier") = dr("Identifier")

                    newDt.Rows.Add(nRow)

                Else
                    If oCustomerType = eCustomerType.Online Then
                        Dim sDPFlag As String

                        nRow("ClientCode") = sClientcode.Trim
                        ' The delivery flag depends on the client and on whether the row is a
                        ' derivative, as worked out in getdelflag.
                        sDPFlag = getdelflag(sClientcode.Trim, dr("AZCat").ToString)
                        If Not dr("AZCat").ToString = "F" Then

                            ' A numeric ScripCodeNSE marks a BSE cash scrip, ordered at LastRate
                            ' with OD terms; other cash scrips go to NSE at price 0 with market
                            ' flag 1.
                            If IsNumeric(dr("ScripCodeNSE")) Then
                                nRow("Exchange") = "BSE"
                                nRow("Scrip") = dr("SymbolSeries").ToString.Trim
                                nRow("Price_Value") = dr("LastRate")
                                nRow("Market") = 0
                                nRow("DeliveryTerms") = "OD"
                            Else
                                nRow("Exchange") = "NSE"
                                nRow("Scrip") = dr("ScripCodeNSE").ToString.Trim & "EQ"
                                ' This second assignment is the one that stays, so the Scrip is
                                ' the NSE code followed by the row's own Series.
                                nRow("Scrip") = dr("ScripCodeNSE").ToString.Trim & dr("Series").ToString.Trim
                                nRow("Price_Value") = 0
                                nRow("Market") = 1
                                nRow("DeliveryTerms") = "D"
                            End If

                            nRow("TradingAccount") = "Delivery"

                            nRow("ProductType") = "CASH"
                            nRow("DeliveryFlag") = sDPFlag
                        Else
                            nRow("Exchange") = "FONSE"
                            ' Derivatives use the NewScrip key as scrip, with product type FUTURE
                            ' when NewSeries is empty and OPTION otherwise.
                            If dr("Newseries").ToString = "" Then
                                nRow("Scrip") = dr("ScripCodeNSE").ToString & "~F:" & Format(dr("Expiry"), "dd-MMM-yy")
                                nRow("ProductType") = "FUTURE"
                            Else
                                nRow("Scrip") = dr("ScripCodeNSE").ToString & "~O:" & Format(dr("Expiry"), "dd-MMM-yy") & ":" & dr("NewSeries").ToString & ":" & dr("StrikePrice").ToString.Trim
                                nRow("ProductType") = "OPTION"
                            End If
                            nRow("Price_Value") = dr("LastRate")
                            nRow("TradingAccount") = "Margin"
                            nRow("Market") = 0
                            nRow("DeliveryFlag") = sDPFlag
                            nRow("DeliveryTerms") = "D"

                        End If
                        ' The raw status value is written as the side, while the other layouts
                        ' translate it.
                        nRow("BuySellIndicator") = dr("Status").ToString.Trim

                        nRow("Quantity") = Math.Abs(iQty)
                        nRow("TriggerPrice") = ""
                        nRow("OrderType") = "NORMAL"
                        nRow("OrderTerms") = "DAY"
                        nRow("OrderPlacedBy") = sOrderPlacedBy
                        nRow("DisclosedQuantity") = 0
                        nRow("AMOBulkIndicator") = ""

                        ' Requirement holds the client's full shortfall on every order, not the
                        ' part that this order covers.
                        nRow("Requirement") = ReqAmt
                        nRow("Identifier") = dr("Identifier")
                        newDt.Rows.Add(nRow)
                    ElseIf oCustomerType = eCustomerType.NEAT Then
                        nRow("acNo") = sClientcode

                        ' The same counter as the Offline and Third branch, so reference numbers
                        ' run on across layouts.
                        iRefNo += 1
                        nRow("Reference Number") = iRefNo
                        nRow("BOOK Type") = 1
                        ' The side is 1 for a sell and 0 for anything else.
                        If dr("status").ToString = "S" Then
                            nRow("Buy/Sell") = 1
                        Else
                            nRow("Buy/Sell") = 0
                        End If
                        nRow("symbol") = dr("SymbolSeries").ToString.Trim

                        If Not dr("AZCAT").ToString = "F" Then
                            ' Instructions is 5 for numeric scrip codes and 0 for the rest;
                            ' series, participant and price are filled the same way in both cases.
                            If IsNumeric(dr("ScripCodeNSE")) Then
                                nRow("Series") = dr("NewSeries")
                                nRow("Instructions") = 5
                                nRow("Participant") = dr("Participant")
                                nRow("Price") = dr("LastRate")
                            Else
                                nRow("Series") = dr("NewSeries")
                                nRow("Instructions") = 0
                                nRow("Participant") = dr("Participant")
                                nRow("Price") = dr("LastRate")
                            End If
                            nRow("GTDate") = ""

                        Else
                            nRow("Instructions") = 0
                            nRow("GTDate") = ""

                            nRow("Price") = dr("LastRate")
                            nRow("Participant") = dr("Participant")

                        End If
                        If dr("Newseries").ToString = "" Then
                            nRow("NewScrip") = dr("ScripCodeNSE").ToString & "~F:" & Format(dr("Expiry"), "dd-MMM-yy")
                        Else
                            nRow("NewScrip") = dr("ScripCodeNSE").ToString & "~O:" & Format(dr("Expiry"), "dd-MMM-yy") & ":" & dr("NewSeries").ToString & ":" & dr("StrikePrice").ToString.Trim
                        End If

                        nRow("MF Qty") = ""
                        nRow("Trg Price") = ""
                        nRow("QTY") = Math.Abs(iQty)
                        nRow("DQ") = 0
                        nRow("PRO/CLI/WHS") = 2
                        nRow("ACNO") = sClientcode.ToString.Trim

                        nRow("Remarks") = ""
                        nRow("Order Number") = ""

                        nRow("Requirement") = ReqAmt
                        nRow("Identifier") = dr("Identifier")

                        newDt.Rows.Add(nRow)
                    ElseIf oCustomerType = eCustomerType.BSE Then
                        ' Status goes in unchanged, and the price is written as a string of eight
                        ' zeros.
                        nRow("Buy/Sell") = dr("status").ToString
                        nRow("QTY") = Math.Abs(iQty)
                        ' DQ starts equal to QTY; UpdateRecord keeps the two equal when an order
                        ' is trimmed.
                        nRow("DQ") = Math.Abs(iQty)
                        nRow("ScripCode") = dr("ScripCode").ToString.Trim
                        nRow("Price") = "00000000"
                        nRow("ClientCode") = sClientcode.ToString.Trim
                        nRow("REFL") = "EOSESS"
                        nRow("Inst") = "CLIENT"
                        nRow("Order Type") = "G"
                        nRow("NewScrip") = dr("ScripCode")
                        nRow("Requirement") = ReqAmt
                        nRow("Identifier") = dr("Identifier")
                        newDt.Rows.Add(nRow)
                    Else


                        ' Every customer type without its own branch, Offline and Third included,
                        ' gets this layout.
                        nRow("Client_ID") = sClientcode

                        iRefNo += 1
                        nRow("Reference Number") = iRefNo
                        nRow("BOOK Type") = 1


                        If dr("status").ToString = "S" Then
                            nRow("Buy/Sell") = 1
                        Else
                            nRow("Buy/Sell") = 0
                        End If
                        nRow("symbol code") = dr("SymbolSeries").ToString.Trim

                        If Not dr("AZCAT").ToString = "F" Then
                            ' Numeric scrip codes get segment 4, instruction 5 and an empty
                            ' participant; other cash codes get segment 1 and instruction 0;
                            ' derivatives below get segment 2.
                            If IsNumeric(dr("ScripCodeNSE")) Then
                                nRow("ScripCode") = dr("ScripCode").ToString.Trim
                                nRow("Series") = dr("NewSeries")
                                nRow("ExchangeSegmentID") = 4
                                nRow("Instructions") = 5
                                nRow("Participant") = ""
                                nRow("Price") = 0
                            Else
                                nRow("ScripCode") = ""
                                nRow("Series") = dr("NewSeries")
                                nRow("ExchangeSegmentID") = 1
                                nRow("Instructions") = 0
                                nRow("Participant") = "12838"
                                nRow("Price") = 0
                            End If
                            nRow("InstrumentType") = ""
                            nRow("ExpiryDate") = ""
                            nRow("StikePrice") = ""
                            nRow("OptionType") = ""
                            nRow("GTDate") = ""
                            nRow("MktProtect%") = 0
                            nRow("OpenClose") = ""
                            nRow("CoverUncover") = ""
                            nRow("Product Type") = 1
                        Else
                            nRow("ExchangeSegmentID") = 2
                            nRow("InstrumentType") = dr("InstrumentType").ToString.Trim

                            nRow("ExpiryDate") = Format(dr("Expiry"), "dd-MMM-yy")

                            ' Futures are written with strike -0.01 and option type XX, options
                            ' with their own strike and series; an empty InstrumentType throws
                            ' here as in the OMNYSYS branch.
                            If dr("InstrumentType").ToString.Substring(0, 1) = "F" Then
                                nRow("StikePrice") = -0.01
                                nRow("OptionType") = "XX"
                            Else
                                nRow("StikePrice") = dr("StrikePrice")
                                nRow("OptionType") = dr("NewSeries").ToString.Trim
                            End If

                            nRow("Instructions") = 0
                            ' GTDate is today's date as dd-MMM-yy for derivatives and empty for
                            ' cash rows.
                            nRow("GTDate") = Now.ToString("dd-MMM-yy")

                            nRow("Price") = dr("LastRate")
                            nRow("MktProtect%") = ""
                            nRow("Participant") = "12838"

                            nRow("OpenClose") = "O"
                            nRow("CoverUncover") = "U"
                            nRow("Product Type") = ""
                        End If
                        If dr("Newseries").ToString = "" Then
                            nRow("NewScrip") = dr("ScripCodeNSE").ToString & "~F:" & Format(dr("Expiry"), "dd-MMM-yy")
                        Else
                            nRow("NewScrip") = dr("ScripCodeNSE").ToString & "~O:" & Format(dr("Expiry"), "dd-MMM-yy") & ":" & dr("NewSeries").ToString & ":" & dr("StrikePrice").ToString.Trim
                        End If

                        nRow("Special Terms") = 0

                        nRow("MF Qty") = 0
                        nRow("Trg Price") = 0
                        nRow("QTY") = Math.Abs(iQty)
                        nRow("DQ") = 0
                        nRow("PRO/CLI/WHS") = 2
                        nRow("CLIENT_ID") = sClientcode.ToString.Trim

                        nRow("Remarks") = ""
                        nRow("Order Number") = ""
                        nRow("Error Code") = ""
                        nRow("MktPriceVar%") = 0
                        nRow("Requirement") = ReqAmt
                        nRow("Identifier") = dr("Identifier")
                        newDt.Rows.Add(nRow)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Product code from the position type: empty for rows whose AZCat is "F", "0" for T30 and "1"
    ''' for every other type. Returns "0" after a logged exception.
    ''' </summary>
    Private Function GetProductType(ByVal iMaalFodoType As Integer, ByVal AZCat As String) As String
        Try
            If AZCat = "F" Then Return ""
            If iMaalFodoType = eMaalPhodoType.T30 Then
                Return "0"
            Else
                Return "1"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return "0"
        End Try
    End Function
    ''' <summary>
    ''' Adds iQty, negative when trimming, to the quantity of the order built from position row dr,
    ''' found by its Identifier; QTY "150" plus -100 becomes 50. Returns True only when exactly one
    ''' order matches. No match, several matches, a customer type with no branch or a logged
    ''' exception all let the function end without Return, which yields False.
    ''' </summary>
    Private Function UpdateRecord(ByRef newDt As DataTable, ByVal dr As DataRow, ByVal iQty As Int32, ByVal oCustomerType As eCustomerType, ByVal isOMNYSYS As Boolean) As Boolean

        Try

            If isOMNYSYS Then

                Try
                    ' Here the number is compared unquoted; the Online branch quotes it, and in
                    ' both the row's number is the key.
                    Dim sSelect As String = "Identifier=" & dr("identifier").ToString
                    Dim drKeys As DataRow() = newDt.Select(sSelect)
                    If drKeys.Length = 1 Then
                        drKeys(0)("QTY") = CInt(drKeys(0)("QTY")) + iQty
                        ' AcceptChanges commits the edit; RemoveRecords later drops the order if
                        ' its quantity is now 0.
                        newDt.AcceptChanges()
                        Return True
                    Else

                    End If
                Catch Exp As Exception
                    ErrorLog(Exp)
                End Try
            ElseIf oCustomerType = eCustomerType.Online Then
                Try
                    Dim sSelect As String = "Identifier='" & dr("identifier").ToString & "'"
                    Dim drKeys As DataRow() = newDt.Select(sSelect)
                    If drKeys.Length = 1 Then
                        ' The Online layout names its quantity column Quantity rather than QTY.
                        drKeys(0)("Quantity") = CInt(drKeys(0)("Quantity")) + iQty
                        newDt.AcceptChanges()
                        Return True
                    Else

                    End If
                Catch Exp As Exception
                    ErrorLog(Exp)
                End Try
            ElseIf oCustomerType = eCustomerType.Offline Or oCustomerType = eCustomerType.Third Or oCustomerType = eCustomerType.None Then
                Dim sSelect As String = "Identifier=" & dr("identifier").ToString
                Dim drKeys As DataRow() = newDt.Select(sSelect)
                If drKeys.Length = 1 Then
                    drKeys(0)("QTY") = CInt(drKeys(0)("QTY")) + iQty
                    newDt.AcceptChanges()
                    Return True
                Else

                End If
            ElseIf oCustomerType = eCustomerType.NEAT Then
                Dim sSelect As String = "Identifier=" & dr("identifier").ToString
                Dim drKeys As DataRow() = newDt.Select(sSelect)
                If drKeys.Length = 1 Then
                    drKeys(0)("QTY") = CInt(drKeys(0)("QTY")) + iQty
                    newDt.AcceptChanges()
                    Return True
                End If
            ElseIf oCustomerType = eCustomerType.BSE Then
                Dim sSelect As String = "Identifier=" & dr("identifier").ToString
                Dim drKeys As DataRow() = newDt.Select(sSelect)
                If drKeys.Length = 1 Then
                    drKeys(0)("QTY") = CInt(drKeys(0)("QTY")) + iQty
                    ' After the addition DQ is set to the new QTY.
                    drKeys(0)("DQ") = CInt(drKeys(0)("QTY"))
                    newDt.AcceptChanges()
                    Return True
                End If
            End If

        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Drops every row whose quantity is 0. Online tables use Quantity; any table without that
    ''' column is read through Qty, which finds QTY because names are matched without regard to
    ''' case. Rows are removed from the end backwards so each removal leaves the rows still to be
    ''' checked in place.
    ''' </summary>
    Private Sub RemoveRecords(ByRef dt As DataTable)
        Try
            Dim sColName As String = "Quantity"
            If dt.Columns.IndexOf(sColName) = -1 Then
                sColName = "Qty"
            End If
            For sTrav As Int32 = dt.Rows.Count - 1 To 0 Step -1
                If CInt(dt.Rows(sTrav)(sColName)) = 0 Then dt.Rows.RemoveAt(sTrav)
            Next
            dt.AcceptChanges()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stages the requested clients in MaalFodoCl and reads back the ones Proc_GetClients4MaalFodo
    ''' keeps (the staged ones in debit), and CreateMaalPhodo writes their square-off files under the login's name. When
    ''' none remain, an error message goes to socket iSocketID with MsgCd.
    ''' </summary>
    Public Function GetMaalPhodo4ReqClients(ByVal oalMaalPhodoClients As ArrayList, Optional ByVal iSocketID As Int32 = -1, Optional ByVal sOrderPlacedby As String = "", Optional ByVal iMaalFodoType As Integer = eMaalPhodoType.Normal, Optional ByVal MsgCd As xHawkEyeStructures.mdlStructures.MessageCodes = xHawkEyeStructures.mdlStructures.MessageCodes.MaalFodoReq) As Boolean
        Try
            Dim sSQL As String
            Dim sClntLst As String
            Dim odb As ClassLibrary.clsADO
            Dim dtMaalFodo As DataTable
            ' 1>2 is never true, so this returns no rows, only the column schema used to build the
            ' rows for the bulk copy.
            sSQL = "SELECT ClientCode,NetMargin FROM MaalFodoCl With(NoLock) WHERE 1>2 "


            odb = New ClassLibrary.clsADO

            ' Emptying the staging table first leaves only this request's clients for
            ' Proc_GetClients4MaalFodo to read.
            odb.ExecuteNonQuery("Truncate Table MaalFodoCl", g_sConnStr)
            dtMaalFodo = odb.GetDataTable(sSQL, g_sConnStr)

            sClntLst = ""
            For Trav As Integer = 0 To oalMaalPhodoClients.Count - 1
                Dim xMaalFodoReq As New xHawkEyeStructures.mdlStructures.MaalFodoRequest
                xMaalFodoReq = oalMaalPhodoClients(Trav)
                For iCnt As Integer = 0 To xMaalFodoReq.MaalFodoReqDet.GetUpperBound(0)
                    ' Entries without a client code, such as the empty last slot that the request
                    ' builders leave, are not staged.
                    If xMaalFodoReq.MaalFodoReqDet(iCnt).ClientCode <> "" Then
                        Dim drMaalFodo As DataRow

                        drMaalFodo = dtMaalFodo.NewRow

                        drMaalFodo("ClientCode") = xMaalFodoReq.MaalFodoReqDet(iCnt).ClientCode.Trim
                        ' The NetMargin column takes LedgBal as it arrives, without scaling.
                        drMaalFodo("NetMargin") = xMaalFodoReq.MaalFodoReqDet(iCnt).LedgBal
                        dtMaalFodo.Rows.Add(drMaalFodo)
                    End If
                Next
            Next
            dtMaalFodo.AcceptChanges()

            odb.BulkCopy(dtMaalFodo, "MaalFodoCl", g_sConnStr, 300, 500)

            odb.BuildNewSQLCommand("Proc_GetClients4MaalFodo")
            dtMaalFodo = odb.GetDataTableFromSP(g_sConnStr)

            If Not IsNothing(dtMaalFodo) AndAlso dtMaalFodo.Rows.Count >= 1 Then
                Dim xMaalFodoRequest As New xHawkEyeStructures.mdlStructures.MaalFodoRequest
                ReDim xMaalFodoRequest.MaalFodoReqDet(dtMaalFodo.Rows.Count)
                For Trav As Int32 = 0 To dtMaalFodo.Rows.Count - 1
                    xMaalFodoRequest.MaalFodoReqDet(Trav).ClientCode = dtMaalFodo.Rows(Trav)("ClientCode")
                    ' Rounded to a whole number and scaled by 100 to match the division by -100 in
                    ' CreateMaalPhodo.
                    xMaalFodoRequest.MaalFodoReqDet(Trav).LedgBal = CLng(dtMaalFodo.Rows(Trav)("NetMargin")) * 100
                Next

                Dim oalMaalfodo As New ArrayList
                oalMaalfodo.Add(xMaalFodoRequest)

                Dim sRequesteBy As String


                ' GetLoginId for the socket, trimmed, becomes sOrderPlacedBy for CreateMaalPhodo
                ' and ends up in the OrderPlacedBy column of Online orders.
                sRequesteBy = GetLoginId(iSocketID).Trim
                Return CreateMaalPhodo(oalMaalfodo, sRequesteBy, iMaalFodoType)
            Else
                ' After the message the function reaches its end and returns False, as it also
                ' does after a logged exception.
                SendErrorMsg(iSocketID, "No Client for Creating Maalfodo after excluding exceptional Clients", MsgCd)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps a table of orders with ClientCode, status, Qty and ReqAmt columns into the OMNYSYS
    ''' layout, following the field rules of AddRecord's OMNYSYS branch except that derivative
    ''' orders are LIMIT unless iMaalFodoType is 2. After an exception the rows converted so far are
    ''' returned.
    ''' </summary>
    Private Function conv2OmnySysFormat(ByVal dt As DataTable, ByVal iMaalFodoType As Integer) As DataTable
        Dim newDt As New DataTable
        CreateNewDTOMNYSYS(newDt)
        Try
            Dim dr As DataRow
            Dim nRow As DataRow
            For Trav As Int32 = 0 To dt.Rows.Count - 1
                nRow = newDt.NewRow
                dr = dt.Rows(Trav)
                ' The client is read from ClientCode and written into the CLIENT_ID column of the
                ' layout.
                nRow("Client_ID") = dt.Rows(Trav)("ClientCode")

                If dr("status").ToString = "S" Then
                    nRow("Buy/Sell") = "SELL"
                Else
                    nRow("Buy/Sell") = "BUY"
                End If

                nRow("symbol code") = dr("SymbolSeries").ToString.Trim

                nRow("Option Type") = "NA"
                nRow("Strike Price") = "NA"
                nRow("ExpiryDate") = "NA"
                nRow("Participant code") = ""
                nRow("Validity") = "DAY"
                nRow("Good Till Days") = "NA"
                nRow("Market Protection") = "0"
                nRow("Strategy") = ""


                If Not dr("AZCat").ToString = "F" Then
                    nRow("Order Type") = "MARKET"
                    If IsNumeric(dr("ScripCodeNSE")) Then
                        If iMaalFodoType = 0 Then
                            nRow("P Type") = "CNC"
                        ElseIf iMaalFodoType = 5 Then
                            nRow("P Type") = "CNC"
                        Else
                            nRow("P Type") = "MIS"
                        End If

                        nRow("Segment") = "BSE"
                        nRow("Validity") = "EOS"

                        nRow("InstrumentName") = dr("ScripCode").ToString.Trim
                        nRow("Price") = 0
                        nRow("LTP") = "NA"
                    Else
                        If iMaalFodoType = 0 Then
                            nRow("P Type") = "CNC"
                        ElseIf iMaalFodoType = 5 Then
                            nRow("P Type") = "CNC"
                        Else
                            nRow("P Type") = "MIS"
                        End If
                        nRow("Segment") = "NSE"
                        nRow("InstrumentName") = dr("SERIES").ToString.Trim
                        nRow("Price") = 0
                        nRow("LTP") = "NA"

                    End If
                    nRow("Disclosed Qty") = "0"
                Else
                    nRow("Segment") = "NFO"
                    nRow("InstrumentName") = dr("InstrumentType").ToString.Trim
                    If dr("InstrumentType").ToString.Substring(0, 1) = "F" Then
                        nRow("Strike Price") = "NA"
                        nRow("Option Type") = "NA"
                    Else
                        nRow("Strike Price") = dr("StrikePrice")
                        nRow("Option Type") = dr("NewSeries").ToString.Trim
                    End If
                    nRow("ExpiryDate") = Format(dr("Expiry"), "dd/MM/yyyy")
                    nRow("Price") = dr("LastRate")
                    nRow("LTP") = "NA"
                    nRow("P Type") = "MIS"
                    nRow("Order Type") = "LIMIT"
                    nRow("Disclosed Qty") = "NA"
                End If
                If dr("Newseries").ToString = "" Then
                    nRow("NewScrip") = dr("ScripCodeNSE").ToString & "~F:" & Format(dr("Expiry"), "dd-MMM-yy")
                Else
                    nRow("NewScrip") = dr("ScripCodeNSE").ToString & "~O:" & Format(dr("Expiry"), "dd-MMM-yy") & ":" & dr("NewSeries").ToString & ":" & dr("StrikePrice").ToString.Trim
                End If
                ' Quantity and requirement go through the ClassLibrary conversions and lose their
                ' sign.
                nRow("QTY") = Math.Abs(ClassLibrary.mdlCommon.Conv2Int(dr("Qty")))
                If iMaalFodoType = 2 Then
                    nRow("Order Type") = "MARKET"
                Else
                End If

                nRow("Pro/Cli") = "CLI"
                nRow("Requirement") = Math.Abs(ClassLibrary.mdlCommon.Conv2Dbl(dr("ReqAmt")))
                ' The source table must still carry an Identifier column for this line to succeed.
                nRow("Identifier") = dr("Identifier")
                newDt.Rows.Add(nRow)
            Next

            newDt.AcceptChanges()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return newDt
    End Function

    ''' <summary>
    ''' For every client with a negative ledger balance, loads the open positions for the segment in
    ''' ostElmeVexMaalPhodo, works out the square-off orders and collects them per layout. At the
    ''' end it writes the NEAT orders as csv and the BSE orders as txt, each with a log file.
    ''' Returns True unless something throws.
    ''' </summary>
    Public Function CreateMaalPhodo4Valtavo(ByVal oalMaalPhodoClients As ArrayList, ByVal ostElmeVexMaalPhodo As stElmeVexMaalPhodo) As Boolean
        Try
            Dim dtONLINE, dtOFF, dtSqOFF, dtNBng, dtElmeVexBSE, mpdetail As DataTable
            Dim iRes As Int32 : Dim dtTest As DataTable
            dtSqOFF = New DataTable
            dtOFF = New DataTable
            dtONLINE = New DataTable
            dtNBng = New DataTable
            dtElmeVexBSE = New DataTable
            For Trav As Integer = 0 To oalMaalPhodoClients.Count - 1
                Dim xMaalFodoReq As New xHawkEyeStructures.mdlStructures.MaalFodoRequest
                xMaalFodoReq = oalMaalPhodoClients(Trav)
                If Not IsNothing(g_ofrmCreateMaalFodoFile) Then
                    ' The progress bar runs from 0 to the upper bound of the entries, which counts
                    ' the empty last slot too.
                    g_ofrmCreateMaalFodoFile.pgb.Maximum = xMaalFodoReq.MaalFodoReqDet.GetUpperBound(0)
                    g_ofrmCreateMaalFodoFile.pgb.Value = 0
                    g_ofrmCreateMaalFodoFile.pgb.Minimum = 0
                End If
                For iCnt As Integer = 0 To xMaalFodoReq.MaalFodoReqDet.GetUpperBound(0)
                    If Not IsNothing(g_ofrmCreateMaalFodoFile) Then
                        g_ofrmCreateMaalFodoFile.pgb.Value = iCnt
                        g_ofrmCreateMaalFodoFile.pgb.Refresh()
                    End If
                    ' m_ClientCode is tested for Nothing before ClientCode is compared, and a
                    ' balance of exactly zero counts as not in debit.
                    If Not IsNothing(xMaalFodoReq.MaalFodoReqDet(iCnt).m_ClientCode) AndAlso Not xMaalFodoReq.MaalFodoReqDet(iCnt).ClientCode = "" AndAlso xMaalFodoReq.MaalFodoReqDet(iCnt).ClientCode IsNot String.Empty AndAlso Not xMaalFodoReq.MaalFodoReqDet(iCnt).LedgBal >= 0 Then


                        Dim sCustType As eCustomerType

                        ' 4 and 6 select the Valtavo NEAT and BSE position procedures in
                        ' GetClientPosition4MaalPhodo.
                        Dim iProdType As Int32 = 4

                        ' The segment doubles as the customer type, so AddRecord writes the NEAT
                        ' or BSE layout and getMaalPhodoDetails fills the matching table.
                        sCustType = ostElmeVexMaalPhodo.Segment

                        If ostElmeVexMaalPhodo.Segment = eCustomerType.BSE Then
                            iProdType = 6
                        End If
                        dtTest = GetClientPosition4MaalPhodo(xMaalFodoReq.MaalFodoReqDet(iCnt).ClientCode, iProdType)

                        If dtTest.Rows.Count > 0 Then
                            ' LedgBal is negated without scaling, so -2500 asks for 2500 of
                            ' square-offs; the segment value also goes in as iMaalFodoType.
                            dtTest = getMaalPhodoDetails(dtTest, CDbl(xMaalFodoReq.MaalFodoReqDet(iCnt).LedgBal * -1), xMaalFodoReq.MaalFodoReqDet(iCnt).ClientCode, sCustType, "", ostElmeVexMaalPhodo.Segment)
                            ' A client whose positions produce no orders is written to
                            ' exception.txt in the startup folder.
                            If Not IsNothing(dtTest) AndAlso dtTest.Rows.Count = 0 Then
                                Dim objWriter As New clsFileIO
                                With objWriter
                                    .WriteToFile(Application.StartupPath & "\" & "exception.txt", xMaalFodoReq.MaalFodoReqDet(iCnt).ClientCode & "," & vbCrLf, False)
                                End With
                            End If

                            ' Merge adds any column the target lacks, so the first merge also
                            ' gives the empty collecting table its schema.
                            If Not IsNothing(dtTest) Then
                                If sCustType = eCustomerType.Online Then
                                    dtONLINE.Merge(dtTest)
                                ElseIf sCustType = eCustomerType.Offline Then
                                    dtOFF.Merge(dtTest)
                                ElseIf sCustType = eCustomerType.NEAT Then
                                    dtNBng.Merge(dtTest)
                                ElseIf sCustType = eCustomerType.BSE Then
                                    dtElmeVexBSE.Merge(dtTest)
                                End If
                            Else

                            End If
                        Else
                            ' Debug.Print writes only in debug builds; a client without positions
                            ' is otherwise passed over without a trace.
                            Debug.Print("error")
                        End If
                    End If

                Next
            Next

            If Not IsNothing(dtNBng) AndAlso dtNBng.Rows.Count >= 1 Then
                CreateMaalphodoFile("ElmevexNEAT", dtNBng, "csv")
                CreateMaalphodoLogFile("ElmevexNEAT", dtNBng)
            End If
            If Not IsNothing(dtElmeVexBSE) AndAlso dtElmeVexBSE.Rows.Count >= 1 Then
                CreateMaalphodoFile("ElmevexBSE", dtElmeVexBSE, "txt")
                CreateMaalphodoLogFile("ElmevexBSE", dtElmeVexBSE)
            End If

            ' True only means that no exception reached this handler; clients that produced no
            ' orders are simply left out of the files.
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' For every client with a negative ledger balance (scaled by 100 by the intraday, five-day and request paths), loads
    ''' the open positions for iMaalFodoType, works out the square-off orders in the layout of the client's customer type
    ''' and collects them per layout. At the end it writes the Online, Offline and Third orders, and the OMNYSYS ones for
    ''' ClientType UNI, each with a log file. Returns True unless something throws.
    ''' </summary>
    Public Function CreateMaalPhodo(ByVal oalMaalPhodoClients As ArrayList, ByVal sOrderPlacedBy As String, ByVal iMaalFodoType As Integer) As Boolean
        Try
            Dim dtONLINE, dtOFF, dtTHIRD, dtOMNYSYS As DataTable
            Dim dtTest As DataTable : Dim dsMaalPhodo As DataSet
            dtONLINE = New DataTable
            dtOFF = New DataTable
            dtTHIRD = New DataTable
            dtOMNYSYS = New DataTable
            For Trav As Integer = 0 To oalMaalPhodoClients.Count - 1
                Dim xMaalFodoReq As New xHawkEyeStructures.mdlStructures.MaalFodoRequest
                xMaalFodoReq = oalMaalPhodoClients(Trav)
                If Not IsNothing(g_ofrmCreateMaalFodoFile) Then
                    g_ofrmCreateMaalFodoFile.pgb.Maximum = xMaalFodoReq.MaalFodoReqDet.GetUpperBound(0)
                    g_ofrmCreateMaalFodoFile.pgb.Value = 0
                    g_ofrmCreateMaalFodoFile.pgb.Minimum = 0
                End If
                For iCnt As Integer = 0 To xMaalFodoReq.MaalFodoReqDet.GetUpperBound(0)
                    If Not IsNothing(g_ofrmCreateMaalFodoFile) Then
                        g_ofrmCreateMaalFodoFile.pgb.Value = iCnt
                        g_ofrmCreateMaalFodoFile.pgb.Refresh()
                    End If
                    If Not IsNothing(xMaalFodoReq.MaalFodoReqDet(iCnt).m_ClientCode) AndAlso Not xMaalFodoReq.MaalFodoReqDet(iCnt).ClientCode = "" AndAlso Not xMaalFodoReq.MaalFodoReqDet(iCnt).LedgBal >= 0 Then
                        Dim sCustType As eCustomerType
                        ' Each client's layout comes from its ProductCode in CustomerMaster.
                        sCustType = getCustomerType(xMaalFodoReq.MaalFodoReqDet(iCnt).ClientCode)
                        dtTest = GetClientPosition4MaalPhodo(xMaalFodoReq.MaalFodoReqDet(iCnt).ClientCode, iMaalFodoType)

                        If Not IsNothing(dtTest) AndAlso dtTest.Rows.Count > 0 Then
                            ' The shortfall is the negated balance with the scaling by 100 undone.
                            dsMaalPhodo = getMaalPhodoDetailsNew(dtTest, CDbl(xMaalFodoReq.MaalFodoReqDet(iCnt).LedgBal / -100), xMaalFodoReq.MaalFodoReqDet(iCnt).ClientCode, sCustType, sOrderPlacedBy, iMaalFodoType)
                            ' Clients of NEAT, BSE or unnamed types contribute no layout orders
                            ' here, only OMNYSYS ones when table 1 exists.
                            If dsMaalPhodo.Tables.Count >= 1 Then
                                If sCustType = eCustomerType.Online Then
                                    dtONLINE.Merge(dsMaalPhodo.Tables(0))
                                ElseIf sCustType = eCustomerType.Offline Then
                                    dtOFF.Merge(dsMaalPhodo.Tables(0))
                                ElseIf sCustType = eCustomerType.Third Then
                                    dtTHIRD.Merge(dsMaalPhodo.Tables(0))
                                End If
                            End If
                            ' Table 1 exists only for ClientType UNI and carries the OMNYSYS copy
                            ' of the orders.
                            If dsMaalPhodo.Tables.Count >= 2 Then
                                dtOMNYSYS.Merge(dsMaalPhodo.Tables(1))
                            End If
                        End If
                    End If
                Next
            Next

            If dtONLINE.Rows.Count >= 1 Then
                CreateMaalphodoFile("Online", dtONLINE, "csv")
                CreateMaalphodoLogFile("Online", dtONLINE)
            End If
            If dtOFF.Rows.Count >= 1 Then
                CreateMaalphodoFile("Offline", dtOFF, "csv")
                CreateMaalphodoLogFile("Offline", dtOFF)
            End If
            If dtTHIRD.Rows.Count >= 1 Then
                CreateMaalphodoFile("Third", dtTHIRD, "csv")
                CreateMaalphodoLogFile("Third", dtTHIRD)
            End If
            If dtOMNYSYS.Rows.Count >= 1 Then
                ' The OMNYSYS file goes through CreateMaalphodoFileold, which writes to the folder
                ' configured in FileImport and also removes NewScrip.
                CreateMaalphodoFileold("OMNYSYS", dtOMNYSYS, "csv")
                CreateMaalphodoLogFile("OMNYSYS", dtOMNYSYS)
            End If

            Return True
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes a copy of dtnew, without its Identifier and NewScrip columns, to the folder in the
    ''' first FileImport row for MaalPhodo, or to the startup folder when there is none. The name is
    ''' folder, sFileType, yyyyMMdd and extension joined directly, so a stored folder must end with
    ''' a path separator; csv goes through GenerateCSV and anything else through GeneratePipeSep,
    ''' with bCreateHdr passed as both flags.
    ''' </summary>
    Private Sub CreateMaalphodoFileold(ByVal sFileType As String, ByVal dtnew As DataTable, Optional ByVal sFileExt As String = "csv", Optional ByVal bCreateHdr As Boolean = False)
        Try


            Dim odb As New ClassLibrary.clsADO
            Dim objFileWriter As New ClassLibrary.clsFileIO
            Dim sFileName, sData As String
            Dim dt, dtFileOut As DataTable
            sData = String.Empty

            ' Working on a copy leaves the caller's table unchanged for CreateMaalphodoLogFile.
            dt = dtnew.Copy

            Dim sSql As String
            sSql = "SELECT FileName FROM FileImport WITH(NOLOCK) WHERE TableName='MaalPhodo'"

            dtFileOut = odb.GetDataTable(sSql, g_sConnStr)

            sFileName = Application.StartupPath & "\" ' if file location not found, save file in Current directory

            If Not IsNothing(dtFileOut) Then
                If dtFileOut.Rows.Count >= 1 Then
                    sFileName = dtFileOut.Rows(0)("FileName").ToString
                End If
            End If

            dt.Columns.Remove("Identifier")

            If dt.Columns.IndexOf("NewScrip") <> -1 Then
                dt.Columns.Remove("NewScrip")
            End If


            dt.AcceptChanges()

            ' CreateDirectory also creates any missing parent folders.
            If Not Directory.Exists(sFileName) Then
                Directory.CreateDirectory(sFileName)
            End If

            ' For example "OMNYSYS", the eight date digits and ".csv".
            sFileName = sFileName & sFileType & CStr(Now.ToString("yyyyMMdd")) & "." & sFileExt
            If sFileExt = "csv" Then
                sData &= mdlFileGen.GenerateCSV(dt, bCreateHdr, bCreateHdr)
            Else
                sData &= mdlFileGen.GeneratePipeSep(dt, bCreateHdr, bCreateHdr)
            End If

            objFileWriter.WriteToFile(sFileName, sData, True)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes dt to the Maalphodo folder under the startup path as layout name + yyyyMMdd +
    ''' extension; for example "ElmevexNEAT", the 8-digit date and ".csv". A csv extension goes
    ''' through GenerateCSV, anything else through GeneratePipeSep.
    ''' </summary>
    Private Sub CreateMaalphodoFile(ByVal sFileType As String, ByVal dt As DataTable, Optional ByVal sFileExt As String = "csv", Optional ByVal bCreateHdr As Boolean = False)
        Try

            Dim odb As New ClassLibrary.clsADO
            Dim objFileWriter As New ClassLibrary.clsFileIO
            Dim sFileName, sData As String
            Dim dtFileOut As DataTable
            sData = String.Empty

            Dim sSql As String
            sSql = "SELECT FileName FROM FileImport WITH(NOLOCK) WHERE TableName='MaalPhodo'"

            dtFileOut = odb.GetDataTable(sSql, g_sConnStr)
            sFileName = System.Windows.Forms.Application.StartupPath & "\Maalphodo\"

            If Not IsNothing(dtFileOut) Then
                If dtFileOut.Rows.Count >= 1 Then
                    dtFileOut.Rows(0)("FileName").ToString()
                End If
            End If

            ' Removing Identifier from dt itself also affects the table the caller passes next to
            ' CreateMaalphodoLogFile.
            If dt.Columns.IndexOf("Identifier") <> -1 Then
                dt.Columns.Remove("Identifier")
                dt.AcceptChanges()
            End If

            If Not Directory.Exists(sFileName) Then
                Directory.CreateDirectory(sFileName)
            End If

            sFileName = sFileName & sFileType & CStr(Now.ToString("yyyyMMdd")) & "." & sFileExt
            If sFileExt = "csv" Then
                sData &= mdlFileGen.GenerateCSV(dt, bCreateHdr, False)
            Else
                sData &= mdlFileGen.GeneratePipeSep(dt, bCreateHdr, False)
            End If

            objFileWriter.WriteToFile(sFileName, sData, True)
        Catch ex As Exception
            ' Errors are shown in a modal message box as well as logged.
            MsgBox(ex.ToString)
            ErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Builds the log file name, sFileType, yyyyMMdd and "Log.csv" in the folder from the first
    ''' FileImport row for MaalPhodo, and hands the table to a clsMaalfodoLog whose CreateFile runs
    ''' on a thread-pool thread. This method therefore returns before the log is written, and errors
    ''' raised there are not caught by its Try.
    ''' </summary>
    Private Sub CreateMaalphodoLogFile(ByVal sFileType As String, ByVal dt As DataTable)

        Try
            Dim odb As New ClassLibrary.clsADO
            Dim dtFileOut As DataTable
            Dim sSql As String
            Dim sFileName As String
            sSql = "Select FileName FROM FileImport WITH(NOLOCK) WHERE TableName='MaalPhodo'"

            dtFileOut = odb.GetDataTable(sSql, g_sConnStr)

            If Not IsNothing(dtFileOut) Then
                If dtFileOut.Rows.Count >= 1 Then

                End If
            End If
            sFileName = dtFileOut.Rows(0)("FileName").ToString

            If dt.Columns.IndexOf("Identifier") <> -1 Then
                dt.Columns.Remove("Identifier")
                dt.AcceptChanges()
            End If

            If Not Directory.Exists(sFileName) Then
                Directory.CreateDirectory(sFileName)
            End If

            Dim sFileFullName As String = sFileName & sFileType & CStr(Now.ToString("yyyyMMdd")) & "Log" & ".csv"
            Dim obj As clsMaalfodoLog = New clsMaalfodoLog
            With obj
                .FileType = sFileType
                .dtFile = dt
                .FileName = sFileFullName
                System.Threading.ThreadPool.QueueUserWorkItem(AddressOf obj.CreateFile)
            End With

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Delivery flag for Online orders: MAR for rows whose AZCat is "F"; for other rows DPF when
    ''' the client appears in DebitClientInGsove or TradeNotConfirmed, otherwise BEN. Returns
    ''' Nothing after a logged exception.
    ''' </summary>
    Public Function getdelflag(ByVal sCode As String, ByVal SAZcat As String) As String
        Try
            Dim odb As New ClassLibrary.clsADO
            Dim sDPFlag, sSQL As String
            Dim dt As DataTable


            If Not SAZcat = "F" Then


                ' UNION ALL keeps duplicate rows, which does not matter because only whether any
                ' row came back is tested.
                sSQL = "Select code  FROM DebitClientInGsove  WITH(NOLOCK)  WHERE code='" & Replace(sCode, "'", "''") & "' union all select clientid from TradeNotConfirmed with(nolock) where clientid='" & Replace(sCode, "'", "''") & "'"
                dt = odb.GetDataTable(sSQL, g_sConnStr)
                If dt.Rows.Count >= 1 Then

                    sDPFlag = "DPF"

                Else

                    sDPFlag = "BEN"
                End If
            Else
                sDPFlag = "MAR"
            End If

            Return sDPFlag

        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function
End Module
