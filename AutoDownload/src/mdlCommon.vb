Imports ClassLibrary
Imports xHawkEyeStructures

Public Module mdlCommon

    Public gblVar1 As GlobalVars1
    Public gblPref1 As GlobalPref1

    ''' <summary>
    ''' The date in the file name is fixed when the module loads, so a run that goes past midnight
    ''' keeps writing to the starting day's log.
    ''' </summary>
    Public g_AutoDownload As New clsWriteLog(Application.StartupPath & "\Logs\AutoDownload_" & Now.ToString("yyyyMMdd") & ".txt")
    Public g_sSessionID As String = ""

    Public dtNseCurrFile As Date
    Public ncdexurl As Date

    ''' <summary>
    ''' Values 31 to 33 sit above the 0 to 28 segment range, so they never collide with Seg values
    ''' in the same list.
    ''' </summary>
    Enum ExchangeSegAuto As Integer
        NSECash = 0
        BSECash = 1
        NSEFO = 2
        NSECurr = 3
        MCXComm = 4
        MCXCurr = 5
        NCDEXComm = 6
        LedgerBalances = 31
        Holding = 32
        Others = 33
    End Enum

    ''' <summary>
    ''' Any failure returns False, including an error HTTP status, since GetResponse throws on
    ''' those.
    ''' </summary>
    Public Function IsConnectionAvailable() As Boolean

        Dim objUri As New System.Uri("http://www.microsoft.com/")

        Dim objWebReq As System.Net.WebRequest
        objWebReq = System.Net.WebRequest.Create(objUri)

        Dim objResp As System.Net.WebResponse
        objResp = Nothing

        Try
            objResp = objWebReq.GetResponse
            objResp.Close()
            objWebReq = Nothing
            Return True

        Catch ex As Exception
            If Not (objResp Is Nothing) Then
                objResp.Close()
                objWebReq = Nothing
            End If
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Either slash is accepted. With no slash, LastIndexOf gives -1 and the whole string comes
    ''' back; "in/day\a.csv" gives "a.csv".
    ''' </summary>
    Public Function getFileName(ByVal sFullFilePath As String) As String
        Try
            Dim iLastIndexOfSlash As Integer = sFullFilePath.Replace("/", "\").LastIndexOf("\")
            Return sFullFilePath.Substring(iLastIndexOfSlash + 1)
        Catch ex As Exception
            ErrorLog(ex)
            Return sFullFilePath
        End Try

    End Function
    Private obj() As Object
    Private i As Short
    ''' <summary>
    ''' Builds value and description pairs in this order: a fixed -2 entry, each segment 0 to 28
    ''' allowed by the viewing rights, then the three fixed entries. Any failure, including an empty
    ''' rights result, returns an empty array.
    ''' </summary>
    Public Function GetSegmentsDownload() As Object()

        Try
            obj = Nothing
            Dim odt As New DataTable

            '--- Fields in DataTable
            odt.Columns.Add("CSName")
            odt.Columns.Add("Seg")
            Dim oDR As DataRow
            Dim usSegIndex As UInt16 = 0

            With New ClassLibrary.clsADO
                .BuildNewSQLCommand("Proc_getServerUserRights")
                Dim otable As DataTable = .GetDataTableFromSP(New ClassLibrary.clsConnStr().GetConnectionString(Application.StartupPath & "\xHawkEye.udl"))
                ' Only the first column of the first row is read. Permit1 tests against this mask,
                ' so it must be set before the loops run.
                gblVar1.Seg4Viewing = CType(otable.Rows(0)(0), Long)
            End With


            '--- Fixed Segment For Mall Select
            oDR = odt.NewRow
            oDR("CSName") = -2
            oDR("Seg") = -2
            odt.Rows.Add(oDR)
            Dim intIndex As Integer
            ' Segment n is included when Seg4Viewing And 2 ^ n is nonzero; a mask of 5 admits
            ' segments 0 and 2.
            For intIndex = 0 To 18
                oDR = odt.NewRow
                If gblVar1.Permit1(GlobalVars1.cVIEWING, CType(intIndex, Custom.ExchSegment)) Then
                    oDR("CSName") = CType(intIndex, Custom.ExchSegment)
                    oDR("Seg") = intIndex
                    odt.Rows.Add(oDR)
                End If

            Next

            For intIndex = 19 To 28
                oDR = odt.NewRow
                If gblVar1.Permit1(GlobalVars1.cVIEWING, CType(intIndex, Custom.ExchSegment)) Then
                    oDR("CSName") = CType(intIndex, Custom.ExchSegment)
                    oDR("Seg") = intIndex
                    odt.Rows.Add(oDR)
                End If
            Next

            odt.AcceptChanges()

            Dim iIndex As Short = 0
            i = odt.Rows.Count - 1
            ' Sized for every row plus the three fixed entries, so 4 rows give indexes 0 to 6.
            ReDim obj(i + 3)
            For Each oDR In odt.Rows
                obj(iIndex) = New clsValDescPair(oDR("Seg").ToString(), oDR("CSName").ToString())
                iIndex = iIndex + 1
            Next

            ' These three entries are appended whatever the rights say.
            obj(iIndex) = New clsValDescPair(ExchangeSegAuto.LedgerBalances, "Ledger Balances")
            obj(iIndex + 1) = New clsValDescPair(ExchangeSegAuto.Holding, "Holding")
            obj(iIndex + 2) = New clsValDescPair(ExchangeSegAuto.Others, "Others")

            Return obj
        Catch ex As Exception
            ClassLibrary.ErrorLog(ex)
            Return New String() {}
        End Try

    End Function

#Region "Securing control using rights"
    Public gblVar As GlobalVars
    ''' <summary>
    ''' As a structure, any copy of gblVar1 does not see later changes to Seg4Viewing.
    ''' </summary>
    Public Structure GlobalVars1

        Public AppName As String '--- String to tag with window creation
        '--- View or Trade segments
        Const cVIEWING As Integer = 0
        Const cTRADING As Integer = 1
        '--- Login parameters
        Public UserID As String
        Public ClientCode As String
        Public Password As String
        Public TransPwd As String
        Public AppLoginStatus As Boolean '--- Boolean for whether the application is successfully logged on to XCHNG or not
        Public ConnType1 As CommandType '--- Should we use stored procedures or OLEDB commands
        '--- Values for communication & connection
        Public LocalIP As String
        Public iPort As Integer ' to be used for Listening
        Public PublicIP As String
        Public MACAddress As String
        Public ObtainingMachID As Boolean
        Public MachineID As String
        Public HDDSrNo As String
        Public ClientType As String '--- MasterLinked/PlaceSell/Franchise
        Public ServerType As String '--- ServerType
        '--- Client version information
        Public ClientVersion As String '--- Current version, rolling back is not possible
        Public VersionAllowed As String '--- Is it allowed to continue?
        Public VersionMsg As String '--- Message to show
        Public DTExpiry As UInt32 '--- When does this version expire
        '--- For UI
        Public ClientName As String '--- Name of the client
        '--- Quantities required to obtain transactions
        Public VersionNo As String
        Public UpdateNo As Integer
        Public RequestNo As Integer
        '--- Connection parameters
        Public My2Pin As String
        Public Auth_IP As String '--- Auth API Server IP
        Public RCH_IP As String '--- RCHatt Engine Server IP
        Public BCH_IP As String '--- BCast Server IP
        Public IntPort As UInt16
        Public BCastPort As UInt16
        Public UserInfoNC As UInt64
        Public UserInfoND As UInt64 '--- UserInfo variables
        Public UserInfoBC As UInt64 '--- UserInfo variables
        Public UserInfoNU As UInt64
        Public isTMDefined As Boolean
        Public isTM As Boolean
        Public isIDBound As Boolean
        '--- Allocated & Permitted segments
        Public Seg4Trading As UInt16
        Public Seg4Viewing As Long
        '--- Derived values after login (MWClientTable)
        Public MaxMWScrips As Short
        Public LocalOrderID As UInt16
        Public LocalStratID As UInt16
        '--- Connection Indicators
        Public ReConnectRC As Boolean
        Public ReConnectBC As Boolean
        Public RCConnected As Boolean
        Public BCConnected As Boolean
        '--- Tokens under view...for which to request data from server...
        Public Tokens4BCastReq() As UInt32
        '--- App closing flag to avoid MWClientTable operations...since the database connection would have been closed...on application exit
        Public AppClosing As Boolean
        '--- Flag that those threads that do database 
        Public isClearingMem As Boolean
        '--- Preferences
        Public CalcSpanDealerWise As Boolean
        Public ReloadAllTrades As Boolean
        Public ReloadAutoSpan As Boolean
        ''' <summary>
        ''' Any iViewOrTrade other than 0 or 1 returns False, and the setter ignores its value.
        ''' Seg4Trading is 16 bits wide, so trading rights can only cover segments 0 to 15.
        ''' </summary>
        Default Public Property Permit1(ByVal iViewOrTrade As Integer, ByVal Segment As Custom.ExchSegment) As Boolean
            Get
                If iViewOrTrade = cVIEWING Then
                    Return (Seg4Viewing And Conv2Int(2 ^ Segment)) <> 0
                ElseIf iViewOrTrade = cTRADING Then
                    Return (Seg4Trading And Conv2Int(2 ^ Segment)) <> 0
                Else
                End If
            End Get
            Set(ByVal value As Boolean)
                '---Not to be used as of now...
                '--- Set needs to be handled if such permissions are to be changed
            End Set
        End Property


    End Structure

    Public Structure GlobalPref1
        Public SendRiskyClients As Boolean
        Public RemoveHdr As Boolean
        Public SendRiskyClientsComm As Boolean
        Public AutoSendTrades As Boolean
        Public SPANSpreadExist As Boolean
        Public AutoSpanReload As Boolean
        'lot allocation
        Public NoofScansAllowedEQ As Short
        Public NoofScansAllowedComm As Short
    End Structure
#End Region

    Public Structure GlobalVars
        Public UserID As String
        Public ConnStr As String
        Public DwnldPath As String
        Public ProxyIP As String
        Public ProxyPort As Integer
        Public ProxyUserName As String
        Public ProxyPwd As String
    End Structure

    ''' <summary>
    ''' Generates a Session ID for Every Download based on Current Date time
    ''' </summary>
    Public Function getSessionID() As String
        Try

            ' Fourteen timestamp digits plus the leading characters of the random number's text,
            ' cut to 20. If the random text is shorter than six characters, Substring throws and
            ' an empty id is returned.
            Dim strid As String = Now.ToString("yyyy-MM-dd HH:mm:ss").Replace("-", "").Replace(":", "").Replace(" ", "") & CType(Rnd() * 10000000, String)
            Return strid.Substring(0, 20)
        Catch ex As Exception
            ErrorLog(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Adds Log having Key and Message
    ''' </summary>
    Public Sub AddLog(ByVal Key As String, ByVal sMsg As String, ByVal sSessionID As String)
        Try
            g_AutoDownload.Add(String.Format("SessionID:{0},Key:{1}, Msg:{2}", sSessionID, Key, sMsg))
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Adds Log having Key and Object for UploadDatNew to be Displayed
    ''' </summary>
    Public Sub AddLog(ByVal Key As String, ByVal objUploadDataNew As clsUploadDataNew, ByVal sSessionID As String)
        Try
            ' Only the first upload entry is logged. An empty or missing list is caught, so
            ' ErrorLog records it and no download line is written.
            g_AutoDownload.Add(String.Format("SessionID:{0},Key:{1}, FileGroup{2}, FileType:{3}, Description:{4}, FileName:{5}, UploadCategory:{6},File2Upload{7}", sSessionID, Key, objUploadDataNew.ostUploadData(0).sFileGroup, objUploadDataNew.ostUploadData(0).sFileType, objUploadDataNew.ostUploadData(0).sDescription, objUploadDataNew.ostUploadData(0).sFileName, objUploadDataNew.ostUploadData(0).objUploadCategory, objUploadDataNew.ostUploadData(0).File2Upload))
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

End Module
