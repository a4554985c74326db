' Holds session-wide state and shared helpers. GlobalVars bundles login, connection and version
' details with two segment bitmasks, which its Permit and SegDenied properties read and write
' through Convert2int32. GetDate derives the current time from g_dLoginDt and g_StopWatch, so both
' are expected to be set together. The string helpers repeat the pad-then-truncate rule used by
' the fixed-length structure properties. Most helpers catch exceptions, log them with ErrorLog and
' return the type's default value.
Option Explicit On
Option Strict On
Imports ClientServer, System.Runtime.InteropServices
Imports ClassLibrary
Imports Custom

Public Module mdlCommon
    Enum eConnType As Short
        LAN
        Internet
        VSAT
    End Enum
    ''' <summary>
    ''' Shared clock for GetDate; its elapsed time is added to g_dLoginDt and only advances once
    ''' started.
    ''' </summary>
    Public g_StopWatch As New Stopwatch
    Public g_dLoginDt As Date

    Structure GlobalVars
        Public AppName As String
        Public Const cVIEWING As Integer = 0
        Public Const cTRADING As Integer = 1
        Public LoginID As String
        Public UserID As String
        Public ClientCode As String
        Public Password As String
        Public TransPwd As String
        Public AppLoginStatus As Boolean
        Public ConnType As eConnType
        Public LocalIP As String
        Public iPort As Integer
        Public PublicIP As String
        Public MACAddress As String
        Public ObtainingMachID As Boolean
        Public MachineID As String
        Public HDDSrNo As String
        Public CurrOSBit As eOSBit
        Public LastLoginDt As Long
        Public ClientType As String
        Public isHO As Boolean
        Public BranchCode As String
        Public ServerType As String
        Public ClientVersion As String
        Public VersionAllowed As String
        Public VersionMsg As String
        Public DTExpiry As UInteger
        Public ClientName As String
        Public VersionNo As String
        Public UpdateNo As Integer
        Public RequestNo As Integer
        Public My2Pin As String
        Public Auth_IP As String
        Public RCH_IP As String
        Public BCH_IP As String
        Public IntPort As UInt16
        Public BCastPort As UInt16
        Public UserInfoNC As ULong
        Public UserInfoND As ULong
        Public UserInfoBC As ULong
        Public UserInfoNU As ULong

        'isTM
        Public isTMDefined As Boolean
        Public isTM As Boolean

        Public isIDBound As Boolean
        Public Seg4Trading As Integer
        Public Seg4Viewing As Integer
        Public MaxMWScrips As Short
        Public LocalOrderID As UShort
        Public LocalStratID As UShort
        Public ReConnectRC As Boolean
        Public ReConnectBC As Boolean
        Public RCConnected As Boolean
        Public BCConnected As Boolean
        Public Tokens4BCastReq() As UInteger
        Public AppClosing As Boolean
        Public g_Date1 As String
        Public g_Days As Integer

        Public stEmailDetails As EmailDetails
        Public isClearingMem As Boolean

        'for calqulating span dealer wise
        Public CalcSpanDealerWise As Boolean

        Public ReloadAllTrades As Boolean
        Public ReloadAutoSpan As Boolean
        Public Withthreading As Boolean
        Public CalcSpanMCXECO As Boolean

        Public ConnStr As String

        Public DwnldPath As String

        Public ProxyIP As String
        Public ProxyPort As Integer
        Public ProxyUserName As String
        Public ProxyPwd As String

        Public PwdChgReq As Boolean

        ''' <summary>
        ''' Each segment maps to bit 2^Segment of the mask. Segment 3 tests mask 8, so Seg4Trading
        ''' 10 (binary 1010) permits it and 5 (0101) does not. Any iViewOrTrade other than the two
        ''' constants reads False, and the setter ignores it. Because GlobalVars is a value type,
        ''' setting through a copy leaves the original unchanged.
        ''' </summary>
        Default Public Property Permit(ByVal iViewOrTrade As Integer, ByVal Segment As ExchSegment) As Boolean
            Get
                If iViewOrTrade = cVIEWING Then
                    Return (Seg4Viewing And Conv2Int(2 ^ (Segment))) <> 0
                ElseIf iViewOrTrade = cTRADING Then
                    Return (Seg4Trading And Conv2Int(2 ^ (Segment))) <> 0
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                If iViewOrTrade = cVIEWING Then
                    Seg4Viewing = Convert2int32(Seg4Viewing, Conv2Int(2 ^ (Segment)), value)
                ElseIf iViewOrTrade = cTRADING Then
                    Seg4Trading = Convert2int32(Seg4Trading, Conv2Int(2 ^ (Segment)), value)
                End If
            End Set
        End Property
        ''' <summary>
        ''' True where the segment is not permitted for viewing (cVIEWING) or trading (cTRADING).
        ''' </summary>
        Public ReadOnly Property SegDenied(ByVal iViewOrTrade As Integer, ByVal Segment As ExchSegment) As Boolean
            Get
                Return Not Permit(iViewOrTrade, Segment)
            End Get
        End Property
    End Structure
    ''' <summary>
    ''' Counts seconds from the DateSerial epoch, so 86,400 gives one day later. On an exception the
    ''' error is logged and the default Date is returned.
    ''' </summary>
    Function SecondsToDate(ByVal iSeconds As Long) As Date
        Try
            SecondsToDate = DateAdd(DateInterval.Second, iSeconds, DateSerial(1980, 1, 1))
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' BitPosn is a mask, not a bit index. Flags 5 with mask 4 and False gives 1, and with mask 2
    ''' and True gives 7. A result above 65535 overflows the UInt16 conversion; the exception is
    ''' logged and 0 is returned.
    ''' </summary>
    Function Convert2UInt16(ByVal Flags As UInt16, ByVal BitPosn As Integer, ByVal value As Boolean) As UInt16
        Try
            If value Then
                Convert2UInt16 = CType(Flags Or BitPosn, UInt16)
            Else
                Convert2UInt16 = CType(Flags And (Not BitPosn), UInt16)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Same set/clear logic on Integer: Flags 10 with mask 8 and False gives 2. This is what the
    ''' Permit setter uses.
    ''' </summary>
    Function Convert2int32(ByVal Flags As Integer, ByVal BitPosn As Integer, ByVal value As Boolean) As Integer
        Try
            If value Then
                Convert2int32 = Flags Or BitPosn
            Else
                Convert2int32 = Flags And (Not BitPosn)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function

    Function GetInstType(ByVal sInstType As String) As eInstType
        Dim ex As Exception
        Try
            ' Upper-casing first makes the prefix tests case-insensitive, and "--A" also selects
            ' All. Input matching no prefix returns eInstType's zero value. Nothing throws, is
            ' logged and returns that same zero value.
            sInstType = sInstType.ToUpper
            If sInstType.StartsWith("A") OrElse sInstType.StartsWith("--A") Then
                GetInstType = eInstType.All
            ElseIf sInstType.StartsWith("F") Then
                GetInstType = eInstType.Futures
            ElseIf sInstType.StartsWith("C") Then
                GetInstType = eInstType.Calls
            ElseIf sInstType.StartsWith("P") Then
                GetInstType = eInstType.Puts
            ElseIf sInstType.StartsWith("S") Then
                GetInstType = eInstType.Spread
            End If
        Catch ex
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function
    Function String2Byte(ByVal value As String, ByVal iSize As Integer) As Byte()
        ' Always returns exactly iSize bytes, padding with spaces or truncating. For example, "AB"
        ' with size 4 gives "AB" plus two spaces.
        Return (System.Text.Encoding.ASCII.GetBytes(value.PadRight(iSize + 1).Remove(iSize)))
    End Function
    Function GetDescription(ByVal EnumConstant As [Enum]) As String
        ' A value that is not a single named member, such as a combination of flags, has no
        ' matching field. In that case fi is Nothing and the next line throws, and nothing here
        ' catches it.
        Dim fi As Reflection.FieldInfo = EnumConstant.GetType().GetField(EnumConstant.ToString())
        Dim attr() As ComponentModel.DescriptionAttribute = CType(fi.GetCustomAttributes(GetType(ComponentModel.DescriptionAttribute), False), ComponentModel.DescriptionAttribute())
        If attr.Length > 0 Then
            Return attr(0).Description
        Else
            Return EnumConstant.ToString()
        End If
    End Function
    Function Byte2String(ByVal bytes() As Byte) As String
        ' Trim runs before nulls are removed, so spaces before null padding survive; ExchMsgs.Msg
        ' and ExchMsgResponse1.ExchMsg trim again.
        Return ClientServer.mdlCommon.Bytes2Str(bytes).Trim.Replace(Chr(0), "")
    End Function

    Enum eDwnldStatus
        Idle
        Requested
        Started
        Completed
    End Enum
    Enum eUnderlyingType As Short
        Index
        Stock
    End Enum

    Function GetDate() As Date
        Try
            ' Ticks 0 means g_dLoginDt was never assigned, so local clock time is used. Otherwise
            ' a login time plus 90 elapsed seconds gives a time 90 seconds later, unaffected by
            ' changes to the machine clock.
            If g_dLoginDt.Ticks = 0 Then
                GetDate = Now
            Else
                GetDate = DateAdd(DateInterval.Second, g_StopWatch.Elapsed.TotalSeconds, g_dLoginDt)
            End If
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function
    Private objFileIO As ClassLibrary.clsFileIO
    Public g_Alert_tableName() As String = {"EmailSettings", "MarginAlerts", "MTMAlerts", "TMOIAlerts", "ClientOIAlerts"}
End Module
