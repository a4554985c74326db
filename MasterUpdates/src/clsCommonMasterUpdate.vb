' Loads a commodity contract master text file into a SQL Server staging table, then runs a stored
' procedure over it, reporting progress through events. Setting the seg property picks the header
' text to check, the field separator, the staging table and both stored procedure names, so
' ReadMaster assigns it before anything else. ReadMaster then does the following in order: it
' checks the first line and runs the pre procedure. Next it fills an empty DataTable shaped like
' the staging table one line at a time. Finally it bulk copies that table and runs the post
' procedure.
Imports ClassLibrary
Imports xHawkEyeStructures.Custom
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.SqlDbType


Public Class clsCommonMasterUpdate
    ''' <summary>
    ''' Every event carries the segment, its exchange and exchange type, and m_sKey, ahead of its
    ''' own data.
    ''' </summary>
    Event UpdatingMasterStarted(ByVal Seg As ExchSegment, ByVal Exch As String, ByVal ExchType As String, ByVal m_sKey As String, ByVal iApproxRecs As Long)
    Event IncrementCounter(ByVal Seg As ExchSegment, ByVal Exch As String, ByVal ExchType As String, ByVal m_sKey As String, ByVal nVal As Long)
    Event UpdatingMasterComplete(ByVal Seg As ExchSegment, ByVal Exch As String, ByVal ExchType As String, ByVal m_sKey As String)
    Event ErrorUpdatingMaster(ByVal Seg As ExchSegment, ByVal Exch As String, ByVal ExchType As String, ByVal m_sKey As String, ByVal sMsg As String)
    Event EchoMsg(ByVal Seg As ExchSegment, ByVal Exch As String, ByVal ExchType As String, ByVal m_sKey As String, ByVal sMsg As String)

    Dim m_iStartPosn As Integer = 0
    ''' <summary>
    ''' Used as the length argument of Substring, not an end index, so the header check compares the
    ''' first seven characters.
    ''' </summary>
    Dim m_iEndPosn As Integer = 7
    Dim m_sTxt2Compare As String = "3,1.0.0"
    Dim m_sSeparator As String = "|"
    Dim m_sTempTableName As String = "ScripMasterTempNseComm"
    Dim m_sPostSP As String = "Proc_scripMasterUploadNseComm"
    Dim m_sPreSP As String = "Proc_ScripMasterUploadnew_PRE"
    Dim m_sExch As String = ""


    Dim m_sExchType As String = ""

    Dim m_Seg As ExchSegment
    Dim m_sKey As String = ""

    Private Property seg() As ExchSegment
        Get
            Return m_Seg
        End Get
        Set(ByVal value As ExchSegment)
            m_Seg = value
            m_sExch = GetExch(value)
            m_sExchType = GetExchType(value)

            ' Only BSEComm and NSEComm change the settings below; any other segment keeps whatever
            ' values were set last, starting from the field initialisers.
            If m_Seg = ExchSegment.BSEComm Then
                m_iStartPosn = 0
                m_iEndPosn = 7
                m_sTxt2Compare = "3,1.0.0"
                m_sSeparator = ","
                m_sTempTableName = "ScripMasterTempBseComm"
                m_sPostSP = "Proc_scripMasterUploadBseComm"
                m_sPreSP = "Proc_ScripMasterUploadnew_PRE"
            ElseIf m_Seg = ExchSegment.NSEComm Then
                m_iStartPosn = 0
                m_iEndPosn = 7
                m_sTxt2Compare = "NEATCO|"
                m_sSeparator = "|"
                m_sTempTableName = "ScripMasterTempNseComm"
                m_sPostSP = "Proc_scripMasterUploadNseComm"
                m_sPreSP = "Proc_ScripMasterUploadnew_PRE"
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns True once a file with a matching header has been processed, even if it held no data
    ''' rows; a wrong header gives False, and a missing file or an exception falls through to the
    ''' function's default False.
    ''' </summary>
    Function ReadMaster(ByVal sFilePath As String, ByVal sConnectionString As String, ByVal iSeg As ExchSegment) As Boolean
        Try
            seg = iSeg

            Dim sArr() As String, sDetails As String, balCount As Long = 0
            If File.Exists(sFilePath) Then
                Using fin As StreamReader = File.OpenText(sFilePath)
                    sDetails = fin.ReadLine()
                    ' A first line shorter than seven characters, or an empty file where ReadLine
                    ' gives Nothing, throws here and ends in the Catch block.
                    If sDetails.Substring(m_iStartPosn, m_iEndPosn) <> m_sTxt2Compare Then
                        MsgBox("Does not appear to be contract.txt file")
                        Return False
                    Else
                        Dim oDB As New clsADO

                        oDB.BuildNewSQLCommand(m_sPreSP)
                        oDB.AddParameterToSQLCommand(SqlDbType.Int, "@Seg", seg, ParameterDirection.Input)
                        oDB.AddParameterToSQLCommand(SqlDbType.VarChar, "@TempTableName", m_sTempTableName, ParameterDirection.Input)
                        oDB.ExecuteStoredProcedure(sConnectionString)


                        ' WHERE 1=0 returns no rows but yields a DataTable with the staging
                        ' table's columns, so the rows built below match its schema.
                        Dim sSQL As String = "SELECT * " & vbCrLf & _
                                " FROM " & m_sTempTableName & " WHERE 1=0"
                        Dim oDT As DataTable = oDB.GetDataTable(sSQL, sConnectionString)
                        oDT.TableName = m_sTempTableName

                        Dim oRow As DataRow
                        sDetails = fin.ReadLine
                        RaiseEvent UpdatingMasterStarted(seg, m_sExch, m_sExchType, m_sKey, fin.BaseStream.Length)

                        ' Estimates the line count as file length over the first data line's
                        ' length, then divides by 500; Math.Max avoids dividing by zero when that
                        ' line is empty or Nothing. Example: a 1,000,000 byte file with
                        ' 200-character lines gives 1,000,000 \ 200 \ 500 + 1 = 11, so a progress
                        ' event every 11 lines.
                        Dim lOnePercent As Integer = CInt(fin.BaseStream.Length \ Math.Max(Len(sDetails), 1) \ 500 + 1)
                        While Not sDetails Is Nothing
                            balCount += 1
                            If (balCount Mod lOnePercent) = 0 Then
                                ' BaseStream.Position reflects what StreamReader has buffered, so
                                ' it moves in buffer-sized steps and can run ahead of the line
                                ' being processed.
                                RaiseEvent IncrementCounter(seg, m_sExch, m_sExchType, m_sKey, fin.BaseStream.Position)
                            End If
                            If sDetails <> "" Then

                                sArr = Split(sDetails, m_sSeparator)
                                If sArr(0).Trim <> "" Then
                                    oRow = oDT.NewRow()
                                    ' Fields map to columns by position: field i fills column i,
                                    ' extra fields are ignored, and a line with fewer fields than
                                    ' columns throws and aborts the whole load.
                                    For i As Integer = 0 To oDT.Columns.Count - 1
                                        oRow.Item(i) = sArr(i)
                                    Next
                                    oDT.Rows.Add(oRow)
                                End If
                            End If
                            sDetails = fin.ReadLine
                        End While

                        RaiseEvent IncrementCounter(seg, m_sExch, m_sExchType, m_sKey, fin.BaseStream.Position)
                        If oDT.Rows.Count > 0 Then
                            RaiseEvent EchoMsg(seg, m_sExch, m_sExchType, m_sKey, "Updating Scripmaster to database")

                            ' The post procedure runs only when at least one row was bulk copied.
                            oDB.BulkCopy(oDT, m_sTempTableName, sConnectionString, 300, 500)

                            oDB.BuildNewSQLCommand(m_sPostSP)
                            oDB.ExecuteStoredProcedure(sConnectionString)
                            oDT.Clear()
                            RaiseEvent EchoMsg(seg, m_sExch, m_sExchType, m_sKey, "Updated to database")
                        End If
                        fin.Close()
                    End If
                End Using
                RaiseEvent UpdatingMasterComplete(seg, m_sExch, m_sExchType, m_sKey)
                Return True
            Else
                RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, "NSE Commodity Master file not found")
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' Listeners get the full exception text; the function then returns False.
            RaiseEvent ErrorUpdatingMaster(seg, m_sExch, m_sExchType, m_sKey, ex.ToString)
        End Try
    End Function

End Class
