' Shared state and helpers for the server. Module fields hold the config reader, the connection
' string, the connected-user lists that map login IDs to socket IDs, the risky-client and report
' caches and the open forms; they are initialised once, in textual order, when the module is first
' used. Timer handlers refresh risky-client, client-report and alert data from the business layer
' and push it to every connected socket, and each kind uses a busy flag so only one run of it is
' active at a time. A daily chain downloads a settlement-rate file at 16:00, retries every five
' minutes until 16:45, bulk-loads the file and refreshes the status forms through UI-thread
' invokes. The remaining routines start per-segment SPAN auto-processing, validate import file
' names, read DBF files, write and prune logs, log users out, release client versions and check
' the licence count.
Imports ClassLibrary
Imports ClassLibrary.mdlCommon
Imports ClientServer.mdlCustom
Imports System.Runtime.InteropServices
Imports xHawkEyeDataLayer
Imports xHawkEyeStructures.mdlStructures
Imports xLicence
Imports Custom = xHawkEyeStructures.Custom

Public Module mdlCommon
    ''' <summary>
    ''' Each format has a positive and a negative section split by ';'. A positive value gets a
    ''' trailing space, and a negative one is wrapped in parentheses with no minus sign. With
    ''' cAMTFORMAT, 1234.5 shows as "1,234.50 " and -1234.5 as "(1,234.50)"; with cNUMFORMAT, -7
    ''' shows as "(7)". In cPERFORMAT the negative section keeps two decimals and the positive keeps
    ''' none, so 0.25 gives "25% " and -0.125 gives "(12.50%)".
    ''' </summary>
    Public Const cNUMFORMAT As String = "#0 ;(#0)"
    Public Const cAMTFORMAT As String = "##,##0.00 ;(##,##0.00)"
    Public Const cPERFORMAT As String = "#0% ;(#0.00%)"
    ''' <summary>
    ''' Gives the day, the month and a two-digit year, each zero-padded to two digits and joined by
    ''' hyphens; MM is the month, not minutes.
    ''' </summary>
    Public Const cDATEFORMAT As String = "dd-MM-yy"

    Public Enum eVerStatus
        ErrorInGettingVersion
        NoOlderVersionRelease
        NewVersionReleased
    End Enum
    ''' <summary>
    ''' Mirrors the fixed header at the start of a DBF file. With Sequential layout and Pack:=1 the
    ''' fields lie back to back with no padding: 1+1+1+1+4+2+2+2+1+1+4+8+1+1+2 = 32 bytes, which is
    ''' exactly how many bytes ReadDBF reads before marshalling them into this structure. Reordering
    ''' or resizing any field shifts every field after it. ReadDBF uses only numRecords, headerLen
    ''' and recordLen.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, _
                                                 Pack:=1)> _
    Private Structure DBFHeader
        Dim version As Byte

        Dim updateYear As Byte

        Dim updateMonth As Byte

        Dim updateDay As Byte

        ''' <summary>
        ''' This is the number of records ReadDBF loops over, and it counts deleted records too. The
        ''' raw bytes are copied as they are, so multi-byte values in the file must already be in
        ''' the machine's byte order.
        ''' </summary>
        Dim numRecords As Integer

        ''' <summary>
        ''' This is the file offset of the first record. ReadDBF seeks here before the record loop
        ''' and one byte past it to sample column types.
        ''' </summary>
        Dim headerLen As Short

        ''' <summary>
        ''' This is the size of each record in bytes, including the leading deletion-flag byte. Each
        ''' record read in ReadDBF takes exactly this many bytes, so the flag plus all field widths
        ''' must add up to this value.
        ''' </summary>
        Dim recordLen As Short

        Dim reserved1 As Short

        Dim incompleteTrans As Byte

        Dim encryptionFlag As Byte

        Dim reserved2 As Integer

        Dim reserved3 As Long

        Dim MDX As Byte

        Dim language As Byte

        Dim reserved4 As Short

    End Structure

    ''' <summary>
    ''' Describes one column, as stored after the header. Packed the same way, it also sums to 32
    ''' bytes: 11 for the name, one for the type (the default CharSet marshals Char as a single ANSI
    ''' byte), then 4+1+1+2+1+2+1+7+1. ReadDBF reads these descriptors back to back until the next
    ''' byte is 13.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, _
                                                Pack:=1)> _
    Private Structure FieldDescriptor
        ''' <summary>
        ''' The name is marshalled from 11 fixed bytes, and the marshaller stops the string at the
        ''' first zero byte. Padding after a shorter name is therefore dropped, and the name can be
        ''' used directly as a DataColumn name.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, _
                                                  SizeConst:=11)> _
        Dim fieldName As String

        ''' <summary>
        ''' This is the type letter ReadDBF switches on. It recognises N, C, T, D, L, F and G; G
        ''' gets no parsing.
        ''' </summary>
        Dim fieldType As Char

        Dim address As Integer

        ''' <summary>
        ''' This is the field's width in bytes inside a record. ReadDBF consumes exactly this many
        ''' bytes for N, C and F values, so the stream position stays aligned with the next field.
        ''' </summary>
        Dim fieldLen As Byte

        Dim count As Byte

        Dim reserved1 As Short

        Dim workArea As Byte

        Dim reserved2 As Short

        Dim flag As Byte

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=7)> _
        Dim reserved3() As Byte

        Dim indexFlag As Byte

    End Structure

    Public Structure GlobalPref
        Dim SendRiskyClients As Boolean
        Dim RemoveHdr As Boolean
        Dim SendRiskyClientsComm As Boolean
        Dim AutoSendTrades As Boolean
        Dim SPANSpreadExist As Boolean
        Dim AutoSpanReload As Boolean
        Dim NoofScansAllowedEQ As Short
        Dim NoofScansAllowedComm As Short
        Dim AutoFOSettlement As Boolean
        Dim SendAlerts2Clients As Boolean
    End Structure

    ''' <summary>
    ''' Has UpdateStatus's own signature. It is used to run UpdateStatus again on a form's UI thread
    ''' through Control.Invoke.
    ''' </summary>
    Private Delegate Sub dg_UpdateStatus(ByVal path As String)

    ''' <summary>
    ''' The first sixteen names take the values 0 to 15 in order, and MCXOrder jumps to 51. The
    ''' explicit values 16 to 25 fill the range after NCME, so NseCommodity and BseCommodity
    ''' continue at 26 and 27 from MCXMarginAlert. Every later name is an alias equal to one of
    ''' these, except MCXScrip (28) and NSECDS (29).
    ''' </summary>
    Public Enum eUploadType
        NSE
        NSEFNO
        NSECurr
        MCXTrades
        NCDEXTrades
        MCXCurrTrades
        NSEFNOPro
        SPAN
        MCX
        NCDEX
        BSE
        BSEFNO
        Order
        ICEX
        NSELSpot
        NCME
        ''' <summary>
        ''' 51 is set explicitly, and every member after it is also explicit or follows another
        ''' explicit value. Nothing else lands on 52.
        ''' </summary>
        MCXOrder = 51
        ODINBSE = 17
        MCXSXCashTrades = 18
        MCXSXFNOTrades = 19
        BSESX = 16

        DGCX = 20
        IPSTA = 21
        SLBM = 22
        MCXGU = 23
        MCXOIAlert = 24
        MCXMarginAlert = 25
        ''' <summary>
        ''' These two are implicit: one more than MCXMarginAlert gives 26, then 27. MCXScrip and
        ''' NSECDS are given 28 and 29 explicitly so they sit after them.
        ''' </summary>
        NseCommodity
        BseCommodity
        ' The trade import menus pass these names; each is the same value as the type frmTradesImport reads.
        BSECashTradeImport = BSE
        BSEFNOTradeImport = BSEFNO
        BSESXTradeImport = BSESX
        NSECashTradeImport = NSE
        NSEFNOTradeImport = NSEFNO
        NSEFNOProTradeImport = NSEFNOPro
        NSECurencyTradeImport = NSECurr
        NSEFNOOrderImport = Order
        MCXTradeImport = MCXTrades
        MCXGiveUpTradeImport = MCXGU
        MCXCurrencyTradeImport = MCXCurrTrades
        NCDEXTradeImport = NCDEXTrades
        ICEXTradeImport = ICEX
        NSELSpotTradeImport = NSELSpot
        NCMETradeImport = NCME
        MCXOrderImport = MCXOrder
        ODIN_BSE_TradeImport = ODINBSE
        MCXSXCashTradeImport = MCXSXCashTrades
        MCXSXFNOTradeImport = MCXSXFNOTrades
        MCXOIAlertImport = MCXOIAlert
        MCXMarginAlertsImport = MCXMarginAlert
        NSECommodityTradeImport = NseCommodity
        BseCommodityImport = BseCommodity
        ' clsReadTrdFile reads the same types under these names (by the lines-read counter each one uses).
        NFO = NSEFNO
        NSECDSBC = NSEFNOPro
        CurrNSE = NSECurr
        MCXSXOTCCurr = MCXCurrTrades
        OrderData = Order
        BSEFO = BSEFNO
        BSECD = BSESX
        MCXSXTN = MCXSXCashTrades
        MCXSXTD = MCXSXFNOTrades
        MCXGURU = MCXGU
        MCXOIALerts = MCXOIAlert
        MCXMAAlerts = MCXMarginAlert
        NseComm = NseCommodity
        BseComm = BseCommodity
        ' Types only the file readers know: the MCX scrip file and the NSE FNO file checked at column 47.
        MCXScrip = 28
        NSECDS = 29
        ' clsTrades and frmAllTrades read the same types under these names.
        NCash = NSE
        NDeriv = NSEFNO
        NDPro = NSEFNOPro
        NCurr = NSECurr
        NOrder = Order
        ''' <summary>
        ''' MXCurr shares MCXTrades' value, while MXCurrBC and MCXCurrency share MCXCurrTrades. Go
        ''' by the right-hand side, not by the name.
        ''' </summary>
        MXCurr = MCXTrades
        MXCurrBC = MCXCurrTrades
        MXSymbol = MCXScrip
        NDPro_Trade = NSECDS
        NSEFO = NSEFNO
        NSECurrency = NSECurr
        MCXCurrency = MCXCurrTrades
    End Enum

    Public Enum eConnType As Short
        LAN = 0
        Internet = 1
        VSAT = 2
    End Enum

    Public bisEncrypted As Boolean = True
    ''' <summary>
    ''' g_oUserINFO receives this path in its constructor. Module fields initialise in textual
    ''' order, so this line must stay above it.
    ''' </summary>
    Private g_sLoginMenuDetail As String = System.Windows.Forms.Application.StartupPath & "\ServerConfig.cfg"
    ''' <summary>
    ''' Holds the settings from ServerConfig.cfg. This module reads the keys dorlalixdualreport and
    ''' AutoFOSettlement and writes VerNoAllowed and msg back through SaveToFile.
    ''' </summary>
    Public g_oUserINFO As New clsPersistValues(g_sLoginMenuDetail)

    ''' <summary>
    ''' isValidLicNew sets this from the licence expiry through D2N. LoadServer and the
    ''' ignore-licence path of isValidLicNew write gblVar.DTExpiry instead.
    ''' </summary>
    Public g_DTExpiry As Long
    Public g_iNoofLic As Short = 10

    Public g_sVersionErr As String = System.Windows.Forms.Application.StartupPath & "\VersionLog\"
    Public mg13status As String
    Public g_SEGMENTNAME As Integer
    Public g_sServerProductName As String = "xHawkEyeServer"

    Public g_sUDL_FILE_NAME As String = "xHawkEye.udl"
    Public g_sUDL_FILE_FULLPATH As String = System.Windows.Forms.Application.StartupPath & "\" & g_sUDL_FILE_NAME
    ''' <summary>
    ''' The connection string is built once, when the module is first used, from the .udl file
    ''' beside the executable. It needs the two fields above to be initialised first. Later edits to
    ''' the file take effect only after a restart, and g_oDAL and every ADO call here use this same
    ''' value.
    ''' </summary>
    Public g_sConnStr As String = (New clsConnStr).GetConnectionString(g_sUDL_FILE_FULLPATH)

    Public g_sBCFilePath, g_sNCFilePath, g_sNDFilePath, g_sMXScripFilePath, g_sDXScripFilePath, _
    g_sMXFilePath, g_sDXFilePath, g_sCUFilePath, g_sOrderFilePath, g_sTXFilePath, g_sICEXFilePath, g_sNSFilePath, _
    g_sNCMEFilePath, g_sMCXOrderFilePath, g_SBFFilePath, g_SBXFilePath, g_sODINBSEFilePath, _
    g_sMCXSXTNFilePath, g_sMCXSXTDFilePath, g_sDGCXFilePath, g_sIPSTAFilePath, g_sMCXGUFilePath, g_sMCXOIAlertFilePath, _
    g_sMCXMAAlertFilePath, g_sNseCommFilePath, g_sBseCommFilePath As String
    Public g_iBCLinesRead, g_iBFLinesRead, g_iBXLinesRead, g_iNCLinesRead, g_iNDLinesRead, _
    g_iCULinesRead, g_iMXLinesRead, g_iDXLinesRead, g_iTXlinesRead, g_iICEXlinesRead, g_iNSLinesRead, _
    g_iNCMELinesRead, g_iMCXOrderLinesRead, g_iODINBSELinesRead, g_iMCXSXTNLinesRead, g_iMCXSXTDLinesRead, _
    g_iDGCXLinesReads, g_iIPSTALinesReads, g_iSLBMLinesReads, g_iMXGULinesRead, g_iMCXOIAlertLinesRead, g_iMCXMAAlertLinesRead, _
     g_iNseCommLinesRead, g_iBseCommLinesRead As Long
    Public g_iMXScripLinesRead, g_iDXScripLinesRead, g_iNDPLinesRead As Long

    Public g_iBCRecds, g_iBFRecds, g_iBXRecds, g_iNCRecds, g_iNDRecds, g_iCURecds, g_iMXRecds, g_iDXRecds, g_iTXRecds, _
    g_iICEXRecds, g_iNSRecds, g_iNCMERecds, g_iMCXOrderRecds, g_iODINBSERecds, g_iMCXSXTNRecds, g_iMCXSXTDRecds, _
    g_iDGCXRecds, g_iIPSTARecds, g_iSLBMRecds, g_iMXGURecds, g_iMXCXOIAlertsRecds, g_iMXCXMAAlertsRecds, g_iNseCommRecds, _
    g_iBseCommRecds As Long

    Public g_iMXScripRecds, g_iDXScripRecds, g_iOrderRecds, g_iNDPRecds As Long

    ''' <summary>
    ''' These per-feed counters are Short, so they hold at most 32,767. The LinesRead and Recds
    ''' counters above are Long.
    ''' </summary>
    Public g_iNCLinesReadCount As Short = 0, g_iNDLinesReadCount As Short = 0, g_iNDPLinesReadCount As Short = 0, _
    g_iCULinesReadCount As Short = 0, g_iMXLinesReadCount As Short = 0, g_iTXlinesReadCount As Short = 0, _
    g_iDXLinesReadCount As Short = 0, g_iOrderRecdsCount As Short = 0
    Public g_iBCLinesReadCount As Short = 0, g_iBFLinesReadCount As Short = 0, g_iDGCXLinesReadCount As Short = 0, _
        g_iBXLinesReadCount As Short = 0, g_iICEXlinesReadCount As Short = 0, g_iNSLinesReadCount As Short = 0, g_iNCMELinesReadCount As Short = 0, _
        g_iMCXOrderLinesReadCount As Short = 0, g_iMCXSXTNLinesReadCount As Short = 0, g_iMCXSXTDLinesReadCount As Short = 0, _
        g_iIPSTALinesReadCount As Short = 0, g_iSLBMLinesReadCount As Short = 0, g_iMXGULinesReadCount As Short = 0, _
        g_iMCXOIAlertReadCount As Short = 0, g_iMCXMAAlertReadCount As Short = 0, _
        g_iNseCommReadCount As Short = 0, g_iBseCommReadCount As Short = 0

    ' Business Logic Variable
    Public g_oBusLogic As New clsBusLogic
    Public g_oclsDashBoard As New ClsDashBoard()
    Public g_alEntities As New ArrayList

    ''' <summary>
    ''' Holds the connected users. Keys are login IDs matched in upper case (LogoutUser looks them
    ''' up with ToUpper), and values are socket IDs that every broadcast loop here reads with
    ''' GetByIndex. As a SortedList, broadcasts walk it in key order.
    ''' </summary>
    Public g_slClients As New SortedList
    ''' <summary>
    ''' Holds one row per dual-report subscriber, with the columns SocketID, Filter1, Percentage,
    ''' LoginID, Amount and ONOFFFILTER that the dual-report routines read. Only rows whose Filter1
    ''' is empty are served.
    ''' </summary>
    Public g_slClientsdorlalixdualreport As New DataTable

    ''' <summary>
    ''' Values are socket IDs. SendNotification sends to each of them, and only to them.
    ''' </summary>
    Public g_slHOUsers As New SortedList
    Public g_htHOLoginIDs As New Hashtable
    Public g_slClientsForBranches As New SortedList

    Public g_slClientsForSummary As New SortedList
    Public g_slRMClients As New SortedList
    Public g_slRiskyclientReqHO As New ArrayList
    Public g_slClientReportReqHO As New ArrayList

    Public g_alClientVersion As ArrayList = Nothing
    Public g_iExtDay As Integer = 15

    ''This variable is used to stor all risky client

    Public g_AllRiskyClients(3) As RiskyClientRes
    ''' <summary>
    ''' Each of these timers is switched off by its Elapsed handler while the work runs. It is
    ''' switched back on afterwards, together with the matching g_bis...Complete flag, on success
    ''' and on error alike.
    ''' </summary>
    Public g_tmrRiskyClients As Timers.Timer
    Public g_tmrAlerts2Clients As Timers.Timer
    Public g_tmrRiskyClientsComm As Timers.Timer

    Public g_tmrClientReport As Timers.Timer
    ''' <summary>
    ''' Has a single slot, which PopulateClientReports replaces on every client-report tick.
    ''' </summary>
    Public g_AllClientReports(0) As ClientReportRes

    Public g_ProductName As String = System.Windows.Forms.Application.ProductName.Trim
    Public g_ProductVersion As String = System.Windows.Forms.Application.ProductVersion.Trim

    Public g_ofrmCreateMaalFodoFile As New frmCreateMaalFodo()

    Public g_bIsNewVersionReleased As Boolean
    Public g_lngNewVersionReleasedDate As Long
    Public g_objfrmSendMsgAll As New frmSendMsg()
    Public g_htNotifier As Hashtable
    Public g_ofrmProcess As frmProcess
    Public g_status As String
    Public g_bisAutoSpanRunning As Boolean = False

    Public WithEvents objfrmtradesimport As New frmTradesImport()

    Public WithEvents g_oFrmServer As frmxHawkEyeServer

    Public WithEvents g_oMDIRiskPert As MDIRiskPert

    Public WithEvents g_ofrmScripMastImp As frmScripMastImport
    Public WithEvents g_ofrmexport As FrmExport
    Public WithEvents g_ofrmLogin As New frmServerLogin
    Public WithEvents g_ofrmAboutUs As New frmAboutUs
    Public WithEvents g_ofrmServerStatus As New frmServerStatus()
    Public WithEvents g_ofrmBODProcess As frmBODProcess
    Public WithEvents g_ofrmQuerySol As frmQuerySolution
    Public WithEvents g_ofrmServerLog As New frmLog
    Public WithEvents g_ofrmErrorLog As New frmLog
    Public WithEvents g_oFrmCPU As Form1
    Public WithEvents g_ofrmFNOSettlementRate As frmFNOSettlementRate
    Public g_bSentClientReport As Boolean = False
    Public g_oNotifier As clsxNotifier()
    Public g_oNotifierTest As clsxNotifier

    Public g_oAlert As clsxAlert()
    Public g_oAlertTest As clsxAlert

    Public g_oAutoSaveTime As clsxAutoSaveUpdate()
    Public g_oAutoSaveTimeTest As clsxAutoSaveUpdate
    Public g_bSendSpanDetails As Boolean

    Public g_htClientMapeedIpDetails As New Hashtable
    Public g_htClientMappedEntityDetails As New Hashtable
    Public g_AutoSaveTime As New Hashtable

    Public g_dtEntityMaster As New DataTable
    Public g_dtBranchID As New DataTable
    Public g_objLic As New clsxLicence
    Public g_bgnorelicence As Boolean
    ''' <summary>
    ''' Built from g_sConnStr, which is declared earlier and so already holds its value when this
    ''' initialiser runs.
    ''' </summary>
    Public g_oDAL As New clsDAL(g_sConnStr)
    Public g_dorlalixtimefordualreport As Integer
    Public g_dorlalixtimetrue As String = "False"
    Public g_AutoFOSettlement As Integer

    ''' <summary>
    ''' These are busy flags for the four timer handlers. True means no run is in progress; a tick
    ''' that arrives while its flag is False does nothing.
    ''' </summary>
    Public g_bisSentComplete As Boolean = True
    Public g_bisAlertsSentComplete As Boolean = True
    Public g_bisClientSentComplete As Boolean = True
    Public g_bisSentCompleteCom As Boolean = True

    ''' <summary>
    ''' Reuses the login form unless it was never created or has been closed and disposed. In that
    ''' case a fresh one replaces it, because a disposed form can't be shown again.
    ''' </summary>
    Public Sub ShowLoginForm()
        Try
            ' Check whether the server object is nothing or disposed, recreate it
            If (IsNothing(g_ofrmLogin) = True OrElse _
                   g_ofrmLogin.IsDisposed = True) Then
                g_ofrmLogin = New frmServerLogin
            End If

            ' Open/ show the server
            g_ofrmLogin.Show()
        Catch ex As System.Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' mdlCommon.ErrorLog written with the qualifier binds to this module: it writes through
    ''' ClassLibrary's error log.
    ''' </summary>
    Public Sub ErrorLog(ByVal ex As Exception)
        ClassLibrary.mdlCommon.ErrorLog(ex)
    End Sub

    Public Sub ErrorLog(ByVal sMsg As String)
        ClassLibrary.mdlCommon.ErrorLog(sMsg)
    End Sub

    ''' <summary>
    ''' Hands the rows of dt to the procedure in one parameter, as the XML that DataTable.WriteXml
    ''' writes (one element per row, named after dt.TableName).
    ''' </summary>
    Public Sub SaveThruXML(ByVal dt As DataTable, ByVal sProcName As String, ByVal sParamName As String)
        Try
            Dim sw As New IO.StringWriter
            ' For a table outside a DataSet, WriteXml wraps the rows in a DocumentElement root
            ' with one element per row, named after the table, holding one child per column. No
            ' schema is written, so the procedure must already know the column names. A table with
            ' an empty TableName makes WriteXml throw; that is logged and nothing reaches the
            ' database.
            dt.WriteXml(sw)
            Dim oADO As New clsADO
            oADO.BuildNewSQLCommand(sProcName)
            ' The whole XML text goes in as one NVarChar input parameter, named by sParamName, and
            ' the procedure runs against g_sConnStr.
            oADO.AddParameterToSQLCommand(SqlDbType.NVarChar, sParamName, sw.ToString, ParameterDirection.Input)
            oADO.ExecuteStoredProcedure(g_sConnStr)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Recolours only the form's direct children. Buttons get their own opaque colour, and labels,
    ''' panels, group boxes and check boxes take the form's back colour. Controls nested inside a
    ''' panel or group box keep their colour, and other control types are left as they are.
    ''' </summary>
    Public Sub ColorForm(ByRef frm As Form)
        Try
            ' We can change the form color from the below line
            frm.BackColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(240, Byte), Integer), _
                                            CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))

            For Each objControl As Control In frm.Controls
                If TypeOf (objControl) Is Button Then
                    objControl.BackColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(190, Byte), Integer), _
                            CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))

                ElseIf TypeOf (objControl) Is Label Or TypeOf (objControl) Is Panel Or TypeOf (objControl) Is GroupBox _
                        Or TypeOf (objControl) Is CheckBox Then
                    objControl.BackColor = frm.BackColor
                End If
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' This is the Elapsed handler for g_tmrRiskyClients. A System.Timers.Timer raises Elapsed on a
    ''' pool thread, so a slow run could meet the next tick; the flag plus the disabled timer keep
    ''' one run at a time. Both are restored in the Catch too, because otherwise a single failure
    ''' would stop the timer for good.
    ''' </summary>
    Public Sub PopulateAndSendRiskyClientDetails(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)

        Try
            If g_bisSentComplete = True Then
                g_bisSentComplete = False
                g_tmrRiskyClients.Enabled = False

                ' update global variable
                PopulateRiskyClients()

                ' Now send it to all clients connected
                ProcessRiskyClientRequest(-1, MessageCodes.SendRiskyClients)
                g_tmrRiskyClients.Enabled = True
                g_bisSentComplete = True
            End If
        Catch ex As Exception
            ErrorLog(ex)
            g_tmrRiskyClients.Enabled = True
            g_bisSentComplete = True
        End Try
    End Sub

    Public Sub PopulateAndSendAlerts2Clients(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            If g_bisAlertsSentComplete = True Then
                g_bisAlertsSentComplete = False
                g_tmrAlerts2Clients.Enabled = False

                ' CreatendSendAlert acts only on MCX, so every tick of this timer asks for the MCX
                ' alerts.
                CreatendSendAlert(eUploadType.MCX)
                g_tmrAlerts2Clients.Enabled = True
                g_bisAlertsSentComplete = True
            End If
        Catch ex As Exception
            ErrorLog(ex)
            g_tmrAlerts2Clients.Enabled = True
            g_bisAlertsSentComplete = True
        End Try
    End Sub

#Region " Create xHawkEye Alerts On the server and then Send them to All Alert Configured Users "
    ''' <summary>
    ''' Asks the business layer whether alerts are due. On success it renames up to four tables of
    ''' the returned DataSet by position, so receivers can find them by name, and sends the set to
    ''' every connected user. With fewer tables, only those present are renamed.
    ''' </summary>
    Public Sub CreatendSendAlert(ByVal UploadType As eUploadType)
        Try
            Select Case UploadType
                Case eUploadType.MCX
                    Dim odAL As New clsBusLogic(g_sConnStr)

                    ' Check whether we need to create and send the alerts to clients or not
                    Dim oFuncResp As New FuncResponse
                    ' When bStatus is False, nothing is sent on this call.
                    oFuncResp = odAL.CheckndCreateAlert()

                    If oFuncResp.bStatus = True Then
                        Dim dtList As DataSet
                        dtList = CType(oFuncResp.oRetObject, DataSet)
                        If dtList.Tables.Count >= 1 Then
                            dtList.Tables(0).TableName = "EmailSettings"
                        End If
                        If dtList.Tables.Count >= 2 Then
                            dtList.Tables(1).TableName = "MArginAlerts"
                        End If
                        If dtList.Tables.Count >= 3 Then
                            dtList.Tables(2).TableName = "TMOIAlerts"
                        End If
                        If dtList.Tables.Count >= 4 Then
                            dtList.Tables(3).TableName = "ClientOIAlerts"
                        End If

                        'Send the alerts to All users
                        SenddT2AllHO(dtList, MessageCodes.SendAlert2ClientsDt)
                    End If
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Serialises the DataSet with ds2bytes and sends it in packets of at most 8000 bytes. Each
    ''' packet is wrapped in a ByteData carrying the total size, a sequence number from 0, the count
    ''' of valid bytes and a last-packet flag. For 20000 bytes, packets start at 0, 8000 and 16000
    ''' with 8000, 8000 and 4000 valid bytes; after the third, iStartIndex is 24000 &gt; 20000, so
    ''' SendComp is True. Content is always a full 8000-byte buffer, so receivers must use
    ''' NoOfBytes.
    ''' </summary>
    Private Sub SendDt2Client(ByVal iSocketID As Integer, ByVal dt As DataSet, ByVal MsgCd As MessageCodes)
        Try

            ' Send Data through send to socket
            Dim ofile As New clsWriteLog(System.Windows.Forms.Application.StartupPath & "\logs\LargeDtSend.txt")
            Dim sPath As String = System.Windows.Forms.Application.StartupPath

            ' A DataSet that is Nothing is reported to the client as a database error, and an
            ' empty result from ds2bytes as a compression error. In neither case are any packets
            ' sent.
            If Not dt Is Nothing Then
                Dim dSendRcv = New clsSendRecvDT
                Dim bCompressedData() As Byte
                bCompressedData = dSendRcv.ds2bytes(dt)
                If bCompressedData.Length > 0 Then
                    Dim iLen As Integer = bCompressedData.Length
                    Dim i As Integer = 0
                    Dim iStartIndex As Integer = 0
                    Dim bTotalData = bCompressedData
                    Dim ClsByDt = New ClassLibrary.mdlCommon.ByteData
                    ClsByDt.TotalSize = iLen
                    Do While iStartIndex <= bCompressedData.Length
                        Dim bPacket(0 To 7999) As Byte
                        ClsByDt.NoOfBytes = Math.Min(bPacket.Length, bCompressedData.Length - iStartIndex)
                        Array.Copy(bCompressedData, iStartIndex, bPacket, 0, ClsByDt.NoOfBytes)
                        ClsByDt.SeqNo = i
                        i = i + 1
                        iStartIndex = iStartIndex + 8000
                        ClsByDt.Content = bPacket
                        ClsByDt.SendComp = iStartIndex > bCompressedData.Length
                        ofile.Add(Now.ToString("HH:mm:ss.ffff") & "|" & ClsByDt.SeqNo & "," & bPacket.Length & "," & bCompressedData.Length)
                        ' Struct2Bytes flattens the packet structure before the socket send. Every
                        ' packet of one DataSet goes with the same MsgCd, and each one also adds a
                        ' line to LargeDtSend.txt.
                        mdlServer.SendMsg2Client(iSocketID, ClientServer.mdlCommon.Struct2Bytes(ClsByDt), MsgCd)

                    Loop

                Else
                    ErrorLog("Error in Compression : " & MsgCd)
                    mdlServer.SendErrorMsg(iSocketID, "Error in compression", MsgCd)

                End If
            Else
                mdlServer.SendErrorMsg(iSocketID, "Database Error", MsgCd)

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sends the same DataSet to each socket ID held as a value in g_slClients. SendDt2Client
    ''' serialises it again for every client.
    ''' </summary>
    Public Sub SenddT2AllHO(ByVal DT As DataSet, ByVal msgCd As MessageCodes)
        Try
            Dim i As Integer
            For i = 0 To g_slClients.Count - 1
                'Sending the Entitylist to All Selected Users
                SendDt2Client(CInt(g_slClients.GetByIndex(i)), DT, msgCd)
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds an AlertMsg from whichever of the Msg, Sound, Email and Popup columns the row's table
    ''' has; absent columns keep their defaults. Nothing is sent when Msg is empty, and in VB an
    ''' unset string compares equal to "", so a table without Msg sends nothing. Otherwise the alert
    ''' and a plain notification with the same text go to every connected user.
    ''' </summary>
    Private Sub SendAlert(ByVal dr As DataRow, ByVal UploadType As eUploadType)

        Try
            Dim AlertMsg As New AlertMsg

            If dr.Table.Columns.IndexOf("Msg") <> -1 Then
                AlertMsg.Msg = Conv2Str(dr("Msg"))
            End If
            If dr.Table.Columns.IndexOf("Sound") <> -1 Then
                AlertMsg._WithSound = Conv2Int(dr("Sound"))
            End If
            If dr.Table.Columns.IndexOf("Email") <> -1 Then
                AlertMsg._SendMail = Conv2Int(dr("Email"))
            End If
            If dr.Table.Columns.IndexOf("Popup") <> -1 Then
                AlertMsg._ShowPopup = Conv2Int(dr("Popup"))
            End If
            If AlertMsg.Msg <> "" Then
                'Sending Popup to All HO
                Senddata2AllHO(AlertMsg, MessageCodes.SendAlert2Clients)
                Senddata2AllHO(New stMessageAll With {.iMsgTyp = 1, .Msg = AlertMsg.Msg}, MessageCodes.SendNotification2Clients)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Uses the same guard pattern as the risky-client handler, with g_bisClientSentComplete and
    ''' g_tmrClientReport. It refreshes the single report slot, broadcasts it with socket -1, then
    ''' re-arms the timer.
    ''' </summary>
    Public Sub PopulateAndSendClientReportDetails(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)

        Try
            If g_bisClientSentComplete = True Then
                g_bisClientSentComplete = False
                g_tmrClientReport.Enabled = False
                ' update global variable
                PopulateClientReports()

                ' Now send it to all clients connected
                ProcessClientReportRequest(-1, MessageCodes.SendClientReports)
                g_tmrClientReport.Enabled = True
                g_bisClientSentComplete = True
            End If
        Catch ex As Exception
            ErrorLog(ex)
            g_tmrClientReport.Enabled = True
            g_bisClientSentComplete = True

        End Try
    End Sub

    ''' <summary>
    ''' Fills the equity slots 0 and 1; PopulateRiskyClientsComm fills the Comm slots on its own
    ''' timer. If the first call throws, both slots keep their old contents; if the second throws,
    ''' slot 0 is new and slot 1 is old.
    ''' </summary>
    Public Sub PopulateRiskyClients()
        Dim oDT As New DataTable
        Dim oFuncResp As FuncResponse
        Try
            oFuncResp = g_oBusLogic.GetRiskyClients("HighRisky", "Equity")
            g_AllRiskyClients(0) = CType(oFuncResp.oRetObject, RiskyClientRes)

            oFuncResp = g_oBusLogic.GetRiskyClients("LowRisky", "Equity")
            g_AllRiskyClients(1) = CType(oFuncResp.oRetObject, RiskyClientRes)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Sub PopulateClientReports()
        Dim oDT As New DataTable
        Dim oFuncResp As FuncResponse
        Try
            oFuncResp = g_oBusLogic.GetClientReports()
            g_AllClientReports(0) = CType(oFuncResp.oRetObject, ClientReportRes)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This is the Comm counterpart, with its own flag and timer, so equity and Comm runs don't
    ''' hold each other up. It still sends under MessageCodes.SendRiskyClients, but through
    ''' ProcessRiskyClientRequestComm.
    ''' </summary>
    Public Sub PopulateAndSendRiskyClientDetailsComm(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)

        Try
            If g_bisSentCompleteCom = True Then
                g_bisSentCompleteCom = False
                g_tmrRiskyClientsComm.Enabled = False
                ' update global variable
                PopulateRiskyClientsComm()

                ' Now send it to all clients connected
                ProcessRiskyClientRequestComm(-1, MessageCodes.SendRiskyClients)
                g_tmrRiskyClientsComm.Enabled = True
                g_bisSentCompleteCom = True
            End If
        Catch ex As Exception
            ErrorLog(ex)
            g_tmrRiskyClientsComm.Enabled = True
            g_bisSentCompleteCom = True

        End Try
    End Sub
    Public Sub PopulateRiskyClientsComm()
        Dim oDT As New DataTable
        Dim oFuncResp As FuncResponse
        Try
            oFuncResp = g_oBusLogic.GetRiskyClients("HighRisky", "Comm")
            g_AllRiskyClients(2) = CType(oFuncResp.oRetObject, RiskyClientRes)

            oFuncResp = g_oBusLogic.GetRiskyClients("LowRisky", "Comm")
            g_AllRiskyClients(3) = CType(oFuncResp.oRetObject, RiskyClientRes)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Prefixes the message with a timestamp in the form day/abbreviated month/four-digit year,
    ''' then a 12-hour time with four fractional-second digits and AM or PM. The line is then shown
    ''' on the server form. The optional message box shows the text without the timestamp, and
    ''' nothing is written to a file here.
    ''' </summary>
    Public Sub UpdateLog(ByVal Message As String, Optional ByVal DisplayMsg As Boolean = False)
        Try
            Dim sDate As String
            Dim sFormattedMsg As String
            sDate = Format(Now, "dd/MMM/yyyy hh:mm:ss:ffff tt")
            sFormattedMsg = sDate & ":" & Message

            If DisplayMsg = True Then
                MsgBox(Message)
            End If
            UpdateLogForm(sFormattedMsg)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing when g_oFrmServer doesn't exist. That is the case when LoadServer took the
    ''' ServerType "S" path, because only the other path creates the form. Add2Grid, UpdateGrid and
    ''' UpdateLoginLogs follow the same rule.
    ''' </summary>
    Public Sub UpdateLogForm(ByVal Message As String, Optional ByVal DisplayMsg As Boolean = False)
        Try
            Dim sFormattedMsg As String
            sFormattedMsg = Message

            If DisplayMsg = True Then
                MsgBox(sFormattedMsg)
            End If
            If IsNothing(g_oFrmServer) = False Then
                g_oFrmServer.UpdateFormLog(sFormattedMsg)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' This field is initialised once, so the date in sErrLogFileName is fixed at that moment. A
    ''' server running past midnight keeps writing to the first day's ServerLog file.
    ''' sCustomLogFileName further down also builds on sLogFolder.
    ''' </summary>
    Dim sLogFolder As String = System.Windows.Forms.Application.StartupPath & "\Logs"
    Dim sErrLogFileName As String = sLogFolder & "\" & "ServerLog" & Format(Now, "yyyyMMdd") & ".txt"
    ''' <summary>
    ''' Writes the message and a CRLF to the ServerLog file. It creates the Logs folder first so the
    ''' folder exists before the write.
    ''' </summary>
    Public Sub UpdateLogFile(ByVal Message As String)
        Try
            Dim oFileIO As New clsFileIO
            Dim sDate As String = Format(Now, "dd/MMM/yyyy hh:mm:ss:ffff tt")

            If System.IO.Directory.Exists(sLogFolder) = False Then
                System.IO.Directory.CreateDirectory(sLogFolder)
            End If

            oFileIO.WriteToFile(sErrLogFileName, Message + vbCrLf, False)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub Add2Grid(ByVal iSocketID As Integer)
        Try

            If IsNothing(g_oFrmServer) = False Then
                g_oFrmServer.Add2Grid(iSocketID)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub UpdateGrid(ByVal SocketId As Integer, ByVal Message As String, Optional ByVal UserId As String = "", _
                          Optional ByVal IPAdd As String = "", Optional ByVal VerNo As String = "")
        Try


            If IsNothing(g_oFrmServer) = False Then
                g_oFrmServer.UpdateGrid(SocketId, Message, UserId, IPAdd, VerNo)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub UpdateLoginLogs(ByVal SocketId As Integer, ByVal Message As String, ByVal UserId As String, _
                         ByVal IPAdd As String, Optional ByVal VerNo As String = "")
        Try


            If IsNothing(g_oFrmServer) = False Then
                g_oFrmServer.UpdateLoginLogs(SocketId, Message, UserId, IPAdd, VerNo)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Function GetFileVersion() As ArrayList
        Dim arlist As New ArrayList
        Try
            Dim info As System.Diagnostics.FileVersionInfo
            For iIndex As Integer = 0 To g_arrFileNames.Length - 1
                info = System.Diagnostics.FileVersionInfo.GetVersionInfo(g_sVersionFilePath + g_arrFileNames(iIndex))
                If Not info Is Nothing Then
                    arlist.Add(info.FileVersion & "|" & g_arrFileNames(iIndex))
                Else
                    Return Nothing
                End If
            Next
            Return arlist
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns CLng of a numeric string, which rounds halves to even: "12.5" gives 12 and "13.5"
    ''' gives 14. Anything IsNumeric rejects, such as "abc" or "", falls out without a Return, so
    ''' the result is 0.
    ''' </summary>
    Public Function Text2Long(ByVal sStr As String) As Long
        Try
            If IsNumeric(sStr) Then
                Return CLng(sStr)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Creates the MDI container again only if none exists or it was disposed, then shows it. For
    ''' client type "VEN" it also calls Connect2Pointer(True) every time it runs.
    ''' </summary>
    Public Sub ShowServerScreen()
        Try
            ' Check whether the server object is nothing or disposed, recreate it
            If (IsNothing(g_oMDIRiskPert) = True OrElse _
                   g_oMDIRiskPert.IsDisposed = True) Then
                g_oMDIRiskPert = New MDIRiskPert
            End If

            ' Open/ show the server
            g_oMDIRiskPert.Show()
            If gblVar.ClientType = "VEN" Then
                Connect2Pointer(True)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Needs g_oMDIRiskPert to exist, because the form becomes its MDI child and its dashboard menu
    ''' item is disabled so the dashboard isn't opened twice. If the container is Nothing, the
    ''' access throws and is only logged. The status form is then placed at x = 1070 on the top
    ''' edge.
    ''' </summary>
    Public Sub ShowSysDashBoard()
        Try
            If IsNothing(g_oFrmCPU) = False AndAlso Not (g_oFrmCPU.IsDisposed = True) Then
            Else
                g_oFrmCPU = New Form1
            End If
            g_oFrmCPU.MdiParent = g_oMDIRiskPert
            g_oMDIRiskPert.mnuHelp_SysInfoDasshBoard.Enabled = False
            g_oFrmCPU.Show()

            g_ofrmServerStatus.Location = New Point(1070, 0)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Behaves as a single-shot timer: MyTimer_Elapsed stops it after each tick.
    ''' runtimerforsatelfno, the download retry and the empty-file retry each start it with a fresh
    ''' interval.
    ''' </summary>
    Public WithEvents MyTimer As New System.Timers.Timer
    ''' <summary>
    ''' Its interval comes from the dorlalixdualreport config key. Its Elapsed handler serves every
    ''' qualifying row of g_slClientsdorlalixdualreport.
    ''' </summary>
    Public WithEvents tDorlalixDualRepUsers As New Timers.Timer

    ''' <summary>
    ''' The timer setup runs on its own thread, so the caller returns at once.
    ''' </summary>
    Public Sub rundorlalixdualreporttimmer1()
        Try
            Dim Thread As New System.Threading.Thread(AddressOf rundorlalixdualreporttimmer)
            Thread.Start()

        Catch ex As Exception
            ErrorLog(ex)

        End Try
    End Sub
    Public Sub rundorlalixdualreporttimmer()
        Try

            tDorlalixDualRepUsers.Stop()
            ' The interval for the dual-report timer is read from the config key
            ' dorlalixdualreport, in milliseconds. A missing value leaves the timer stopped, and a
            ' non-numeric value throws in CInt and is logged.
            If g_oUserINFO.ReadValue("dorlalixdualreport") <> "" Then
                ' A value such as "60000" gives a tick every 60 seconds. The same number is kept
                ' in g_dorlalixtimefordualreport so the Elapsed handler can restore it when it
                ' restarts the timer.
                Dim dorlalixduraltime As Integer = CInt(g_oUserINFO.ReadValue("dorlalixdualreport"))
                tDorlalixDualRepUsers.Interval = dorlalixduraltime
                g_dorlalixtimefordualreport = dorlalixduraltime
                tDorlalixDualRepUsers.Start()
                ' g_dorlalixtimetrue is a String holding "True" or "False", not a Boolean.
                g_dorlalixtimetrue = "True"
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' For each row with an empty Filter1, both the upper request and the thread request go to that
    ''' row's socket, with its Percentage, LoginID, Amount and ONOFFFILTER values. A SocketID that
    ''' CInt can't convert throws, and the remaining rows wait for the next tick.
    ''' </summary>
    Private Sub dorlalixdualreport_Elapsed(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs) Handles tDorlalixDualRepUsers.Elapsed
        Try
            Dim test As Integer = 0
            Try
                If (g_slClientsdorlalixdualreport.Rows.Count < 0) Then
                    tDorlalixDualRepUsers.Stop()
                    Exit Sub
                End If
            Catch ex As Exception
                tDorlalixDualRepUsers.Stop()
            End Try
            For sorti As Integer = 0 To g_slClientsdorlalixdualreport.Rows.Count - 1
                Dim iSocketId As Integer = CInt(g_slClientsdorlalixdualreport.Rows(sorti)("SocketID"))
                If g_slClientsdorlalixdualreport.Rows(sorti)("Filter1").ToString = "" Then
                    ProcessDorlalixDualReqRequestupper(Nothing, iSocketId, MessageCodes.SendDorlalixdualreport, g_slClientsdorlalixdualreport.Rows(sorti)("Percentage"), g_slClientsdorlalixdualreport.Rows(sorti)("LoginID"), g_slClientsdorlalixdualreport.Rows(sorti)("Amount"), g_slClientsdorlalixdualreport.Rows(sorti)("ONOFFFILTER"))
                End If
                If g_slClientsdorlalixdualreport.Rows(sorti)("Filter1").ToString = "" Then
                    mdlReq_Dorlalix.ProcessDorlalixDualReqRequestthread(Nothing, iSocketId, MessageCodes.SendDorlalixdualreportthread, g_slClientsdorlalixdualreport.Rows(sorti)("Percentage"), g_slClientsdorlalixdualreport.Rows(sorti)("LoginID"), g_slClientsdorlalixdualreport.Rows(sorti)("Amount"), g_slClientsdorlalixdualreport.Rows(sorti)("ONOFFFILTER"))

                End If

            Next

            ' AutoReset is on by default, so after a normal tick the timer is still enabled and
            ' this restart is skipped. It only matters if something stopped the timer.
            If tDorlalixDualRepUsers.Enabled = False Then
                tDorlalixDualRepUsers.Interval = g_dorlalixtimefordualreport
                tDorlalixDualRepUsers.Start()

            End If
        Catch ex As Exception
            ' Restarting in the Catch keeps the schedule alive after an error in one row.
            tDorlalixDualRepUsers.Interval = g_dorlalixtimefordualreport
            tDorlalixDualRepUsers.Start()

            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Runs the same loop as the dual-report Elapsed handler, once, on demand, without touching the
    ''' timer.
    ''' </summary>
    Public Sub dorlalixdualsmsbtnupdate()

        Try
            For sorti As Integer = 0 To g_slClientsdorlalixdualreport.Rows.Count - 1
                Dim iSocketId As Integer = CInt(g_slClientsdorlalixdualreport.Rows(sorti)("SocketID"))
                If g_slClientsdorlalixdualreport.Rows(sorti)("Filter1").ToString = "" Then

                    ProcessDorlalixDualReqRequestupper(Nothing, iSocketId, MessageCodes.SendDorlalixdualreport, g_slClientsdorlalixdualreport.Rows(sorti)("Percentage"), g_slClientsdorlalixdualreport.Rows(sorti)("LoginID"), g_slClientsdorlalixdualreport.Rows(sorti)("Amount"), g_slClientsdorlalixdualreport.Rows(sorti)("ONOFFFILTER"))
                End If
                If g_slClientsdorlalixdualreport.Rows(sorti)("Filter1").ToString = "" Then
                    mdlReq_Dorlalix.ProcessDorlalixDualReqRequestthread(Nothing, iSocketId, MessageCodes.SendDorlalixdualreportthread, g_slClientsdorlalixdualreport.Rows(sorti)("Percentage"), g_slClientsdorlalixdualreport.Rows(sorti)("LoginID"), g_slClientsdorlalixdualreport.Rows(sorti)("Amount"), g_slClientsdorlalixdualreport.Rows(sorti)("ONOFFFILTER"))

                End If
            Next

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Runs only when AutoFOSettlement is set in the config. It schedules the settlement-rate
    ''' download for 16:00 using hours and minutes only. At 10:30 the interval is 57,600,000 −
    ''' (36,000,000 + 1,800,000) = 19,800,000 ms, which is 5.5 hours. Seconds are ignored, so a
    ''' start at 10:30:45 fires at 16:00:45. From 16:01 on the interval is negative, and the
    ''' download starts at once on its own thread.
    ''' </summary>
    Public Sub runtimerforsatelfno()
        Try
            If Not g_oUserINFO.ReadValue("AutoFOSettlement") = "" Then

                Dim hour As Integer
                Dim minute As Integer

                Dim now As Date = System.DateTime.Now
                hour = now.Hour
                minute = now.Minute

                Dim interval As Double = (16 * 60 * 60 * 1000) - (hour * 60 * 60 * 1000 + minute * 60 * 1000)

                If interval < 0 Then
                    Dim Thread As New System.Threading.Thread(AddressOf nsefnodownloadfile)
                    Thread.Start()
                    MyTimer.Stop()
                Else
                    MyTimer.Interval = CInt(interval)
                    MyTimer.Start()
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared between download and upload: nsefnodownloadfile sets it, and nsefnofileupload and
    ''' UpdateStatus read it. A second download started before the first finishes overwrites it.
    ''' </summary>
    Private sDownloadPath As String
    ''' <summary>
    ''' A fresh WebClient is created per download. WithEvents wires DownloadFileCompleted, and
    ''' setting the field to Nothing in the handler unhooks that client.
    ''' </summary>
    Private WithEvents m_WebClient As Net.WebClient

    ''' <summary>
    ''' Starts the import on its own thread without looking at e.Error. nsefnofileupload itself
    ''' handles a file that is absent or empty.
    ''' </summary>
    Public Sub m_WebClient_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles m_WebClient.DownloadFileCompleted
        Try

            Dim Thread As New System.Threading.Thread(AddressOf nsefnofileupload)
            Thread.Start()
            m_WebClient = Nothing
        Catch ex As Exception
            ErrorLog(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Imports the downloaded settlement-rate CSV. The first line is read and dropped as a header,
    ''' and the table is emptied. Each later non-blank line is split on commas and mapped to the
    ''' table's columns by position. The rows are then bulk-copied and Proc_settlementratebase is
    ''' run, followed by a message box and a status refresh.
    ''' </summary>
    Public Sub nsefnofileupload()
        Try

            Dim data() As String
            Dim data1() As String
            Dim ObjADO As New clsADO
            Dim line As String
            Dim coloumns As String = ""
            Dim blockCounter As Long = 0
            ' Without the file, nothing happens and no retry is scheduled.
            If System.IO.File.Exists(sDownloadPath) Then
                Using sr As System.IO.StreamReader = System.IO.File.OpenText(sDownloadPath)
                    line = sr.ReadLine()
                    ' In VB, comparing a string with Nothing treats Nothing as "". So this branch
                    ' handles both an empty file and a blank first line: it retries in five
                    ' minutes until 16:45 and stops after that.
                    If line = Nothing Then
                        ' Retrying stops once the time is past 16:45. Otherwise the file is
                        ' polled again in five minutes.
                        If (System.DateTime.Now.Hour = 16 And System.DateTime.Now.Minute > 45) OrElse System.DateTime.Now.Hour > 16 Then

                            Exit Sub
                        Else
                            ' Polls again in 300,000 ms. MyTimer_Elapsed runs the whole download
                            ' again, not just this read.
                            MyTimer.Interval = 5 * 60 * 1000
                            MyTimer.Start()

                            Exit Sub

                        End If
                    End If



                    ' Every existing row is removed before the new file's rows are read in, so
                    ' afterwards the table holds only this file's data.
                    ObjADO.ExecuteNonQuery("DELETE FROM settlementratebase", g_sConnStr)

                    ' WHERE 1=0 returns no rows, only the column schema, so dt starts empty with
                    ' the database's column order.
                    Dim sqlqry = "SELECT * FROM settlementratebase WITH(NOLOCK) WHERE 1=0"
                    Dim dt As Data.DataTable
                    dt = ObjADO.GetDataTable(sqlqry, g_sConnStr)
                    dt.TableName = "settlementratebase"
                    ' Builds "col1,col2,..." from that schema. Field i of each CSV line goes into
                    ' column i: for example, the line "X,10.5" fills the first two columns and
                    ' leaves the rest DBNull.
                    For i As Integer = 0 To dt.Columns.Count - 1
                        If i = 0 Then
                            coloumns = dt.Columns(i).ColumnName
                        Else
                            coloumns = coloumns & "," & dt.Columns(i).ColumnName
                        End If
                    Next

                    Dim defaultData = "Col"
                    Dim dr As Data.DataRow

                    line = sr.ReadLine()
                    Dim iCount As Integer = If(String.IsNullOrEmpty(line), 1, sr.BaseStream.Length \ line.Length \ 500 + 1)
                    While Not line Is Nothing
                        If line <> "" Then
                            data = Split(line, ",")
                            data1 = Split(coloumns, ",")
                            dr = dt.NewRow
                            For index As Integer = 0 To data.Length - 1

                                dr(data1(index)) = data(index)
                            Next
                            dt.Rows.Add(dr)
                        End If
                        line = sr.ReadLine()
                    End While
                    ' With no data lines, nothing is copied and the procedure doesn't run, but the
                    ' message box and status update after the Using block still happen.
                    If dt.Rows.Count > 0 Then

                        ' Rows go in through bulk copy first, and then Proc_settlementratebase
                        ' runs over the freshly loaded table.
                        ObjADO.BulkCopy(dt, "settlementratebase", g_sConnStr, 300, 500)
                        ObjADO.BuildNewSQLCommand("Proc_settlementratebase")
                        ObjADO.ExecuteStoredProcedure(g_sConnStr)
                        dt.Clear()
                        sr.Close()
                    End If


                End Using
                MsgBox("NSEFNO Settlement Rate Updated")
                UpdateStatus(sDownloadPath)
            Else
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the settlement status on g_ofrmServerStatus. When g_ofrmFNOSettlementRate is open,
    ''' it labels that form with the file name after the last backslash; "...\Downloads\rates.csv"
    ''' gives "rates.csv Uploaded.". Because it is called from worker threads, it re-enters itself
    ''' through dg_UpdateStatus on each form's UI thread, since WinForms controls may only be
    ''' touched from the thread that created them.
    ''' </summary>
    Public Sub UpdateStatus(ByVal path As String)
        Try
            If g_ofrmServerStatus.InvokeRequired = True Then
                Dim d As New dg_UpdateStatus(AddressOf UpdateStatus)
                g_ofrmServerStatus.Invoke(d, New Object() {path})
            Else
                If Not g_ofrmServerStatus Is Nothing AndAlso Not (g_ofrmServerStatus.IsDisposed = True) Then
                    g_ofrmServerStatus.populateFOSettlementStatus()

                End If
            End If
            If Not g_ofrmFNOSettlementRate Is Nothing AndAlso Not (g_ofrmFNOSettlementRate.IsDisposed = True) Then
                If g_ofrmFNOSettlementRate.InvokeRequired = True Then
                    Dim d As New dg_UpdateStatus(AddressOf UpdateStatus)
                    g_ofrmFNOSettlementRate.Invoke(d, New Object() {path})
                Else
                    If Not g_ofrmFNOSettlementRate Is Nothing AndAlso Not (g_ofrmFNOSettlementRate.IsDisposed = True) Then
                        g_ofrmFNOSettlementRate.LBLFO.Text = path.Substring(path.LastIndexOf("\") + 1) & " Uploaded."
                        g_ofrmFNOSettlementRate.LBLFO.ForeColor = Color.Blue
                    End If
                End If
            End If


        Catch ex As Exception

            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Takes the source address from the webadd column of the first row returned by
    ''' proc_getsettlement. It keeps the text after the last '/' as the file name, so
    ''' ".../files/rates.csv" gives "rates.csv", and saves the download under StartupPath\Downloads.
    ''' The download is asynchronous, and DownloadFileCompleted then starts the import. No row makes
    ''' Rows(0) throw, which the Catch turns into a retry.
    ''' </summary>
    Public Sub nsefnodownloadfile()
        Try
            Dim ObjADO As New clsADO

            ObjADO.BuildNewSQLCommand("proc_getsettlement")
            Dim objdt As Data.DataTable

            objdt = ObjADO.GetDataTableFromSP(g_sConnStr)

            m_WebClient = New Net.WebClient

            Dim urlADD As String
            urlADD = objdt.Rows(0).Item("webadd")
            Dim fileName As String = urlADD.Substring(urlADD.LastIndexOf("/") + 1, urlADD.Length - urlADD.LastIndexOf("/") - 1)
            sDownloadPath = (Application.StartupPath & "\Downloads\") + fileName

            ' The webadd value must be an absolute address; otherwise New Uri throws and the retry
            ' path runs.
            Dim url As New System.Uri(objdt.Rows(0).Item("webadd"))
            With m_WebClient
                .Headers.Add(Net.HttpRequestHeader.Accept, "*/*")
                .Headers.Add(Net.HttpRequestHeader.UserAgent, "Mozilla/4.0")
                .Headers.Add(Net.HttpRequestHeader.ContentType, "application/txt")


                .DownloadFileAsync(url, sDownloadPath) ' async call to avoid ui freeze
            End With
        Catch ex As Exception
            ' After an error, retries stop once the time is past 16:45. Before that the download
            ' is tried again in five minutes.
            If (System.DateTime.Now.Hour = 16 And System.DateTime.Now.Minute > 45) OrElse System.DateTime.Now.Hour > 16 Then

                Exit Sub
            End If
            ' The retry goes through MyTimer, whose Elapsed handler calls this method again on a
            ' new thread.
            MyTimer.Interval = 5 * 60 * 1000
            MyTimer.Start()
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each tick starts one download thread and stops the timer. The timer fires again only when a
    ''' retry path or runtimerforsatelfno starts it.
    ''' </summary>
    Private Sub MyTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles MyTimer.Elapsed

        Try
            Dim Thread As New System.Threading.Thread(AddressOf nsefnodownloadfile)
            Thread.Start()
            If System.DateTime.Now.Hour >= 16 And System.DateTime.Now.Minute > 45 Then

                MyTimer.Stop()

                Exit Sub
            End If

            MyTimer.Stop()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Needs g_oMDIRiskPert to exist. It sets the expiry (tomorrow when the licence is ignored,
    ''' otherwise the licence's expiry, both through D2N), hides every menu, then brings back only
    ''' File and Exit, and applies Menuactive for client type UNI. It then either offers Connect DB
    ''' for ServerType "S" or opens frmxHawkEyeServer as an MDI child. Only the second path creates
    ''' the form that the log and grid helpers write to.
    ''' </summary>
    Public Sub LoadServer()
        Try
            If g_bgnorelicence Then
                gblVar.DTExpiry = D2N(DateAdd(DateInterval.Day, 1, Now))
            Else
                gblVar.DTExpiry = D2N(g_objLic.Expiry)
            End If
            g_oMDIRiskPert.ChangeAllMenuState(False)
            g_oMDIRiskPert.mnuFile.Visible = True
            g_oMDIRiskPert.mnuFile_Exit.Visible = True
            g_oMDIRiskPert.mnuFile.Enabled = True
            g_oMDIRiskPert.mnuFile_Exit.Enabled = True

            If gblVar.ClientType = "UNI" Then
                Menuactive()
            End If

            If gblVar.ServerType = "S" Then
                g_oMDIRiskPert.mnuFile_ConnectDB.Visible = True
                g_oMDIRiskPert.mnuFile_ConnectDB.Enabled = True

            Else

                'Display All the Screens
                If Not IsNothing(g_oFrmServer) AndAlso Not (g_oFrmServer.IsDisposed = True) Then
                Else
                    g_oFrmServer = New frmxHawkEyeServer
                End If

                g_oFrmServer.MdiParent = g_oMDIRiskPert

                ' Open/show the screen
                g_oFrmServer.Show()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Later assignments win where an item is set twice. For ServerType "S", four extra menus are
    ''' hidden first. The rest applies to every server type, and two menu captions are renamed at
    ''' the end.
    ''' </summary>
    Private Sub Menuactive()

        Try
            If Not IsNothing(g_oMDIRiskPert) Then
                With g_oMDIRiskPert
                    If gblVar.ServerType = "S" Then
                        .mnuMast_LDFileImport.Visible = False
                        .mnuFile_DBProc.Visible = False
                        .mnuMast_SPANImport_NSEFNO.Visible = False
                        .mnuTrans.Visible = False
                    End If

                    .mnuMast_AdDelModClBnk.Visible = True
                    .mnuTrans_ReloadCategory.Visible = True
                    .mnuMaalPhodo_Offline.Visible = True
                    .mnuMaalPhodo_CreateMaalFodoFile.Visible = True
                    .mnuFile_MornProc.Visible = False
                    .mnuFile_Holding.Visible = False
                    .mnuFile_DailyImport.Visible = False
                    .mnuFile_MonthlyImport.Visible = False
                    .mnuFile_Online_Proc.Visible = False
                    .mnuFile_DailyImport.Visible = False
                    .mnuMast_SPANImport_NSECurr.Visible = False
                    .mnuMast_AdDelModClBnk.Visible = True
                    .mnuTrans_TradesNDProc.Visible = False
                    .mnuTrans_TradesCU.Visible = False
                    .mnuTrans_TradesMX.Visible = False
                    .mnuTrans_TradesDX.Visible = False
                    .mnuTrans_ReloadCategory.Visible = True
                    .mnuTrans_ReloadCategory_ACatReload.Visible = True
                    .mnuTrans_ReloadCategory_ZCatReload.Visible = True
                    .mnuDER_FileDlyImport.Visible = True
                    .mnuDER_ImportFiles.Visible = True
                    .mnuDER_MgnPro.Visible = True
                    .mnuDER_MgnRep.Visible = True

                    .mnuMaalPhodo_Online.Visible = True
                    .mnuMaalPhodo_Offline.Visible = True
                    .mnuMaalPhodo_CreateMaalFodoFile.Visible = True

                    .mnuFile_MornProc.Text = "End of day process"
                    .mnuMaalPhodo.Text = "Square Off"
                End With
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Opens a new import form as an MDI child on every call, titled from sInfo; "X" gives "X Data
    ''' File" and "X Import". The menu is disabled first and handed to the form through MDIMenuItem,
    ''' and nothing here enables it again.
    ''' </summary>
    Public Sub DispFileImpScripMast(ByRef mnu As ToolStripMenuItem, ByVal sSegment As String, ByVal sInfo As String, _
                    ByVal sGroupName As String, ByVal sFileType As String, Optional ByVal bAutoLoad As Boolean = False)
        Try
            ' Assign Global Form Object to Display on MDI 
            g_ofrmScripMastImp = New frmScripMastImport(sSegment, sGroupName, sFileType, bAutoLoad)

            ' Disable Menu to avoid double Click 
            mnu.Enabled = False

            ' Display the Data File Import Form
            With g_ofrmScripMastImp
                .MdiParent = g_oMDIRiskPert
                .Label1.Text = sInfo & " Data File"
                .Text = sInfo & " Import"
                ' Assign the object to its Menu
                .MDIMenuItem = mnu

                ' Display the Form 
                .Show()
            End With

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Works like DispFileImpScripMast but for export, and the menu stays enabled. Each click puts
    ''' another form into g_ofrmexport while earlier ones stay open.
    ''' </summary>
    Public Sub DispFileExport(ByRef mnu As ToolStripMenuItem, ByVal sSegment As String, ByVal sInfo As String, _
                   ByVal sGroupName As String, ByVal sFileType As String, Optional ByVal bAutoLoad As Boolean = False)
        Try
            ' Assign Global Form Object to Display on MDI 
            g_ofrmexport = New FrmExport(sSegment, sGroupName, sFileType, bAutoLoad)


            ' Display the Data File Import Form
            With g_ofrmexport
                .MdiParent = g_oMDIRiskPert
                .Label1.Text = sInfo & " Data File"
                .Text = sInfo & " Export"
                ' Assign the object to its Menu
                .MDIMenuItem = mnu

                ' Display the Form 
                .Show()
            End With

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns "" when the column is missing or the value is DBNull; otherwise it returns the value
    ''' converted to String. A conversion error is logged and also gives "".
    ''' </summary>
    Public Function getStrDataIFColExists(ByVal dr As DataRow, ByVal sColName As String) As String
        Try
            ' If Table Does not have that column Return 0
            If Not (dr.Table.Columns.IndexOf(sColName) = -1) Then
                ' Check whether col value is Not Blank i.e DBNULL
                ' If DBnull Return 0 else return value
                If Not (dr.Item(sColName).Equals(DBNull.Value)) Then
                    Return dr.Item(sColName)
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Returns 0 for a missing column or for a value whose text is blank, which covers DBNull
    ''' because its ToString is empty. Otherwise it converts the value to Long, so "7" gives 7. Text
    ''' such as "abc" throws, is logged and gives 0.
    ''' </summary>
    Public Function getNumDataIFColExists(ByVal dr As DataRow, ByVal sColName As String) As Long
        Try
            ' If Table Does not have that column Return 0
            If Not (dr.Table.Columns.IndexOf(sColName) = -1) Then
                ' Check whether col value is Not Blank i.e DBNULL
                ' If DBnull Return 0 else return value
                If Not (dr.Item(sColName).ToString.Trim = "") Then
                    Return dr.Item(sColName)
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Scales the value by 100 before the implicit conversion to Long, which rounds halves to even:
    ''' 2.5 gives 250, and 0.125 becomes 12.5, stored as 12. A blank value or missing column gives
    ''' 0.
    ''' </summary>
    Public Function getNumDataIFColExistsDBL(ByVal dr As DataRow, ByVal sColName As String) As Long
        Try
            ' If Table Does not have that column Return 0
            If Not (dr.Table.Columns.IndexOf(sColName) = -1) Then
                ' Check whether col value is Not Blank i.e DBNULL
                ' If DBnull Return 0 else return value
                If Not (dr.Item(sColName).ToString.Trim = "") Then
                    Return CDbl(dr.Item(sColName)) * 100
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Uses the same checks but returns a Decimal, so "3.25" gives 3.25 with no scaling.
    ''' </summary>
    Public Function getDecDataIFColExists(ByVal dr As DataRow, ByVal sColName As String) As Decimal
        Try
            ' If Table Does not have that column Return 0
            If Not (dr.Table.Columns.IndexOf(sColName) = -1) Then
                ' Check whether col value is Not Blank i.e DBNULL
                ' If DBnull Return 0 else return value
                If Not (dr.Item(sColName).ToString.Trim = "") Then
                    Return dr.Item(sColName)
                Else
                    Return 0.0
                End If
            Else
                Return 0.0
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Returns True when at least one client accepted the message. It returns False when there are
    ''' no clients or every send failed, and also when an exception ends the loop, because the
    ''' function then falls out without a Return.
    ''' </summary>
    Public Function SendMsg2All(ByVal stMsgAll As stMessageAll) As Boolean
        Try
            If g_slClients.Count > 0 Then
                Dim bSent As Boolean = False
                For i As Integer = 0 To g_slClients.Count - 1
                    ' SendData2Clients reports whether this one send worked. A failure for one
                    ' client doesn't stop the loop.
                    If SendData2Clients(stMsgAll, MessageCodes.SendMsg, g_slClients.GetByIndex(i)) Then
                        bSent = True
                    End If
                Next
                Return bSent
            Else
                Return False
            End If

        Catch ex As Exception
            ErrorLog(ex)

        End Try

    End Function

#Region "   Code For AutoProcessing of Spans "

    ''' <summary>
    ''' Holds one auto-process object per segment. StartAutoProcess replaces these objects, and the
    ''' WithEvents handlers below react to their SpanDownloaded and xAutoProcessClosed events.
    ''' Assigning a new object to a WithEvents variable unhooks the old object's events.
    ''' </summary>
    Public WithEvents g_oClsAutoProcessNSEFNO As xAutoProcess.clsAutoProcess
    Public WithEvents g_oClsAutoProcessNSECURR As xAutoProcess.clsAutoProcess
    Public WithEvents g_oClsAutoProcessMCXComm As xAutoProcess.clsAutoProcess
    Public WithEvents g_oClsAutoProcessMCXCURR As xAutoProcess.clsAutoProcess
    Public WithEvents g_oClsAutoProcessNCDEX As xAutoProcess.clsAutoProcess
    Public WithEvents g_oClsAutoProcessNSECOMM As xAutoProcess.clsAutoProcess
    Public WithEvents g_oClsAutoProcessBSECOMM As xAutoProcess.clsAutoProcess
    Public WithEvents g_oClsAutoProcessBSECURR As xAutoProcess.clsAutoProcess

    ''' <summary>
    ''' Chooses the object first by the segment code string, then by seg for NSECOMM and BSECOMM, so
    ''' one call can start two objects if both match. "SC" and "SC1" share g_oClsAutoProcessNSECURR,
    ''' so after starting both only the newer object's events are handled. Each object gets the
    ''' code, seg, connection string and the MDI container.
    ''' </summary>
    Public Sub StartAutoProcess(ByVal sSegment As String, ByVal seg As Custom.ExchSegment)
        Try

            Select Case sSegment
                Case "SN"

                    g_oClsAutoProcessNSEFNO = New xAutoProcess.clsAutoProcess
                    With g_oClsAutoProcessNSEFNO
                        .Segment = sSegment
                        .Seg = seg
                        .m_sConStr = g_sConnStr
                        .StartAutoProcess(g_oMDIRiskPert)
                    End With
                Case "SC"

                    g_oClsAutoProcessNSECURR = New xAutoProcess.clsAutoProcess
                    With g_oClsAutoProcessNSECURR
                        .Segment = sSegment
                        .Seg = seg
                        .m_sConStr = g_sConnStr
                        .StartAutoProcess(g_oMDIRiskPert)
                    End With
                Case "SC1"

                    g_oClsAutoProcessNSECURR = New xAutoProcess.clsAutoProcess
                    With g_oClsAutoProcessNSECURR
                        .Segment = sSegment
                        .Seg = seg
                        .m_sConStr = g_sConnStr
                        .StartAutoProcess(g_oMDIRiskPert)
                    End With
                Case "MC"

                    g_oClsAutoProcessMCXComm = New xAutoProcess.clsAutoProcess
                    With g_oClsAutoProcessMCXComm
                        .Segment = sSegment
                        .Seg = seg
                        .m_sConStr = g_sConnStr
                        .StartAutoProcess(g_oMDIRiskPert)
                    End With

                Case "TX"

                    g_oClsAutoProcessMCXCURR = New xAutoProcess.clsAutoProcess
                    With g_oClsAutoProcessMCXCURR
                        .Segment = sSegment
                        .Seg = seg
                        .m_sConStr = g_sConnStr
                        .StartAutoProcess(g_oMDIRiskPert)
                    End With

                Case "NX"

                    g_oClsAutoProcessNCDEX = New xAutoProcess.clsAutoProcess
                    With g_oClsAutoProcessNCDEX
                        .Segment = sSegment
                        .Seg = seg
                        .m_sConStr = g_sConnStr
                        .StartAutoProcess(g_oMDIRiskPert)
                    End With

                Case "NX"

                    g_oClsAutoProcessNCDEX = New xAutoProcess.clsAutoProcess
                    With g_oClsAutoProcessNCDEX
                        .Segment = sSegment
                        .Seg = seg
                        .m_sConStr = g_sConnStr
                        .StartAutoProcess(g_oMDIRiskPert)
                    End With
                Case "NX"

                    g_oClsAutoProcessNCDEX = New xAutoProcess.clsAutoProcess
                    With g_oClsAutoProcessNCDEX
                        .Segment = sSegment
                        .Seg = seg
                        .m_sConStr = g_sConnStr
                        .StartAutoProcess(g_oMDIRiskPert)
                    End With
                Case "BU"

                    g_oClsAutoProcessBSECURR = New xAutoProcess.clsAutoProcess
                    With g_oClsAutoProcessBSECURR
                        .Segment = sSegment
                        .Seg = seg
                        .m_sConStr = g_sConnStr
                        .StartAutoProcess(g_oMDIRiskPert)
                    End With
            End Select
            Select Case seg
                Case Custom.ExchSegment.NSECOMM
                    g_oClsAutoProcessNSECOMM = New xAutoProcess.clsAutoProcess
                    With g_oClsAutoProcessNSECOMM
                        .Segment = sSegment
                        .Seg = seg
                        .m_sConStr = g_sConnStr
                        .StartAutoProcess(g_oMDIRiskPert)
                    End With
                Case Custom.ExchSegment.BSECOMM
                    g_oClsAutoProcessBSECOMM = New xAutoProcess.clsAutoProcess
                    With g_oClsAutoProcessBSECOMM
                        .Segment = sSegment
                        .Seg = seg
                        .m_sConStr = g_sConnStr
                        .StartAutoProcess(g_oMDIRiskPert)
                    End With

            End Select
            ' Passing False disables the matching auto-upload menus. The xAutoProcessClosed
            ' handlers call EnableDisableMenus again with True.
            EnableDisableMenus(sSegment, seg, False)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Finds menu items from the code string for SN, SC, MC, TX and NX, and from seg for NSECOMM
    ''' and BSECOMM. Any other code, such as SC1 or BU, changes no item keyed by string.
    ''' </summary>
    Private Sub EnableDisableMenus(ByVal sSegment As String, ByVal seg As Custom.ExchSegment, ByVal bState As Boolean)
        Try

            Select Case sSegment
                Case "SN"
                    g_oMDIRiskPert.mnuTools_AutoUploadSPAN_NSEFNO.Enabled = bState
                Case "SC"
                    g_oMDIRiskPert.mnuTools_AutoUploadSPAN_NSECURR.Enabled = bState
                Case "MC"
                    g_oMDIRiskPert.mnuTools_AutoUploadSPAN_MCX_COMM.Enabled = bState
                Case "TX"
                    g_oMDIRiskPert.mnuTools_AutoUploadSPAN_MCXCURR.Enabled = bState
                Case "NX"
                    g_oMDIRiskPert.mnuTools_AutoUploadSPAN_NCDEX.Enabled = bState
            End Select
            Select Case seg
                Case Custom.ExchSegment.NSECOMM
                    g_oMDIRiskPert.mnuTools_AutoUploadSPAN_NSECOMM.Enabled = bState
                Case Custom.ExchSegment.BSECOMM
                    g_oMDIRiskPert.mnuTools_AutoUploadSPAN_BSECOMM.Enabled = bState
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Logs the upload start before handing the file to the reader. Of the SpanDownloaded handlers,
    ''' only the NSEFNO, NSECOMM and BSECOMM ones write this log line.
    ''' </summary>
    Private Sub g_oClsAutoProcessNSEFNO_SpanDownloaded(ByVal sFilePath As String, ByVal Segment As String, ByVal seg As Custom.ExchSegment) Handles g_oClsAutoProcessNSEFNO.SpanDownloaded
        Try
            xAutoProcess.mdlCommon1.MaintainLog("Span Upload Started")
            ' Start the Span Reading Process
            StartReadingSpan(sFilePath, Segment, g_sConnStr, seg)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub g_oClsAutoProcessNSECURR_SpanDownloaded(ByVal sFilePath As String, ByVal Segment As String, ByVal seg As Custom.ExchSegment) Handles g_oClsAutoProcessNSECURR.SpanDownloaded
        Try
            StartReadingSpan(sFilePath, Segment, g_sConnStr, seg)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub g_oClsAutoProcessMCXComm_SpanDownloaded(ByVal sFilePath As String, ByVal Segment As String, ByVal seg As Custom.ExchSegment) Handles g_oClsAutoProcessMCXComm.SpanDownloaded
        Try
            StartReadingSpan(sFilePath, Segment, g_sConnStr, seg)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub g_oClsAutoProcessMCXCURR_SpanDownloaded(ByVal sFilePath As String, ByVal Segment As String, ByVal seg As Custom.ExchSegment) Handles g_oClsAutoProcessMCXCURR.SpanDownloaded
        Try
            StartReadingSpan(sFilePath, Segment, g_sConnStr, seg)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub g_oClsAutoProcessNCDEX_SpanDownloaded(ByVal sFilePath As String, ByVal Segment As String, ByVal seg As Custom.ExchSegment) Handles g_oClsAutoProcessNCDEX.SpanDownloaded
        Try
            StartReadingSpan(sFilePath, Segment, g_sConnStr, seg)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Gives the file to a new clsReadSpan and runs its reading on a thread-pool thread, so the
    ''' event handler returns at once. "SC1" is passed on as "SC", so both codes are read the same
    ''' way; seg is passed unchanged.
    ''' </summary>
    Private Sub StartReadingSpan(ByVal sFilePath As String, ByVal Segment As String, ByVal sConStr As String, ByVal seg As Custom.ExchSegment)
        Try
            Dim oclsReadSpn As clsReadSpan

            oclsReadSpn = New clsReadSpan
            With oclsReadSpn
                .ConStr = sConStr
                .FilePath = sFilePath
                If Segment = "SC1" Then Segment = "SC"
                .Segment = Segment
                .Seg = seg
                ' AddressOf .StartReadingSpan binds to this oclsReadSpn instance, so each queued
                ' item reads with its own file path, segment and connection string.
                Threading.ThreadPool.QueueUserWorkItem(AddressOf .StartReadingSpan)
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Re-enables the menus that StartAutoProcess disabled for this object once its window closes.
    ''' </summary>
    Private Sub g_oClsAutoProcessNSEFNO_xAutoProcessClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles g_oClsAutoProcessNSEFNO.xAutoProcessClosed
        Try
            EnableDisableMenus("SN", Custom.ExchSegment.NSEFNO, True)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub g_oClsAutoProcessMCXComm_xAutoProcessClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles g_oClsAutoProcessMCXComm.xAutoProcessClosed
        Try
            EnableDisableMenus("MC", Custom.ExchSegment.MCXComm, True)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub g_oClsAutoProcessMCXCURR_xAutoProcessClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles g_oClsAutoProcessMCXCURR.xAutoProcessClosed
        Try
            EnableDisableMenus("TX", Custom.ExchSegment.MCXCurr, True)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub g_oClsAutoProcessNSECURR_xAutoProcessClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles g_oClsAutoProcessNSECURR.xAutoProcessClosed
        Try
            EnableDisableMenus("SC", Custom.ExchSegment.NSECurr, True)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub g_oClsAutoProcessNCDEX_xAutoProcessClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles g_oClsAutoProcessNCDEX.xAutoProcessClosed
        Try
            EnableDisableMenus("NX", Custom.ExchSegment.NCDEX, True)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub g_oClsAutoProcessNSECOMM_SpanDownloaded(ByVal sFilePath As String, ByVal Segment As String, ByVal seg As Custom.ExchSegment) Handles g_oClsAutoProcessNSECOMM.SpanDownloaded
        Try
            xAutoProcess.mdlCommon1.MaintainLog("Span Upload Started")
            ' Start the Span Reading Process
            StartReadingSpan(sFilePath, Segment, g_sConnStr, seg)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub g_oClsAutoProcessNSECOMM_xAutoProcessClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles g_oClsAutoProcessNSECOMM.xAutoProcessClosed
        Try
            ' "NG" matches no case in the code-string Select, so only the seg case re-enables the
            ' NSECOMM menu.
            EnableDisableMenus("NG", Custom.ExchSegment.NSECOMM, True)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub g_oClsAutoProcessBSECOMM_xAutoProcessClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles g_oClsAutoProcessBSECOMM.xAutoProcessClosed
        Try
            EnableDisableMenus("BM", Custom.ExchSegment.BSECOMM, True)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub g_oClsAutoProcessBSECOMM_SpanDownloaded(ByVal sFilePath As String, ByVal Segment As String, ByVal seg As Custom.ExchSegment) Handles g_oClsAutoProcessBSECOMM.SpanDownloaded
        Try
            xAutoProcess.mdlCommon1.MaintainLog("Span Upload Started")
            ' Start the Span Reading Process
            StartReadingSpan(sFilePath, Segment, g_sConnStr, seg)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub g_oClsAutoProcessBSECURR_SpanDownloaded(ByVal sFilePath As String, ByVal Segment As String, ByVal seg As Custom.ExchSegment) Handles g_oClsAutoProcessBSECURR.SpanDownloaded
        Try
            StartReadingSpan(sFilePath, Segment, g_sConnStr, seg)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub g_oClsAutoProcessBSECURR_xAutoProcessClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles g_oClsAutoProcessBSECURR.xAutoProcessClosed
        Try
            EnableDisableMenus("BU", Custom.ExchSegment.BSECOMM, True)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Looks the login up in g_slClients by its upper-case form, gets its socket from GetSocketId
    ''' and runs the full logout. A blank ID, or one that isn't logged in, only shows a message box.
    ''' </summary>
    Public Sub LogoutUser(ByVal sLoginId As String)
        Try

            If sLoginId.Trim <> "" Then
                If g_slClients.Contains(sLoginId.ToUpper) Then
                    Dim iSocketid As Integer = GetSocketId(sLoginId.ToUpper)
                    PerformLogout(iSocketid, sLoginId)
                Else
                    MsgBox(" User is not logged in, please check login id")
                End If
            Else
                MsgBox(" Please enter proper Login ID")
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Drops the user's entity mappings, records the logout in the grid and the login log, tells
    ''' the client it is disconnected, then removes it from the pointer clients. PerformLogoutClient
    ''' below skips the login log and the disconnect notice, and calls Removeclient instead.
    ''' </summary>
    Public Sub PerformLogout(ByVal iSocketid As Integer, ByVal sLoginid As String)
        Try
            ' Update the Grid Log
            ' Make that user loggged in status to false
            RemoveEntityClients(sLoginid, iSocketid)
            UpdateGrid(iSocketid, "Log Out Request", "", "")
            UpdateLoginLogs(iSocketid, "Logout", sLoginid, "")
            'Send Client Disconnected to that particular Client
            ClientDisConnected(iSocketid)
            ' Remove User From the Entity slClients
            RemovePointerClient(iSocketid)
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Checks an import file name against what each table expects and returns True for a match; on
    ''' a mismatch, the user may choose to upload anyway. Names that embed a date use the previous
    ''' working day and the first TMCode for the segment, while other tables check only a prefix.
    ''' Unlisted tables go to Proc_CheckFileImport. Any exception, such as Substring on a name
    ''' shorter than the checked prefix, is logged and returns False without asking.
    ''' </summary>
    Public Function ValidateFilename(ByVal sFilename As String, ByVal sTablename As String, _
                                        Optional ByVal sFileType As String = "") As Boolean

        Dim bIsValid As Boolean = False
        Try

            Dim date1 As DateTime
            Dim Yesterday As String
            Dim YesterdayYMD As String
            Dim lastDayOfMonth As Integer
            Dim iDay As Integer

            Dim dt As New DataTable
            Dim oADO As New clsADO
            Dim tmCode As String = ""
            Dim anotherDate As DateTime
            date1 = DateTime.Now

            Dim strDate As String = ""
            ' On a Monday the reference day is three days back, the Friday; on any other day it is
            ' one day back. "Mon" is compared with the current culture's abbreviated day name, so
            ' this depends on a culture that uses English day names.
            strDate = date1.ToString("ddd")

            If strDate = "Mon" AndAlso (sTablename.ToUpper = "PS03MCX" OrElse sTablename.ToUpper = "PS03NCDEX") Then
                anotherDate = date1.AddDays(-3)
            ElseIf strDate = "Mon" Then
                anotherDate = date1.AddDays(-3)
            Else
                anotherDate = date1.AddDays(-1)
            End If

            lastDayOfMonth = System.DateTime.DaysInMonth(anotherDate.Year, anotherDate.Month)

            If (anotherDate.Day > lastDayOfMonth OrElse anotherDate.Day < 1) Then
                iDay = lastDayOfMonth
                anotherDate = New DateTime(anotherDate.Year, anotherDate.Month, anotherDate.Day)
            End If

            ' Two forms of the same day feed the expected names. PS03BSEFNO, PS03MCX and
            ' PS03MCXCURR use yyyyMMdd, while PS03, PS03CURRENCY and the NCDEX tables use
            ' ddMMyyyy.
            YesterdayYMD = anotherDate.ToString("yyyyMMdd")


            Yesterday = anotherDate.ToString("ddMMyyyy")
            If sTablename.ToUpper = "PS03" Then
                Dim sSQL As String

                ' Only the first row is used. With no row, tmCode stays "" and the expected name
                ' becomes F_PS03__ followed by the date.
                sSQL = "Select TMCode from TradingMemberCodeMaster where Segment='EQUITY'"

                With oADO
                    dt = .GetDataTable(sSQL, g_sConnStr)
                    If Not (IsNothing(dt)) AndAlso (dt.Rows.Count > 0) Then
                        tmCode = dt.Rows(0)("TMcode").ToString
                    End If
                End With


                ' The comparison is exact. With tmCode 12345, the only name accepted is
                ' F_PS03_12345_, then the ddMMyyyy day, then .CSV.
                If sFilename <> ("F_PS03_" & tmCode & "_" & Yesterday & ".CSV") Then
                    bIsValid = False
                Else
                    bIsValid = True
                End If
            ElseIf sTablename.ToUpper = "PS03BSEFNO" Then
                Dim sSQL As String

                sSQL = "Select TMCode from TradingMemberCodeMaster where Segment='BSE'"

                With oADO
                    dt = .GetDataTable(sSQL, g_sConnStr)
                    If Not (IsNothing(dt)) AndAlso (dt.Rows.Count > 0) Then
                        tmCode = dt.Rows(0)("TMcode").ToString
                    End If
                End With


                ' Uses the yyyyMMdd day and expects the name to end in -01.CSV.
                If sFilename <> ("POCM_" & tmCode & "_" & YesterdayYMD & "-01.CSV") Then
                    bIsValid = False
                Else
                    bIsValid = True
                End If

            ElseIf sTablename.ToUpper = "FNOBHAV" Then

                ' Needs at least 15 characters: FO at positions 0 and 1, any nine characters, then
                ' BHAV at positions 11 to 14.
                If (sFilename.ToUpper.Substring(0, 2).Trim = "FO") AndAlso (sFilename.ToUpper.Substring(11, 4).Trim = "BHAV") Then
                    bIsValid = True
                Else
                    bIsValid = False
                End If

            ElseIf sTablename.ToUpper = "SN" Then
                ' The first six characters must be NSCCL followed by the dot.
                If (sFilename.ToUpper.Substring(0, 6).Trim = "NSCCL.") Then
                    bIsValid = True
                Else
                    bIsValid = False
                End If

            ElseIf sTablename.ToUpper = "PS03CURRENCY" Then

                Dim sSQL As String

                sSQL = "Select TMCode from TradingMemberCodeMaster where Segment='EQUITY'"

                With oADO
                    dt = .GetDataTable(sSQL, g_sConnStr)
                    If Not (IsNothing(dt)) AndAlso (dt.Rows.Count > 0) Then
                        tmCode = dt.Rows(0)("TMcode").ToString
                    End If
                End With


                ' Accepts either the X_PS03_ or the CUR_PS03_ form with the same code and day.
                If sFilename <> ("X_PS03_" & tmCode & "_" & Yesterday & ".CSV") And sFilename <> ("CUR_PS03_" & tmCode & "_" & Yesterday & ".CSV") Then
                    bIsValid = False
                Else
                    bIsValid = True
                End If
            ElseIf sTablename.ToUpper = "CURRBHAV" Then
                ' Needs at least 12 characters to take this prefix.
                If (sFilename.ToUpper.Substring(0, 12).Trim = "CDSETT_PRCE_") Then
                    bIsValid = True
                Else
                    bIsValid = False
                End If
            ElseIf sTablename.ToUpper = "SC" Then
                ' Substring(0, 8) is evaluated first, so a name shorter than eight characters
                ' throws before the seven-character NSCCL_X test.
                If (sFilename.ToUpper.Substring(0, 8).Trim = "NSCCL_IX" OrElse sFilename.ToUpper.Substring(0, 7).Trim = "NSCCL_X") Then
                    bIsValid = True
                Else
                    bIsValid = False
                End If
            ElseIf sTablename.ToUpper = "NSEBHAV" Then
                If (sFilename.ToUpper.Substring(0, 2).Trim = "PD") Then
                    bIsValid = True
                Else
                    bIsValid = False
                End If
            ElseIf sTablename.ToUpper = "VARMARGIN" Then
                If (sFilename.ToUpper.Substring(0, 7).Trim = "C_VAR1_") Then
                    bIsValid = True
                Else
                    bIsValid = False
                End If
            ElseIf sTablename.ToUpper = "BSEBHAV" Then
                If (sFilename.ToUpper.Substring(0, 2).Trim = "CP") OrElse sFilename.ToUpper.Substring(0, 2).Trim = "EQ" Then
                    bIsValid = True
                Else
                    bIsValid = False
                End If
            ElseIf sTablename.ToUpper = "VARMARGINBSE" Then
                If (sFilename.ToUpper.Substring(0, 3).Trim = "VAR") Then
                    bIsValid = True
                Else
                    bIsValid = False
                End If

            ElseIf sTablename.ToUpper = "PS03MCX" Then
                Dim sSQL As String

                sSQL = "Select TMCode from TradingMemberCodeMaster where Segment='MCX'"

                With oADO
                    dt = .GetDataTable(sSQL, g_sConnStr)
                    If Not (IsNothing(dt)) AndAlso (dt.Rows.Count > 0) Then
                        tmCode = dt.Rows(0)("TMcode").ToString
                    End If
                End With


                ' The expected suffix here is written as lowercase .csv, unlike the other PS03
                ' patterns.
                If sFilename <> ("MCX_POSITION_" & tmCode & "_" & YesterdayYMD & ".csv") Then
                    bIsValid = False
                Else
                    bIsValid = True
                End If

            ElseIf sTablename.ToUpper = "PS03MCXCURR" Then
                Dim sSQL As String

                sSQL = "Select TMCode from TradingMemberCodeMaster where Segment='MCXCurr'"

                With oADO
                    dt = .GetDataTable(sSQL, g_sConnStr)
                    If Not (IsNothing(dt)) AndAlso (dt.Rows.Count > 0) Then
                        tmCode = dt.Rows(0)("TMcode").ToString
                    End If
                End With

                If sFilename <> ("MCX-SX_POSITION_" & tmCode & "_" & YesterdayYMD & ".csv") Then
                    bIsValid = False
                Else
                    bIsValid = True
                End If

            ElseIf sTablename.ToUpper = "MC" Then
                If (sFilename.ToUpper.Substring(0, 3).Trim = "MCX") Then
                    bIsValid = True
                Else
                    bIsValid = False
                End If
            ElseIf sTablename.ToUpper = "PS03NCDEX" OrElse sTablename.ToUpper = "PS06BASE_NCDEX" Then
                Dim sSQL As String

                sSQL = "Select TMCode from TradingMemberCodeMaster where Segment='NCDEX' or seg =6"
                With oADO
                    dt = .GetDataTable(sSQL, g_sConnStr)
                    If Not (IsNothing(dt)) AndAlso (dt.Rows.Count > 0) Then
                        tmCode = dt.Rows(0)("TMcode").ToString
                    End If
                End With

                ' One query serves both NCDEX tables. The table name then picks the PS03 or PS06
                ' pattern.
                If sTablename.ToUpper = "PS03NCDEX" Then
                    If sFilename <> ("NCDEX_PS03_" & tmCode & "_" & Yesterday & ".CSV") Then
                        bIsValid = False
                    Else
                        bIsValid = True
                    End If
                End If
                If sTablename.ToUpper = "PS06BASE_NCDEX" Then
                    If sFilename <> ("NCDEX_PS06_" & tmCode & "_" & Yesterday & ".CSV") Then
                        bIsValid = False
                    Else
                        bIsValid = True
                    End If
                End If

            ElseIf sTablename.ToUpper = "NX" Then
                ' This is a Contains test, not a prefix test, so BMS_RA or BMS_RPF_ anywhere in
                ' the name passes.
                If sFilename.ToUpper.Contains("BMS_RA") OrElse sFilename.ToUpper.Contains("BMS_RPF_") Then
                    bIsValid = True
                Else
                    bIsValid = False
                End If
            Else
                Const sSPName As String = "Proc_CheckFileImport"
                ' Without the procedure, every remaining table passes at once and no prompt is
                ' shown. With it, ISValid in the first returned row decides.
                If CheckStoredProcedureExists(sSPName, g_sConnStr) = True Then
                    Dim clsADO As New clsADO
                    With clsADO
                        .BuildNewSQLCommand(sSPName)
                        .AddParameterToSQLCommand(SqlDbType.VarChar, "@FileName", sFilename.Trim, ParameterDirection.Input)
                        .AddParameterToSQLCommand(SqlDbType.VarChar, "@TableName", sTablename.Trim, ParameterDirection.Input)
                        .AddParameterToSQLCommand(SqlDbType.VarChar, "@FileType", sFileType.Trim, ParameterDirection.Input)

                        ' Lets Get The DataTable And Check the NO of Rows
                        dt = .GetDataTableFromSP(g_sConnStr)
                        bIsValid = CType(dt.Rows(0)("ISValid"), Boolean)
                    End With
                Else
                    Return True
                End If
            End If

            ' Only a mismatch reaches the prompt; answering Yes uploads anyway.
            If bIsValid = False Then
                If MsgBox("File Name Seems To be Wrong...Still want to UploadFile ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Upload FileName Error") = MsgBoxResult.Yes Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return bIsValid
            End If


        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Sends a type-1 stMessageAll to each socket ID in g_slHOUsers. Senddata2AllHO, by contrast,
    ''' walks g_slClients.
    ''' </summary>
    Public Sub SendNotification(ByVal sMsg As String)
        Try
            Dim stMsgAll As New stMessageAll
            stMsgAll.iMsgTyp = 1
            stMsgAll.Msg = sMsg

            For index As Integer = 0 To g_slHOUsers.Count - 1
                SendData2Clients(stMsgAll, MessageCodes.SendNotification2Clients, g_slHOUsers.GetByIndex(index))
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Sends the payload to every socket ID held in g_slClients, not to g_slHOUsers.
    ''' </summary>
    Public Sub Senddata2AllHO(ByVal DataPayLoad As Object, ByVal msgCd As MessageCodes)
        Try
            Dim i As Integer
            For i = 0 To g_slClients.Count - 1
                'Sending the Entitylist to All Selected Users
                SendData2Clients(DataPayLoad, msgCd, g_slClients.GetByIndex(i))
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Looks the name up among procedures (type 'P') in sysobjects, passing it as a parameter. The
    ''' first row read returns True. No row, or an error, falls out of the function, which yields
    ''' False. The Using blocks close the reader and the connection on every path.
    ''' </summary>
    Private Function CheckStoredProcedureExists(ByVal proc As String, ByVal g_sScripConnStr As String) As Boolean

        Try

            Dim query As String
            Dim sqlComm As SqlClient.SqlCommand
            Dim sqlconnection As SqlClient.SqlConnection
            Dim sqlDR As SqlClient.SqlDataReader
            query = "select * from sysobjects where type='P' and name= @name"
            Dim bExist As Boolean = False
            sqlconnection = New SqlClient.SqlConnection(g_sScripConnStr)
            Using sqlconnection
                sqlconnection.Open()
                sqlComm = New SqlClient.SqlCommand(query, sqlconnection)
                sqlComm.Parameters.AddWithValue("@name", proc)

                sqlDR = sqlComm.ExecuteReader()
                Using sqlDR
                    While sqlDR.Read()
                        bExist = True
                        Return bExist
                    End While
                End Using
            End Using

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Function
    ''' <summary>
    ''' The Object parameter matches a timer or thread-pool callback. Errors here go to a message
    ''' box, not to the error log.
    ''' </summary>
    Public Sub CleanUpLogs(ByVal state As Object)
        Try
            CleanUpErrLogs("ErrLog")
            CleanUpErrLogs("ServerLog")
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes each file in StartupPath\logs whose full path contains the prefix and that was last
    ''' written five or more days ago or is larger than 1 MB. GetFileSize returns megabytes, so
    ''' 1,572,864 bytes gives 1.5. The match uses IndexOf on the whole path, so the prefix may
    ''' appear anywhere in it.
    ''' </summary>
    Private Sub CleanUpErrLogs(ByVal sflnmStartsWith As String)
        Dim sLogFolder As String
        Dim FileNames As String()
        Dim j As Integer
        Dim LogDate As DateTime
        Try
            sLogFolder = System.Windows.Forms.Application.StartupPath & "\logs"
            With My.Computer.FileSystem
                If Not (.DirectoryExists(sLogFolder)) Then
                    .CreateDirectory(sLogFolder)
                End If
                LogDate = Today

                FileNames = System.IO.Directory.GetFiles(sLogFolder)

                For j = 0 To FileNames.GetUpperBound(0)
                    If FileNames(j).IndexOf(sflnmStartsWith) <> -1 AndAlso _
                        (System.IO.File.GetLastWriteTime(FileNames(j)) <= Now.AddDays(-5) OrElse _
                        GetFileSize(FileNames(j)) > 1) Then
                        .DeleteFile(FileNames(j))
                    End If
                Next
            End With
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Divides the byte length by 1024 twice, so 1,048,576 bytes gives 1.0. An error is logged and
    ''' returns 0.
    ''' </summary>
    Private Function GetFileSize(ByVal MyFilePath As String) As Double
        Try
            Dim MyFile As New System.IO.FileInfo(MyFilePath)
            Return MyFile.Length / 1024 / 1024
        Catch ex As Exception
            ErrorLog(ex)
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Reads a DBF file into a DataTable named "DBF". The header and field descriptors are
    ''' marshalled straight from bytes into the packed structures, and the first record's values
    ''' choose the column types. Each record is then read whole and parsed field by field in
    ''' descriptor order, skipping records marked deleted. A missing file gives an empty table; any
    ''' error is logged and gives Nothing, with the reader closed in the Finally either way.
    ''' </summary>
    Public Function ReadDBF(ByVal dbfFile As String) As DataTable
        Dim exeTime As Long
        Dim dbfTable As DataTable
        Dim binReader As IO.BinaryReader
        Dim bytes() As Byte
        Dim handle As System.Runtime.InteropServices.GCHandle
        Dim header As DBFHeader
        Dim fields As ArrayList
        Dim fieldStream As IO.BinaryReader
        Dim fieldData As IO.BinaryReader
        Dim field As FieldDescriptor
        Dim column As DataColumn
        Dim record As DataRow
        Dim fieldValue As String
        Dim asOf As Long
        Dim loopCounter As Integer
        Dim fieldCounter As Integer
        Dim yr As String
        Dim mn As String
        Dim dy As String
        Dim dbfDate As Long
        Dim expDate As Long
        Dim tickDiff As Long
        Try
            asOf = DateTime.Now.Ticks
            dbfTable = New DataTable
            If Not IO.File.Exists(dbfFile) Then
                Return dbfTable
            End If
            binReader = Nothing
            Try
                ' The Finally closes this reader, and closing a BinaryReader also closes the file
                ' stream under it.
                binReader = New IO.BinaryReader(IO.File.OpenRead(dbfFile))

                ' Read in the header and get the field descriptors
                bytes = binReader.ReadBytes(Marshal.SizeOf(GetType(DBFHeader)))
                ' Pinning stops the garbage collector from moving the byte array while
                ' PtrToStructure copies from its address. Free must follow, or the array stays
                ' pinned.
                handle = System.Runtime.InteropServices.GCHandle.Alloc(bytes, System.Runtime.InteropServices.GCHandleType.Pinned)
                header = CType(Marshal.PtrToStructure(handle.AddrOfPinnedObject(), GetType(DBFHeader)), DBFHeader)
                handle.Free()
                fields = New ArrayList
                ' Byte 13 ends the descriptor list, and each pass reads one 32-byte descriptor.
                Do While 13 <> binReader.PeekChar()
                    bytes = binReader.ReadBytes(Marshal.SizeOf(GetType(FieldDescriptor)))
                    handle = System.Runtime.InteropServices.GCHandle.Alloc(bytes, System.Runtime.InteropServices.GCHandleType.Pinned)
                    fields.Add(CType(Marshal.PtrToStructure(handle.AddrOfPinnedObject(), GetType(FieldDescriptor)), FieldDescriptor))
                    handle.Free()
                Loop

                ' Starts one byte past headerLen so the first record's flag byte is skipped and
                ' its field values line up with the descriptors. These values only decide the
                ' column types.
                binReader.BaseStream.Seek(header.headerLen + 1, IO.SeekOrigin.Begin) 'Skip terminator

                bytes = binReader.ReadBytes(CInt(header.recordLen))
                fieldStream = New IO.BinaryReader(New IO.MemoryStream(bytes))
                column = Nothing
                For Each field In fields
                    fieldValue = System.Text.Encoding.ASCII.GetString(fieldStream.ReadBytes(field.fieldLen))

                    Select Case field.fieldType
                        Case "N"c
                            ' An N column becomes Decimal if the first record's value contains a
                            ' '.', and Integer otherwise. A first value of "   42" makes the whole
                            ' column Integer.
                            If fieldValue.IndexOf(".") > -1 Then
                                column = New DataColumn(field.fieldName, GetType(Decimal))
                            Else
                                column = New DataColumn(field.fieldName, GetType(Integer))
                            End If

                        Case "C"c

                            column = New DataColumn(field.fieldName, GetType(String))

                        Case "T"c

                            column = New DataColumn(field.fieldName, GetType(DateTime))

                        Case "D"c

                            column = New DataColumn(field.fieldName, GetType(DateTime))

                        Case "L"c

                            column = New DataColumn(field.fieldName, GetType(Boolean))

                        Case "F"c

                            column = New DataColumn(field.fieldName, GetType(Double))

                        Case "G"c

                            ' General: The OLE 2 object for the described field.

                    End Select

                    If field.fieldName <> "_NullFlags" Then dbfTable.Columns.Add(column)
                Next

                ' From here each record takes recordLen bytes. Records marked deleted are still
                ' read, and then passed over.
                binReader.BaseStream.Seek(header.headerLen, IO.SeekOrigin.Begin) 'Move to first record

                'Loop thru
                For loopCounter = 0 To header.numRecords - 1

                    'Read in the next row of data
                    bytes = binReader.ReadBytes(CInt(header.recordLen))
                    fieldStream = New IO.BinaryReader(New System.IO.MemoryStream(bytes))

                    'The first byte is a record type "flag" (sometimes called the deletion flag)
                    '  usually a space (hex 0x20) if the record is still current,
                    '  usually an asterisk (hex 0x2A) if the record has been "deleted"

                    If fieldStream.ReadChar = "*"c Then
                        ' The record has been marked as deleted
                        ' Don't return it in thise API
                        ' Advance to the next record
                    Else

                        'Create a new DataRow
                        fieldCounter = 0
                        record = dbfTable.NewRow

                        'Repeat for "fieldCount"
                        For Each field In fields

                            Select Case field.fieldType
                                Case "N"c
                                    fieldValue = System.Text.Encoding.ASCII.GetString(fieldStream.ReadBytes(field.fieldLen))
                                    ' IsNumber accepts digits with spaces and one '.'. A blank
                                    ' field therefore fails and is stored as 0.
                                    If IsNumber(fieldValue) Then
                                        If fieldValue.IndexOf(".") > -1 Then
                                            record(fieldCounter) = Decimal.Parse(fieldValue)
                                        Else
                                            ' Integer.Parse allows leading and trailing spaces by
                                            ' default, which is why space-padded values such as "
                                            ' 42" parse to 42.
                                            record(fieldCounter) = Integer.Parse(fieldValue)
                                        End If
                                    Else
                                        record(fieldCounter) = 0
                                    End If


                                Case "C"c

                                    ' C values keep their space padding; nothing is trimmed.
                                    record(fieldCounter) = System.Text.Encoding.ASCII.GetString(fieldStream.ReadBytes(field.fieldLen))

                                Case "D"c
                                    ' D fields hold yyyy, MM and dd as eight ASCII digits. A blank
                                    ' date fails IsNumber and stays DBNull, as does a year of 1900
                                    ' or less. An impossible month or day throws inside New
                                    ' DateTime, is logged, and the value stays DBNull.
                                    yr = System.Text.Encoding.ASCII.GetString(fieldStream.ReadBytes(4))
                                    mn = System.Text.Encoding.ASCII.GetString(fieldStream.ReadBytes(2))
                                    dy = System.Text.Encoding.ASCII.GetString(fieldStream.ReadBytes(2))
                                    record(fieldCounter) = DBNull.Value
                                    Try
                                        If IsNumber(yr) AndAlso IsNumber(mn) AndAlso IsNumber(dy) Then
                                            If Integer.Parse(yr) > 1900 Then
                                                record(fieldCounter) = New DateTime(Integer.Parse(yr), Integer.Parse(mn), Integer.Parse(dy))
                                            End If
                                        End If
                                    Catch ex As Exception
                                        ErrorLog(ex)
                                    End Try

                                Case "T"c
                                    ' T fields hold two Int32 values: a Julian day number, then
                                    ' milliseconds. Multiplying the milliseconds by 10,000 gives
                                    ' ticks, so 3,600,000 ms becomes 36,000,000,000 ticks, one
                                    ' hour added to that day's midnight.
                                    dbfDate = fieldStream.ReadInt32
                                    tickDiff = fieldStream.ReadInt32() * 10000L

                                    record(fieldCounter) = JulianToDateTime(dbfDate).AddTicks(tickDiff)

                                Case "L"c
                                    ' Reads a single byte. Only 'Y' gives True, and every other
                                    ' byte gives False.
                                    If ChrW(fieldStream.ReadByte) = "Y"c Then
                                        record(fieldCounter) = True
                                    Else
                                        record(fieldCounter) = False
                                    End If

                                Case "F"c
                                    fieldValue = System.Text.Encoding.ASCII.GetString(fieldStream.ReadBytes(field.fieldLen))
                                    If IsNumber(fieldValue) Then
                                        ' F fields follow the same IsNumber test as N fields but
                                        ' are always stored as Double, with 0.0 for a value that
                                        ' fails the test.
                                        record(fieldCounter) = Double.Parse(fieldValue)
                                    Else
                                        record(fieldCounter) = 0.0
                                    End If

                                Case "G"c

                                    ' General: The OLE 2 object for the described field.
                            End Select

                            fieldCounter += 1

                        Next

                        fieldStream.Close()

                        'Add the latest DataRow to the DataTable
                        dbfTable.Rows.Add(record)
                    End If

                Next

                exeTime = DateTime.Now.Ticks - asOf

                dbfTable.TableName = "DBF"
                Return dbfTable
            Catch ex As Exception
                Throw
            Finally
                If binReader IsNot Nothing Then
                    binReader.Close()
                End If
            End Try

        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Accepts only digits, spaces and '.', and needs at least one digit and at most one point. "
    ''' 12.50" passes; "1.2.3", "   " and "-5" fail. Nothing as input throws in ToCharArray, is
    ''' logged, and returns False.
    ''' </summary>
    Public Function IsNumber(ByVal numberString As String) As Boolean
        Try
            Dim charArray As Char() = numberString.ToCharArray()
            Dim numericDigits As Integer = 0
            Dim decimalPoints As Integer = 0
            Dim spaces As Integer = 0
            For Each c As Char In charArray
                If AscW(c) >= 48 AndAlso AscW(c) <= 57 Then  'if the char present in this number is a valid numeric digit from 0 to 9
                    numericDigits += 1
                ElseIf AscW(c) = 46 Then 'if the char present in this number is . (period)
                    decimalPoints += 1
                ElseIf AscW(c) = 32 Then 'if the char present in this number is empty space
                    spaces += 1
                Else
                    Return False
                End If
            Next c

            If numericDigits > 0 AndAlso decimalPoints < 2 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ErrorLog(ex)
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Turns a Julian day number into a Gregorian date using integer steps only. It shifts by
    ''' 68569, removes 400-year cycles of 146097 days, then years scaled by 1461001, then months
    ''' through the 80/2447 ratio, and rebuilds year, month and day. Every division is floored,
    ''' which keeps the steps exact. The result is midnight of that day.
    ''' </summary>
    Private Function JulianToDateTime(ByVal lJDN As Long) As DateTime

        ' ACCEPTS JULIAN DATE IN LONG FORMAT
        ' RETURNS THE GREGORIAN DATE in TYPE DATE format

        ' RESULTS ARE ONLY VALID FOR POSITIVE JULIAN DATES

        Dim dblJD As Double, dblJDN As Double

        Dim dblY As Double
        Dim dblM As Double
        Dim dblD As Double
        Dim dblI As Double
        Dim dblN As Double
        Dim dblJ As Double
        Dim dblK As Double

        dblJDN = Convert.ToDouble(lJDN)
        ' For day number 2451545, JD becomes 2520114 and N = 68. After removing cycles JD = 36465,
        ' I = 99, then JD = 337, J = 11, D = 1, K = 1, M = 1, and Y = 100*(68-49)+99+1 = 2000.
        dblJD = dblJDN + 68569
        dblN = Math.Floor((4 * dblJD) / 146097)
        dblJD = dblJD - Math.Floor(((146097 * dblN) + 3) / 4)
        dblI = Math.Floor(4000 * (dblJD + 1) / 1461001)
        dblJD = dblJD - Math.Floor(1461 * dblI / 4) + 31
        dblJ = Math.Floor((80 * dblJD) / 2447)
        dblD = dblJD - Math.Floor((2447 * dblJ) / 80)
        dblK = Math.Floor(dblJ / 11)
        dblM = dblJ + 2 - (12 * dblK)
        dblY = 100 * (dblN - 49) + dblI + dblK

        JulianToDateTime = New DateTime(Convert.ToInt32(dblY), _
                                        Convert.ToInt32(dblM), _
                                        Convert.ToInt32(dblD))

    End Function
    ''' <summary>
    ''' Proceeds when either a login ID or a positive socket ID is given. Only a blank ID together
    ''' with a socket ID of 0 or less is refused with a message. bStatus is whatever
    ''' PerformLogoutClient returns.
    ''' </summary>
    Public Function LogoutClient(ByVal sLoginId As String, ByVal iSocketID As Integer) As FuncResponse
        Dim funcres As New FuncResponse

        Try
            If Not (sLoginId.Trim = "" AndAlso iSocketID <= 0) Then
                funcres.bStatus = PerformLogoutClient(iSocketID, sLoginId)

            Else
                funcres.Msg = " Please Enter Proper Login ID"
                funcres.bStatus = False

            End If
        Catch ex As Exception
            ErrorLog(ex)
            funcres.bStatus = False

        End Try
        Return funcres
    End Function
    ''' <summary>
    ''' Drops the entity mappings, marks the grid, then removes the client by socket. Returns True
    ''' unless one of these throws.
    ''' </summary>
    Public Function PerformLogoutClient(ByVal iSocketid As Integer, ByVal sLoginid As String) As Boolean
        Try
            ' Update the Grid Log
            ' Make that user loggged in status to false
            RemoveEntityClients(sLoginid, iSocketid)
            UpdateGrid(iSocketid, "Log Out Request", "", "")
            Removeclient(iSocketid)
            Return True
        Catch ex As Exception
            ErrorLog(ex)
            Return False

        End Try

    End Function
    ''' <summary>
    ''' GetFileVersion reads every name in g_arrFileNames from this folder, in the array's order.
    ''' </summary>
    Public g_sVersionFilePath As String = System.Windows.Forms.Application.StartupPath & "\RequiredFiles\"
    Public g_arrFileNames() As String = {"xtb.dll", "ClientServer.dll", "ClassLibrary.dll", "MachineID.dll", _
                        "C1.Common.dll", "C1.Win.C1FlexGrid.dll", "zlib.dll", "xHawkEyeStructures.dll", "xHawkEyeClient.exe"}
    Public g_bReadOrderTrades As Boolean
    Private sCustomLogFolder As String = System.Windows.Forms.Application.StartupPath & "\Logs"

    ''' <summary>
    ''' Built from sLogFolder, which is declared further up. Module fields initialise in textual
    ''' order, so that field already holds its value here. Like the ServerLog name, the date is
    ''' fixed once at startup.
    ''' </summary>
    Private sCustomLogFileName As String = sLogFolder & "\" & "UserLog" & Format(Now, "yyyyMMdd") & ".txt"
    ''' <summary>
    ''' Appends a block to the UserLog file: the GetErrorLog details when an exception is given,
    ''' then " Extra : " and the text, then a dashed separator line. FileExists is True when the
    ''' file does not exist yet, and that value is what WriteToFile receives.
    ''' </summary>
    Public Sub WriteLog(ByVal sLogCont As String, Optional ByVal pex As System.Exception = Nothing)
        Try
            Dim oFileIO As New ClassLibrary.clsFileIO
            Dim sDate As String = Format(Now, "dd/MMM/yyyy hh:mm:ss:ffff tt")
            Dim FileExists As Boolean
            Dim FileAttrib As Microsoft.VisualBasic.FileAttribute

            If Not System.IO.Directory.Exists(sLogFolder) Then
                System.IO.Directory.CreateDirectory(sLogFolder)
            End If

            ' If File Does not exist Create a Log file and write it from beginning
            ' Else Append a Log File
            FileExists = Not (System.IO.File.Exists(sCustomLogFileName))
            If Not (FileExists) Then FileAttrib = CType(System.IO.File.GetAttributes(sCustomLogFileName), Microsoft.VisualBasic.FileAttribute)
            Dim sFormattedMsg As String = "-----------------------------------------"

            Dim sLog As String = ""
            If Not IsNothing(pex) Then
                sLog = sLog & GetErrorLog(pex) & vbCrLf
            End If

            sFormattedMsg = sLog & " Extra : " & sLogCont & vbCrLf & sFormattedMsg
            sFormattedMsg = sFormattedMsg & vbCrLf
            oFileIO.WriteToFile(sCustomLogFileName, sFormattedMsg, FileExists)

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Public Function GetErrorLog(ByVal pEx As Exception) As String
        Dim sErr As String = ""

        ' Get Details of Function which has called The function and Causing error
        Dim StackFM As New System.Diagnostics.StackTrace
        Dim stkFrame As System.Diagnostics.StackFrame = StackFM.GetFrame(1)
        Dim ErrFunction As Reflection.MethodBase = stkFrame.GetMethod
        Dim ErrFunctionsModule As String
        Dim ErrFunctionName As String
        ErrFunctionsModule = ErrFunction.DeclaringType.Name
        ErrFunctionName = ErrFunction.Name

        ' Function which raised this error
        Dim sUserErrFunctions As String
        sUserErrFunctions = ""

        Dim sErrType As String, sErrMessage As String, sErrTrace As String, sLineNoPos As String, iLineNo As Integer
        sLineNoPos = ""
        iLineNo = 0
        Try

            sErrMessage = pEx.Message

            Dim sCallStack As String = pEx.StackTrace
            Dim List() As String

            List = Split(sCallStack, " ")
            If sCallStack.IndexOf(":line") >= 0 Then
                sLineNoPos = sCallStack.Substring(sCallStack.IndexOf(":line"))
                sLineNoPos = ", Line No: " & sLineNoPos.Replace(":line", "")
            End If

            Dim sLogDate As String = Format(Now, "dd/MMM/yyyy hh:mm:ss:ffff tt")

            ' Add Details to Global error Variable
            sErr = sUserErrFunctions & "Module Name: " & ErrFunctionsModule & ", Function Name: " & ErrFunctionName & ", Error: " & sErrMessage & _
                        sLineNoPos & ", Date: " & sLogDate & vbCrLf

        Catch ex As System.Exception
            ErrorLog(ex)
        End Try
        Return sErr
    End Function

    ''' <summary>
    ''' Builds the ScripMaster query for NSEFNO, NSECurr, BSE or NSE, and SLBM, and returns Nothing
    ''' for any other segment. A non-zero LastUpdatedOn adds a recordupdatedon filter before the
    ''' ORDER BY. For example, LastUpdatedOn 5 on NSEFNO ends in "allowedinmaster='Y' and
    ''' recordupdatedon &gt; 5 ORDER BY ContractID". NSECurr, BSE and NSE queries get no ORDER BY.
    ''' </summary>
    Public Function GetMasterData1(ByVal Segment As Custom.ExchSegment, Optional ByVal LastUpdatedOn As Integer = 0) As DataTable
        Dim sAddlFilters As String = String.Empty
        Dim sOrderFilters As String = ""
        Try
            If Segment = Custom.ExchSegment.NSEFNO Then
                ' The exch and exchtype values come from Custom.GetExch and GetExchType for the
                ' segment and are pasted into the SQL text.
                sAddlFilters = "SELECT exch, exchtype, name, mktLot, expiry, contractid, scripcode, cptype, underlyingtype, strikerate, lastrate, previousclose, ticksize, recordupdatedon FROM ScripMaster WITH (NOLOCK) WHERE exch='" & Custom.GetExch(Segment) & "' AND exchtype='" & Custom.GetExchType(Segment) & "' AND allowedinmaster='Y'"
                sOrderFilters = " ORDER BY ContractID"
            ElseIf Segment = Custom.ExchSegment.NSECurr Then
                sAddlFilters = "SELECT exch, exchtype, name, mktLot, expiry, scripcode, cptype, strikerate, lastrate, previousclose, ticksize, recordupdatedon FROM scripmaster WITH (NOLOCK) WHERE exch='" & Custom.GetExch(Segment) & "' AND exchtype='" & Custom.GetExchType(Segment) & "' AND allowedinmaster='Y'"
            ElseIf Segment = Custom.ExchSegment.BSE OrElse Segment = Custom.ExchSegment.NSE Then
                ' BSE and NSE rows are limited to scripcode up to 800000 with a non-blank name,
                ' and ticksize comes back as a constant 0.
                sAddlFilters = "SELECT exch, exchtype, scripcode, name, series, MktLot, lastrate, previousclose, 0 ticksize, recordupdatedon, isnull(TradeForTrade,'') TradeForTrade FROM scripmaster WITH (NOLOCK) WHERE exch='" & Custom.GetExch(Segment) & "' AND exchtype='" & Custom.GetExchType(Segment) & "' AND allowedinmaster='Y'  AND scripcode <= 800000 AND name<>''"
            ElseIf Segment = Custom.ExchSegment.SLBM Then
                sAddlFilters = "SELECT exch, exchtype, scripcode, name, mktLot, expiry, lastrate, previousclose, ticksize, recordupdatedon FROM scripmaster WITH (NOLOCK) WHERE exch='I' AND exchtype='M' AND allowedinmaster='Y'"
                sOrderFilters = " ORDER BY name, expiry"
            Else
                Return Nothing
            End If

            If LastUpdatedOn <> 0 Then sAddlFilters &= " and recordupdatedon > " & LastUpdatedOn
            sAddlFilters &= sOrderFilters

            Dim oADO As New clsADO
            Return oADO.GetDataTable(sAddlFilters, g_sConnStr)
        Catch ex As Exception
            ErrorLog(ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns 0 instead of the Infinity or NaN that Double division by zero would give: Divide(10,
    ''' 0) is 0 and Divide(10, 4) is 2.5.
    ''' </summary>
    Public Function Divide(ByVal numerator As Double, ByVal denominator As Double) As Double
        If denominator = 0.0# Then
            Return 0.0#
        Else
            Return numerator / denominator

        End If

    End Function

    Public Sub ShowQuerySolution()
        Try
            ' Open/show the screen
            If IsNothing(g_ofrmQuerySol) = False AndAlso Not (g_ofrmQuerySol.IsDisposed = True) Then
            Else
                g_ofrmQuerySol = New frmQuerySolution
            End If

            ' Open/show the screen
            g_ofrmQuerySol.Show()

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the client files from the RequiredFiles folder and reads the client executable's
    ''' version and date. It shows them on the status form, makes that version the allowed one,
    ''' clears the version message, and saves both to the config file with bisEncrypted. Only when
    ''' g_bIsNewVersionReleased is set and bShowAlertPopup is True does it offer to tell every
    ''' connected client to log in again.
    ''' </summary>
    Public Sub ReleaseNewVersion(ByVal bShowAlertPopup As Boolean)
        Try


            g_oServer.PerformServerOperation(System.Windows.Forms.Application.StartupPath & "\RequiredFiles")
            Dim oFileDetails As FileDet
            oFileDetails = g_oServer.getFileDetails("xHawkEyeClient.exe")
            gblVar.ClientVersion = oFileDetails.Version
            Dim sVersionDetails As String = " Client Version " & oFileDetails.Version & ", Modified on " & oFileDetails.ModfDate

            ' Update the Server Status
            If Not IsNothing(g_ofrmServerStatus) Then
                g_ofrmServerStatus.showClientVersion(sVersionDetails)
            End If


            ' Get Message and remove message 
            gblVar.VersionMsg = ""

            gblVar.VersionAllowed = gblVar.ClientVersion
            With g_oUserINFO
                .WriteValue("VerNoAllowed", gblVar.ClientVersion)
                .WriteValue("msg", gblVar.VersionMsg)
                .SaveToFile(bisEncrypted)
            End With
            MsgBox(" Client Updated successfully")

            If g_bIsNewVersionReleased AndAlso bShowAlertPopup Then
                If MsgBox(" New Version Released/Updated, Do you want to send message to all the Clients connected", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    If SendMsg2All(New stMessageAll With {.iMsgTyp = 1, .Msg = "New Version updated. Please relogin to get the updated version."}) = True Then
                        MsgBox("Message sent to all clients")
                    Else
                        MsgBox("Failed to send message to all clients")
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public g_oClientVersionStatus As eVerStatus

    ''' <summary>
    ''' Only refreshes the status panels under a fixed "Client Version" caption. It needs
    ''' g_ofrmServerStatus to exist, and any exception here reaches the caller.
    ''' </summary>
    Public Sub UpdateClientVersion(Optional ByVal bShowAlertPopup As Boolean = False)

        Dim sVersionDetails As String = "Client Version"

        ' Update the Server Status
        g_ofrmServerStatus.showClientVersion(sVersionDetails)


        g_ofrmServerStatus.PopulateSpanstatus()
        g_ofrmServerStatus.PopulateScripMasterStatus()
        g_ofrmServerStatus.PopulateDetailstatus()
        g_ofrmServerStatus.PopulateLastBackUpStatus()
        g_ofrmServerStatus.PopulateMornProcStatus()


    End Sub

    Private sReqFilePath As String = System.Windows.Forms.Application.StartupPath & "\RequiredFiles\"
    Public g_htTradeInfo As Hashtable

    Public gblVar As xHawkEyeStructures.mdlCommon.GlobalVars
    Public gblPref As GlobalPref

    Public Structure stClientDetails1
        Dim LoginID As String
        Private _LoginTime As Double
        ' The date travels as an OLE date (8 bytes, as a marshalled Date would).
        Property LoginTime As Date
            Get
                ' FromOADate counts days from the OLE base date, so a stored 1.25 reads back as
                ' one day and six hours after it.
                Return Date.FromOADate(_LoginTime)
            End Get
            Set(value As Date)
                _LoginTime = value.ToOADate
            End Set
        End Property
        Dim MachineID As String
    End Structure

    Public g_oSysInfo As Boolean = True
    Public g_oSysInfoHelp As Boolean = False
    ''' <summary>
    ''' When the licence is not ignored, the expiry goes to g_DTExpiry. The count from
    ''' Proc_GetUserCnt is passed to CheckLicCount; if it returns True, a message is shown and End
    ''' stops the whole process. Any exception also ends the process the same way. No row from the
    ''' procedure returns False; otherwise the function returns True.
    ''' </summary>
    Public Function isValidLicNew() As Boolean
        Try

            If g_bgnorelicence Then
                gblVar.DTExpiry = D2N(DateAdd(DateInterval.Day, 1, Now))
            Else
                g_DTExpiry = D2N(CType(g_objLic.Expiry, Date))
            End If
            Dim oADO As New clsADO
            Dim dtStorage As DataTable

            With oADO
                .BuildNewSQLCommand("Proc_GetUserCnt")
                dtStorage = .GetDataTableFromSP(g_sConnStr)
                If IsNothing(dtStorage) OrElse dtStorage.Rows.Count < 1 Then
                    Return False
                End If
                If g_bgnorelicence Then
                ElseIf g_objLic.CheckLicCount(CType(dtStorage.Rows(0)(0), Long)) = True Then
                    MsgBox(" No of licences exceeded")
                    End
                End If
            End With

        Catch ex As Exception
            ErrorLog(ex)
            MsgBox(" Unable to validate licence.")
            End
        End Try
        Return True
    End Function

End Module
