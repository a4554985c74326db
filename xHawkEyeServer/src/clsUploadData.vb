' Holds the settings for loading one data file into a database table, and runs that load. Callers
' set the path through Update, which works out the folder, the file name and a short display path.
' They set the table, filter, separator, line-skipping and procedure options through properties.
' UploadData then runs the optional pre-procedure, checks that the file exists, validates its
' name, checks its extension against Filter and hands the file to a clsUploadFile, whose progress
' is passed on through Increment. After a successful load, certain table names trigger a margin
' recalculation through SpanFile, and each stage is reported through EchoStatus and logged with
' CreateUploadLog.
Imports ClassLibrary
Imports UTIL
Imports xHawkEyeStructures.Custom

Public Class clsUploadData

    Private m_sFullPath As String
    Private m_sShortPath As String
    Private m_sFolder As String
    Private m_sFilter As String
    ''' <summary>
    ''' Update sets this to True whenever it gets a different path; nothing in this class clears it,
    ''' so callers reset it through Changed.
    ''' </summary>
    Private m_bChanged As Boolean = False
    Private m_sTableName As String
    Private m_sDescription As String
    Private m_sFileName As String
    Private m_bIgnoreFirstLine As Boolean
    Private m_iIgnoreTopLines As Integer
    Private m_sFileGroup As String
    ''' <summary>
    ''' UploadData reads the Seg value, not this one.
    ''' </summary>
    Private m_Segment As eUploadType
    Private m_Seg As ExchSegment
    Private m_sFileType As String
    Private m_sSeparator As String
    Private m_sFields As String
    Private m_sPreSP As String
    Private m_sPostSP As String
    Private m_sDBName As String
    Private m_bIgnoreFooter As Boolean
    Private m_bAutoLoad As Boolean
    ''' <summary>
    ''' A new loader is built on each UploadData call that passes the extension check; its
    ''' IncrementCounter event is wired there with AddHandler rather than a Handles clause.
    ''' </summary>
    Private WithEvents objUploadFile As clsUploadFile
    Public Event EchoStatus(ByVal sKey As String, ByVal sMsg As String)
    Public Event Increment(ByVal nVal As Long, ByVal iTotRecs As Long, ByVal Key As String)
    Public Event UploadCompleted()
    ''' <summary>
    ''' Sent as the first argument of each EchoStatus and Increment event, so listeners can tell
    ''' which upload a message or progress count belongs to.
    ''' </summary>
    Private m_sKey As String = ""

    Public Property sKey() As String
        Get
            sKey = m_sKey
        End Get
        Set(ByVal sValue As String)
            m_sKey = sValue
        End Set
    End Property

#Region " Properties and Methods "

    ''' <summary>
    ''' Has the same effect as the FileGroup setter.
    ''' </summary>
    Public Sub SetFileGroup(ByVal sFileGroup As String)
        Try
            m_sFileGroup = sFileGroup
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#Region "Names"

    Public Property FileGroup() As String
        Get
            ' Returns an empty string rather than Nothing when no group has been set, so the log
            ' calls in UploadData get a string.
            If Not IsNothing(m_sFileGroup) Then
                FileGroup = m_sFileGroup
            Else
                FileGroup = ""
            End If
        End Get
        Set(ByVal sNewVal As String)
            m_sFileGroup = sNewVal
        End Set
    End Property

    Public ReadOnly Property FullPath() As String
        Get
            FullPath = m_sFullPath
        End Get
    End Property

    Public ReadOnly Property ShortPath() As String
        Get
            ShortPath = m_sShortPath
        End Get
    End Property

    Public ReadOnly Property Folder() As String
        Get
            Folder = m_sFolder
        End Get
    End Property

    Public Property Filter() As String
        Get
            Filter = m_sFilter
        End Get
        Set(ByVal sNewVal As String)
            m_sFilter = sNewVal
        End Set
    End Property

    Public Property Changed() As Boolean
        Get
            Changed = m_bChanged
        End Get
        Set(ByVal sNewVal As Boolean)
            m_bChanged = sNewVal
        End Set
    End Property

    Public Property TableName() As String
        Get
            TableName = m_sTableName
        End Get
        Set(ByVal sNewVal As String)
            m_sTableName = sNewVal
        End Set
    End Property

    Public Property Description() As String
        Get
            Description = m_sDescription
        End Get
        Set(ByVal sNewVal As String)
            m_sDescription = sNewVal
        End Set
    End Property

    Public ReadOnly Property FileName() As String
        Get
            FileName = m_sFileName
        End Get
    End Property

#End Region

#Region "Upload Parameters"

    Public Property IgnoreFirstLine() As Boolean
        Get
            IgnoreFirstLine = m_bIgnoreFirstLine
        End Get
        Set(ByVal sNewVal As Boolean)
            m_bIgnoreFirstLine = sNewVal
        End Set
    End Property

    Public Property IgnoreTopLines() As Integer
        Get
            IgnoreTopLines = m_iIgnoreTopLines
        End Get
        Set(ByVal sNewVal As Integer)
            m_iIgnoreTopLines = sNewVal
        End Set
    End Property

#End Region

#End Region

    ''' <summary>
    ''' Does nothing when the path equals the stored one, so Changed turns True only on a real
    ''' change. Example: for C:\data\in\file.csv, Folder becomes C:\data\in\, FileName becomes
    ''' file.csv and ShortPath becomes \in\file.csv.
    ''' </summary>
    Public Sub Update(ByVal sFullPath As String)
        Dim iPos As Integer
        Dim sFileExt As String
        Try
            If m_sFullPath <> sFullPath Then
                m_bChanged = True
                m_sFullPath = sFullPath
                iPos = InStrRev2(sFullPath, "\")
                ' InStrRev2 gives a 1-based position, so Substring(iPos - 1) keeps the backslash
                ' itself; a result of 0 or 1 keeps the whole path instead.
                If iPos > 1 Then
                    m_sShortPath = sFullPath.Substring(iPos - 1)
                Else
                    m_sShortPath = sFullPath
                End If
                ' InStrRev is 1-based, so its result equals the length of the folder part
                ' including the trailing backslash; with no backslash it is 0, Folder is empty and
                ' FileName is the whole path.
                m_sFolder = m_sFullPath.Substring(0, InStrRev(m_sFullPath, "\"))
                m_sFileName = m_sFullPath.Substring(m_sFolder.Length)
                iPos = InStrRev(sFullPath, ".")
                sFileExt = sFullPath.Substring(iPos)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the 1-based position of the second-to-last match, so ShortPath keeps one folder
    ''' level. If the last match is at position 3, as in C:\file.csv, that position is returned,
    ''' because no folder lies before it. Example: in C:\data\in\file.csv the last backslash is at
    ''' 11, the search repeats over C:\data\in and returns 8. With no match, Substring throws, the
    ''' error is logged and 0 is returned.
    ''' </summary>
    Private Function InStrRev2(ByVal sStrChk As String, ByVal sStrMatch As String) As Integer
        Dim iPos As Integer
        Try
            iPos = InStrRev(sStrChk, sStrMatch)
            If iPos <> 3 Then
                InStrRev2 = InStrRev(sStrChk.Substring(0, iPos - 1), sStrMatch)
            Else
                InStrRev2 = iPos
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the full path last given to Update, or Nothing before any call.
    ''' </summary>
    Public Overrides Function ToString() As String
        ToString = m_sFullPath
    End Function

#Region "Exchange and Segment"

    Public Property Segment() As eUploadType
        Get
            Segment = m_Segment
        End Get
        Set(ByVal sNewVal As eUploadType)
            m_Segment = sNewVal
        End Set
    End Property

    Public Property Seg() As ExchSegment
        Get
            Seg = m_Seg
        End Get
        Set(ByVal sNewVal As ExchSegment)
            m_Seg = sNewVal
        End Set
    End Property

#End Region

    Public Property FileType() As String
        Get
            FileType = m_sFileType
        End Get
        Set(ByVal sNewVal As String)
            m_sFileType = sNewVal
        End Set
    End Property

    Public Property Fields() As String
        Get
            Fields = m_sFields
        End Get
        Set(ByVal sNewVal As String)
            m_sFields = sNewVal
        End Set
    End Property

    Public Property Separator() As String
        Get
            ' A separator made only of whitespace, such as a tab or a space, is kept as given; any
            ' other is stored trimmed. A value must be set before this is read.
            Separator = m_sSeparator
        End Get
        Set(ByVal sNewVal As String)
            If sNewVal.Trim <> "" Then
                m_sSeparator = sNewVal.Trim
            Else
                m_sSeparator = sNewVal
            End If
        End Set
    End Property

    Public Property PreSP() As String
        Get
            PreSP = m_sPreSP
        End Get
        Set(ByVal sNewVal As String)
            m_sPreSP = sNewVal
        End Set
    End Property

    Public Property PostSP() As String
        Get
            PostSP = m_sPostSP
        End Get
        Set(ByVal sNewVal As String)
            m_sPostSP = sNewVal
        End Set
    End Property

    Public Property IgnoreFooter() As Boolean
        Get
            IgnoreFooter = m_bIgnoreFooter
        End Get
        Set(ByVal sNewVal As Boolean)
            m_bIgnoreFooter = sNewVal
        End Set
    End Property

    Public Property DBName() As String
        Get
            DBName = m_sDBName
        End Get
        Set(ByVal sNewVal As String)
            m_sDBName = sNewVal
        End Set
    End Property

    Public Property bAutoLoad() As Boolean
        Get
            bAutoLoad = m_bAutoLoad
        End Get
        Set(ByVal sNewVal As Boolean)
            m_bAutoLoad = sNewVal
        End Set
    End Property


    ''' <summary>
    ''' Uses the settings of objUploadData rather than this instance's, except that the
    ''' recalculation steps pass this instance's Seg and the events carry this instance's key.
    ''' sFile2Upload supplies only the extension to match, and sFiletype appears only in failure
    ''' messages. Returns True only when the load and any margin step for its table succeed; each
    ''' failure, including a caught exception, returns False.
    ''' </summary>
    Public Function UploadData(ByVal objUploadData As clsUploadData, ByVal sFile2Upload As String, ByVal sFiletype As String) As Boolean
        Dim sErr As String = String.Empty
        Dim bExists As Boolean
        Dim FileArr() As String
        Dim sExtFilter() As String
        Dim iFilterCounter As Integer

        Try
            RaiseEvent EchoStatus(m_sKey, " Pre Sp Process ")

            ' The pre-procedure runs before the file is checked, so a truncate it performs happens
            ' even if the file then turns out to be missing or invalid.
            If DoPreSPProcess(objUploadData.PreSP, objUploadData.TableName.ToUpper) Then
                bExists = (System.IO.File.Exists(objUploadData.FullPath))
                If bExists Then
                    ' Valide file name logic
                    If ValidateFilename(objUploadData.FileName, objUploadData.TableName.ToUpper, objUploadData.FileType) = False Then
                        ' A name rejected by ValidateFilename ends the upload with False and
                        ' raises no status event.
                        sErr = " Invalid file "
                        UploadData = False
                        Exit Function
                    End If
                    ' End valide logic

                    FileArr = sFile2Upload.Trim.Split(".")

                    ' Filter entries are separated by |, each written like *.csv. Dropping the
                    ' first two characters leaves the bare extension, or * for any file. An entry
                    ' shorter than two characters makes Substring throw, so the catch returns
                    ' False.
                    sExtFilter = objUploadData.Filter.Split("|")

                    Dim FileValidFlag As Boolean = False
                    Dim fileExt As String = String.Empty
                    ' A * entry accepts any name with an empty fileExt. When the name has a dot,
                    ' only the first entry is compared, because both branches leave the loop, and
                    ' the extension goes into fileExt only when it matches that entry. When the
                    ' name has no dot, only a * entry accepts it.
                    For iFilterCounter = 0 To sExtFilter.GetUpperBound(0)

                        If sExtFilter(iFilterCounter).Substring(2, sExtFilter(iFilterCounter).Length - 2) = "*" Then
                            fileExt = ""
                            FileValidFlag = True
                            Exit For
                        Else
                            If (FileArr.Length) > 1 Then
                                If FileArr(FileArr.GetUpperBound(0)).ToString.Trim() = sExtFilter(iFilterCounter).Substring(2, sExtFilter(iFilterCounter).Length - 2) Then
                                    fileExt = FileArr(FileArr.GetUpperBound(0)).ToString.Trim()
                                Else
                                    fileExt = ""
                                End If
                                FileValidFlag = True
                                Exit For
                            End If
                        End If
                    Next
                    If FileValidFlag = True Then
                        RaiseEvent EchoStatus(m_sKey, " Reading file " & objUploadData.FileName)
                        ' The loader gets the target table, path, global connection string,
                        ' segment, separator and the three line-skipping options from
                        ' objUploadData; the upload log is marked Started before loading begins.
                        objUploadFile = New clsUploadFile("*", objUploadData.TableName, objUploadData.Description, objUploadData.FullPath, g_sConnStr, objUploadData.Seg, objUploadData.Separator, objUploadData.IgnoreFirstLine, objUploadData.IgnoreFooter, objUploadData.DBName, objUploadData.IgnoreTopLines)

                        CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Started")
                        ' Progress from the loader flows through IncrementCounter, which raises it
                        ' again as Increment with this instance's key.
                        AddHandler objUploadFile.IncrementCounter, AddressOf IncrementCounter

                        If objUploadFile.FileToTableNew(fileExt.Trim, objUploadData.Description) = True Then
                            RaiseEvent EchoStatus(m_sKey, objUploadData.Description & " - Uploaded successfully")

                            ' Success is logged as soon as the table is loaded; if a margin step
                            ' after it fails, a separate Failed entry is added and the call
                            ' returns False.
                            CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Success")

                            ' The three exact names are compared trimmed and upper-cased, while
                            ' the later PS03, PS04, POCM, POTM and PS06 tests are case-sensitive
                            ' substring matches on the raw name. The first matching branch wins,
                            ' and a table that matches none returns True after the load alone.
                            If objUploadData.TableName.Trim.ToUpper = "EXPOSUREMARGIN" Then
                                RaiseEvent EchoStatus(m_sKey, objUploadData.Description & " - Updating Expoure Margin")
                                If SpanFile.UpdateExposureMargin() = True Then
                                    RaiseEvent EchoStatus(m_sKey, objUploadData.Description & " - Uploaded successfully")
                                    CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Success")
                                Else
                                    RaiseEvent EchoStatus(m_sKey, objUploadData.Description & " - Failed to read Exp Mgn to memory")
                                    CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Failed")
                                    Return False
                                End If
                            ElseIf objUploadData.TableName.Trim.ToUpper = "NCDEXMARGIN" Then
                                RaiseEvent EchoStatus(m_sKey, objUploadData.Description & " - Updating Expoure Margin")
                                If SpanFile.UpdateExposureMarginNCDEX() = True Then
                                    RaiseEvent EchoStatus(m_sKey, objUploadData.Description & " - Uploaded successfully")
                                    CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Success")
                                Else
                                    RaiseEvent EchoStatus(m_sKey, objUploadData.Description & " - Failed to read Exp Mgn to memory")
                                    CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Failed")
                                    Return False
                                End If
                            ElseIf objUploadData.TableName.Trim.ToUpper = "TMP_EXPMGN_BSECOMM" Then     'for upload of DWA BSECOMM exposure
                                RaiseEvent EchoStatus(m_sKey, objUploadData.Description & " - Updating Expoure Margin")

                                ' This branch fixes the segment to BseComm instead of using Seg.
                                If SpanFile.UpdateExposureMarginNew(ExchSegment.BseComm) = True Then
                                    RaiseEvent EchoStatus(m_sKey, objUploadData.Description & " - Uploaded successfully")
                                    CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Success")
                                Else
                                    RaiseEvent EchoStatus(m_sKey, objUploadData.Description & " - Failed to read Exp Mgn to memory")
                                    CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Failed")
                                    Return False
                                End If

                            ElseIf objUploadData.TableName.Contains("PS03") Then
                                ' Only the result of UpdateAllPS03SPANExp below decides this
                                ' branch's outcome.
                                SpanFile.UpdatePS03SPANExpDw()
                                RaiseEvent EchoStatus(m_sKey, objUploadData.Description & " - Calculating Initial Margin (SPAN & Exp)...")
                                ' Seg here is this instance's property, which can differ from
                                ' objUploadData.Seg when another object's settings are passed in.
                                If SpanFile.UpdateAllPS03SPANExp(objUploadData.TableName.Trim, Seg) = True Then
                                    RaiseEvent EchoStatus(m_sKey, objUploadData.Description & " - Uploaded successfully")
                                    CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Success")
                                Else
                                    RaiseEvent EchoStatus(m_sKey, objUploadData.Description & " - SPAN Calculation Not Done. Please Upload SPAN File")
                                    CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Failed")
                                    Return False
                                End If
                            ElseIf objUploadData.TableName.Contains("PS04") OrElse objUploadData.TableName.Contains("POCM") OrElse objUploadData.TableName.Contains("POTM") Then

                                ' This preparation step gets objUploadData.Seg, while the
                                ' recalculation below gets this instance's Seg.
                                SpanFile.UpdatePS04SPANExpNEW(objUploadData.Seg)
                                RaiseEvent EchoStatus(m_sKey, objUploadData.Description & " - Calculating Initial Margin (SPAN & Exp)...")
                                If SpanFile.UpdateAllPS03SPANExp(objUploadData.TableName.Trim, Seg) = True Then
                                    RaiseEvent EchoStatus(m_sKey, objUploadData.Description & " - Uploaded successfully")
                                    CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Success")
                                Else
                                    RaiseEvent EchoStatus(m_sKey, objUploadData.Description & " - SPAN Calculation Not Done. Please Upload SPAN File")
                                    CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Failed")
                                    Return False
                                End If

                            ElseIf objUploadData.TableName.Contains("PS06") Then
                                ' After their own preparation step, PS06 tables share the same
                                ' recalculation as the PS03 and PS04 branches.
                                SpanFile.UpdatePS06SPANExpNCDEX()
                                RaiseEvent EchoStatus(m_sKey, objUploadData.Description & " - Calculating Initial Margin (SPAN & Exp)...")
                                If SpanFile.UpdateAllPS03SPANExp(objUploadData.TableName.Trim, Seg) = True Then
                                    RaiseEvent EchoStatus(m_sKey, objUploadData.Description & " - Uploaded successfully")
                                    CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Success")
                                Else
                                    RaiseEvent EchoStatus(m_sKey, objUploadData.Description & " - SPAN Calculation Not Done. Please Upload SPAN File")
                                    CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Failed")
                                    Return False
                                End If


                            End If
                        Else
                            ' An empty or missing loader message falls back to a generic text
                            ' naming the file group.
                            If objUploadFile.ErrMsg = "" OrElse IsNothing(objUploadFile.ErrMsg) Then
                                RaiseEvent EchoStatus(m_sKey, "Error Occurred For  " & objUploadData.FileGroup & "  Upload")
                            Else
                                RaiseEvent EchoStatus(m_sKey, objUploadFile.ErrMsg)
                            End If

                            CreateUploadLog(objUploadData.FileName, objUploadData.FileGroup, g_sConnStr, "Failed")
                            Return False
                        End If
                    Else
                        ' Reached when no filter entry accepted the name, such as a name without a
                        ' dot and no * entry.
                        RaiseEvent EchoStatus(m_sKey, "Incorrect extension for " & sFiletype)
                        Return False
                    End If
                Else
                    RaiseEvent EchoStatus(m_sKey, "File does not exists: " & sFiletype)
                    Return False
                End If
            Else
                ' Any False from DoPreSPProcess ends here, including one caused by an exception
                ' inside it.
                RaiseEvent EchoStatus(m_sKey, "Please select file for " & sFiletype)
                Return False
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
        ' Only a full upload, including any margin step, reaches here and returns True.
        Return True
    End Function

    Private Function DoPreSPProcess(ByVal sPreSPName As String, ByVal sTableName As String) As Boolean
        Try
            Dim cADO As New clsADO
            If sPreSPName.Trim <> "" Then
                cADO.BuildNewSQLCommand(sPreSPName)
                If sPreSPName.Trim.ToUpper = "PROC_TRUNCATETEMPTABLE" Then
                    cADO.AddParameterToSQLCommand(SqlDbType.VarChar, "@TableName", sTableName.Trim)
                End If
                ' The result of ExecuteStoredProcedure is returned unchanged as the pass or fail
                ' of the pre-step.
                Return cADO.ExecuteStoredProcedure(g_sConnStr)
            Else
                Return True
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Handles the loader's IncrementCounter event and raises it again with m_sKey, so listeners
    ''' know which upload the counts belong to.
    ''' </summary>
    Private Sub IncrementCounter(ByVal inVal As Long, ByVal iTot As Long)
        Try
            RaiseEvent Increment(inVal, iTot, m_sKey)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


End Class
