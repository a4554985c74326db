' Defines fixed-layout value types for binary messages: alert settings, e-mail configuration,
' client and report requests, and batched response packets. Text is held in fixed-width ASCII byte
' arrays behind String properties. Each setter pads or cuts the text to exactly the SizeConst
' length, and most getters turn the bytes back into trimmed text. Response structures combine a
' MSG_HEADER, a fixed-count array of record structures, or both, with a byte or integer beside the
' array, so a packet has one size however many records are filled. Most types use sequential
' layout with 2-byte packing, which fixes every field offset.
Imports System.Runtime.InteropServices
Imports Custom

Partial Public Module mdlStructures


    ''' <summary>
    ''' Puts a 4-byte ReportCode in front of a ByteData record, so under 2-byte packing the nested
    ''' record starts at offset 4.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure ByteDatanew
        Public ReportCode As Integer
        Public oByteData As ClassLibrary.mdlCommon.ByteData
    End Structure

    Partial Public Structure AdvClientMasterRequest

        ''' <summary>
        ''' Each Boolean property here wraps the numeric field of the same name with a leading
        ''' underscore. The getter tests for exactly 1, so 0, 2 or any other stored value reads as
        ''' False. The setter writes only 1 or 0.
        ''' </summary>
        Public Property Suspended() As Boolean
            Get
                Return (_Suspended = 1)
            End Get
            Set(ByVal value As Boolean)
                If value Then _Suspended = 1 Else _Suspended = 0
            End Set
        End Property

        Public Property RMSCheckedREquired() As Boolean
            Get
                Return (_RMSCheckedREquired = 1)
            End Get
            Set(ByVal value As Boolean)
                If value Then _RMSCheckedREquired = 1 Else _RMSCheckedREquired = 0
            End Set
        End Property

        Public Property SPAN() As Boolean
            Get
                Return (_SPAN = 1)
            End Get
            Set(ByVal value As Boolean)
                If value Then _SPAN = 1 Else _SPAN = 0
            End Set
        End Property

        Public Property Exposure() As Boolean
            Get
                Return (_Exposure = 1)
            End Get
            Set(ByVal value As Boolean)
                If value Then _Exposure = 1 Else _Exposure = 0
            End Set
        End Property

        Public Property MTM() As Boolean
            Get
                Return (_MTM = 1)
            End Get
            Set(ByVal value As Boolean)
                If value Then _MTM = 1 Else _MTM = 0
            End Set
        End Property

        Public Property PositionLimit() As Boolean
            Get
                Return (_PositionLimit = 1)
            End Get
            Set(ByVal value As Boolean)
                If value Then _PositionLimit = 1 Else _PositionLimit = 0
            End Set
        End Property

        ''' <summary>
        ''' SPAN_SPAN, SPAN_MTM and SPAN_Exposure use the same 1/0 mapping but are separate fields,
        ''' so setting SPAN leaves them unchanged.
        ''' </summary>
        Public Property SPAN_SPAN() As Boolean
            Get
                Return (_SPAN_SPAN = 1)
            End Get
            Set(ByVal value As Boolean)
                If value Then _SPAN_SPAN = 1 Else _SPAN_SPAN = 0
            End Set
        End Property

        Public Property SPAN_MTM() As Boolean
            Get
                Return (_SPAN_MTM = 1)
            End Get
            Set(ByVal value As Boolean)
                If value Then _SPAN_MTM = 1 Else _SPAN_MTM = 0
            End Set
        End Property

        Public Property SPAN_Exposure() As Boolean
            Get
                Return (_SPAN_Exposure = 1)
            End Get
            Set(ByVal value As Boolean)
                If value Then _SPAN_Exposure = 1 Else _SPAN_Exposure = 0
            End Set
        End Property

        ''' <summary>
        ''' MTM_MTM and MTM_MTMPremium are likewise independent of MTM; each must be set on its own.
        ''' </summary>
        Public Property MTM_MTM() As Boolean
            Get
                Return (_MTM_MTM = 1)
            End Get
            Set(ByVal value As Boolean)
                If value Then _MTM_MTM = 1 Else _MTM_MTM = 0
            End Set
        End Property

        Public Property MTM_MTMPremium() As Boolean
            Get
                Return (_MTM_MTMPremium = 1)
            End Get
            Set(ByVal value As Boolean)
                If value Then _MTM_MTMPremium = 1 Else _MTM_MTMPremium = 0
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Under 2-byte packing Filter1 takes bytes 0-3, LoginID 4-23 and ClientCode 24-43, so Segment
    ''' starts at offset 44; resizing or reordering any field moves everything after it.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure ClientDataNEW
        Public Filter1 As Int32

        Public Property LoginID() As String
            Get
                ' A structure made with New or left at its default has no array yet, so the getter
                ' returns an empty string instead of handing Nothing to Byte2String; otherwise the
                ' setter's space padding is trimmed and any NUL bytes are removed.
                If Not IsNothing(_LoginID) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_LoginID).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                ' PadRight(21) guarantees at least 21 characters, so Remove(20) never starts past
                ' the end, and exactly 20 characters remain: "AB12" becomes AB12 plus 16 spaces,
                ' and a 25-character login keeps its first 20. ASCII encoding gives one byte per
                ' character, with non-ASCII characters becoming '?', so the array length matches
                ' SizeConst. A Nothing value fails at PadRight.
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(20 + 1).Remove(20))
            End Set
        End Property
        ''' <summary>
        ''' SizeConst must equal the length used in the setter, because the marshaller lays this
        ''' array inline as exactly 20 bytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _LoginID() As Byte

        Public Property ClientCode() As String
            Get
                If Not IsNothing(_ClientCode) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_ClientCode).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(20 + 1).Remove(20))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Private _ClientCode() As Byte

        ''' <summary>
        ''' Offsets from here on depend on the width of ExchSegment's underlying type.
        ''' </summary>
        Public Segment As ExchSegment
        ''' <summary>
        ''' With 2-byte packing this 8-byte field is aligned only to a 2-byte boundary, not to 8.
        ''' </summary>
        Public Expiry As Int64
        Public DataWithZero As Int32
        Public Property QryStr() As String
            Get
                If Not IsNothing(_QryStr) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_QryStr).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                ' Query text is cut at 1024 characters, so a longer query arrives with its tail
                ' missing.
                _QryStr = System.Text.Encoding.ASCII.GetBytes(value.PadRight(1024 + 1).Remove(1024))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1024)> _
        Private _QryStr() As Byte
        Public ReportNo As Int32
        Public Property ProcName() As String
            Get
                If Not IsNothing(_ProcName) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_ProcName).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                ' ProcName also reserves a full 1024 bytes, so ClientDataNEW takes more than 2 KB
                ' however short its texts are.
                _ProcName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(1024 + 1).Remove(1024))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1024)> _
        Private _ProcName() As Byte
    End Structure

    ''' <summary>
    ''' Srno (4 bytes) and the two 100-byte text fields fill the first 204 bytes, so BasePerc sits
    ''' at offset 204 under 2-byte packing.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure AlertDetails
        Public Srno As Int32

        Public Property Alerts() As String
            Get
                ' Unlike most getters here, Alerts has no Nothing check and does no trimming or
                ' NUL removal itself, so callers get Byte2String's result for the whole 100-byte
                ' padded array.
                Return ClassLibrary.mdlCommon.Byte2String(_Alerts)
            End Get
            Set(ByVal value As String)
                _Alerts = System.Text.Encoding.ASCII.GetBytes(value.PadRight(100 + 1).Remove(100))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _Alerts() As Byte

        Public Property Type() As String
            Get
                If Not IsNothing(_Type) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_Type).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _Type = System.Text.Encoding.ASCII.GetBytes(value.PadRight(100 + 1).Remove(100))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _Type() As Byte

        ''' <summary>
        ''' The three percentages are 4-byte Singles, so a value such as 0.1 is stored approximately
        ''' and exact comparisons against literals can fail.
        ''' </summary>
        Public BasePerc As Single
        Public IncrementalPerc As Single
        Public EmailPerc As Single

        ''' <summary>
        ''' Ticker, Popup, Sound and Email are 4-byte integers, not Booleans, so they carry any
        ''' numeric value the caller stores; AlertSettings repeats the same four fields in the same
        ''' order.
        ''' </summary>
        Public Ticker As Int32
        Public Popup As Int32
        Public Sound As Int32
        Public Email As Int32

        Public seg As ExchSegment
        Public amdFlag As eAMDFlag
        ''' <summary>
        ''' Each of the four message texts gets its own 1024-byte buffer, so they alone add 4096
        ''' bytes to every AlertDetails.
        ''' </summary>
        Public Property TickerText() As String
            Get
                If Not IsNothing(_TickerText) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_TickerText).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _TickerText = System.Text.Encoding.ASCII.GetBytes(value.PadRight(1024 + 1).Remove(1024))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1024)> _
        Private _TickerText() As Byte

        Public Property SoundText() As String
            Get
                If Not IsNothing(_SoundText) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_SoundText).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _SoundText = System.Text.Encoding.ASCII.GetBytes(value.PadRight(1024 + 1).Remove(1024))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1024)> _
        Private _SoundText() As Byte

        Public Property popupText() As String
            Get
                If Not IsNothing(_popupText) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_popupText).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _popupText = System.Text.Encoding.ASCII.GetBytes(value.PadRight(1024 + 1).Remove(1024))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1024)> _
        Private _popupText() As Byte

        Public Property emailText() As String
            Get
                If Not IsNothing(_emailText) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_emailText).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _emailText = System.Text.Encoding.ASCII.GetBytes(value.PadRight(1024 + 1).Remove(1024))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1024)> _
        Private _emailText() As Byte

    End Structure

    ''' <summary>
    ''' Totals 110 bytes under 2-byte packing: a 10-byte LoginID followed by a 100-byte Family, both
    ''' space-padded ASCII.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure JmPosnRequest

        Public Property LoginID() As String
            Get
                If Not IsNothing(_LoginID) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_LoginID).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                ' LoginID here is only 10 characters, half the width used in ClientDataNEW, so a
                ' login longer than 10 characters is cut differently depending on which structure
                ' carries it.
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _LoginID() As Byte

        Public Property Family() As String
            Get
                If Not IsNothing(_Family) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_Family).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _Family = System.Text.Encoding.ASCII.GetBytes(value.PadRight(100 + 1).Remove(100))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> _
        Private _Family() As Byte
    End Structure

    ''' <summary>
    ''' Offsets under 2-byte packing are LoginID 0-9, BranchCode 10-19, Lastdays 20, Times 22 and
    ''' Percentage 24. TradedQty takes 26-29, a Single on a 2-byte boundary rather than 28. NoOfDays
    ''' is at 30 and QryStr at 32-1055, for 1056 bytes in all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure PMLASTR

        Public Property LoginID() As String
            Get
                If Not IsNothing(_LoginID) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_LoginID).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _LoginID() As Byte

        Public Property BranchCode() As String
            Get
                ' Like AlertDetails.Alerts, this getter skips the Nothing check and does no
                ' trimming or NUL removal itself, and it reads the array even when the setter was
                ' never called.
                Return ClassLibrary.mdlCommon.Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Private _BranchCode() As Byte

        ''' <summary>
        ''' These Int16 fields hold values only from -32768 to 32767.
        ''' </summary>
        Public Lastdays As Int16
        Public Times As Int16
        Public Percentage As Int16
        Public TradedQty As Single
        Public NoOfDays As Int16

        Public Property QryStr() As String
            Get
                If Not IsNothing(_QryStr) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_QryStr).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _QryStr = System.Text.Encoding.ASCII.GetBytes(value.PadRight(1024 + 1).Remove(1024))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1024)> _
        Private _QryStr() As Byte

    End Structure

    ''' <summary>
    ''' Has no StructLayout attribute, so it is marshalled sequentially with default packing.
    ''' EmailIDs, CC and BCC take bytes 0-3071 and SMTPServer takes 3072-3326, leaving one padding
    ''' byte before the 4-byte PORT at 3328.
    ''' </summary>
    Structure EmailSettings

        Public Property EmailIDs() As String
            Get
                If Not IsNothing(_EmailIDs) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_EmailIDs).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                ' Each recipient list is one 1024-character field, so a longer list loses its tail
                ' at the cut, possibly in the middle of an address.
                _EmailIDs = System.Text.Encoding.ASCII.GetBytes(value.PadRight(1024 + 1).Remove(1024))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1024)>
        Private _EmailIDs() As Byte

        Public Property CC() As String
            Get
                If Not IsNothing(_CC) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_CC).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _CC = System.Text.Encoding.ASCII.GetBytes(value.PadRight(1024 + 1).Remove(1024))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1024)>
        Private _CC() As Byte

        Public Property BCC() As String
            Get
                If Not IsNothing(_BCC) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_BCC).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _BCC = System.Text.Encoding.ASCII.GetBytes(value.PadRight(1024 + 1).Remove(1024))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1024)>
        Private _BCC() As Byte

        Public Property SMTPServer() As String
            Get
                If Not IsNothing(_SMTPServer) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_SMTPServer).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                ' The server name is cut at 255 characters by the same PadRight(256).Remove(255)
                ' pattern, keeping the array at exactly SizeConst bytes.
                _SMTPServer = System.Text.Encoding.ASCII.GetBytes(value.PadRight(255 + 1).Remove(255))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)>
        Private _SMTPServer() As Byte

        Public PORT As Integer

        Public Property SenderID() As String
            Get
                If Not IsNothing(_SenderID) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_SenderID).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                ' SenderID, UserName and Password each take 150 bytes through the same ASCII
                ' conversion, so any non-ASCII character in them is stored as '?'.
                _SenderID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(150 + 1).Remove(150))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=150)>
        Private _SenderID() As Byte

        Public Property UserName() As String
            Get
                If Not IsNothing(_UserName) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_UserName).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _UserName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(150 + 1).Remove(150))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=150)>
        Private _UserName() As Byte

        Public Property Password() As String
            Get
                If Not IsNothing(_Password) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_Password).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _Password = System.Text.Encoding.ASCII.GetBytes(value.PadRight(150 + 1).Remove(150))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=150)>
        Private _Password() As Byte

        ''' <summary>
        ''' DefaultAuth and SendSecured are plain integers, with no Boolean property mapping them as
        ''' AdvClientMasterRequest does, so callers compare the numbers directly.
        ''' </summary>
        Public DefaultAuth As Integer
        Public SendSecured As Integer

        Public Property Subject() As String
            Get
                If Not IsNothing(_Subject) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_Subject).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _Subject = System.Text.Encoding.ASCII.GetBytes(value.PadRight(255 + 1).Remove(255))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)>
        Private _Subject() As Byte

        Public Property content() As String
            Get
                If Not IsNothing(_content) Then
                    Return ClassLibrary.mdlCommon.Byte2String(_content).Trim().Replace(vbNullChar, "")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                ' The body is capped at 1024 characters, and the getter's Trim removes leading as
                ' well as trailing spaces, so spaces at either end of the text do not survive a
                ' round trip.
                _content = System.Text.Encoding.ASCII.GetBytes(value.PadRight(1024 + 1).Remove(1024))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1024)>
        Private _content() As Byte

        Public Seg As ExchSegment
        Public AMDFlag As eAMDFlag
    End Structure

    ''' <summary>
    ''' Every packet marshals exactly 20 AZCatData entries inline followed by one byte, so unused
    ''' slots still take their full size.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure AZCatResponse
        ''' <summary>
        ''' cNoOfRecs is both the SizeConst and the array length callers must allocate before
        ''' marshalling; an embedded array of a different length makes marshalling fail.
        ''' </summary>
        Public Const cNoOfRecs As Short = 20
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public AZCatData() As AZCatData
        Public SendComplete As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure AdsDeclSameTurnOverArray
        ''' <summary>
        ''' The header is embedded inline first, followed by exactly three AdsDeclSameTurnOver
        ''' records.
        ''' </summary>
        <MarshalAs(UnmanagedType.Struct)>
        Public MsgHeader As ClientServer.MSG_HEADER
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Public ADSDeclSameTurnOverData() As AdsDeclSameTurnOver
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure AdsDeclSameTurnOverRequest
        ''' <summary>
        ''' The request is a MSG_HEADER alone, with no payload fields.
        ''' </summary>
        <MarshalAs(UnmanagedType.Struct)>
        Public MsgHeader As ClientServer.MSG_HEADER
    End Structure

    ''' <summary>
    ''' Mirrors the delivery integers and the segment/flag pair at the end of AlertDetails, but it
    ''' has no StructLayout attribute, so it uses default packing.
    ''' </summary>
    Public Structure AlertSettings
        Public Ticker As Int32
        Public Popup As Int32
        Public Sound As Int32
        Public Email As Int32
        Public Seg As ExchSegment
        Public AMDFlag As eAMDFlag
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure ArbitrageRep1
        ''' <summary>
        ''' Holds 100 ArbitrageRep1Data records and then a 4-byte Pktcount; ArbitrageReport2 below
        ''' has the same shape for ArbitrageRep2Data.
        ''' </summary>
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public ArbitrageRep1Det() As ArbitrageRep1Data
        Public Pktcount As Int32
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure ArbitrageReport2
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public ARReport2Data() As ArbitrageRep2Data
        Public Pktcount As Int32
    End Structure

    ''' <summary>
    ''' Pack:=1 removes all padding, so the first record follows the header with no gap and
    ''' isLastPacket comes directly after the last of the 100 records, unlike the Pack:=2 structures
    ''' around it.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure BCast4FNOMgn
        Public Const cNOOFRECS As Short = 100
        <MarshalAs(UnmanagedType.Struct)>
        Public MsgHeader As ClientServer.MSG_HEADER
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNOOFRECS)> _
        Public BCast4FNOMgnDet() As BCast4FNOMgnDet
        Public isLastPacket As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure BrObligationRes
        ''' <summary>
        ''' Batches hold 60 records here, unlike the 100, 50, 20 or 3 of other responses, so
        ''' record-count logic cannot assume one size.
        ''' </summary>
        Public Const cNoOfRecs As Short = 60
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public BrObligationData() As BrObligationData
        Public SendComplete As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure BulkDealResponse
        ''' <summary>
        ''' Fifty BulkDealData records followed by a 4-byte PktCount.
        ''' </summary>
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public BulkDealData() As BulkDealData
        Public PktCount As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure CashNSE_Full_Record
        <MarshalAs(UnmanagedType.Struct)>
        Public MsgHeader As ClientServer.MSG_HEADER
        Public Token As UInt32
        Public LastRate As UInt32
        Public Time As UInt32
        Public TotalQty As UInt32
    End Structure

    ''' <summary>
    ''' A single byte with no other fields.
    ''' </summary>
    Public Structure ClientRTRspFlag
        Public flag As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure ClientReportRes
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public ClientReportsData() As ClientReportsData
        Public isLastPacket As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure CrossTradeResponse
        ''' <summary>
        ''' Holds only three CrossTradeData records per packet, the smallest batch among these
        ''' responses.
        ''' </summary>
        Public Const cNoOfRecs As Short = 3
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public CrossTradeData() As CrossTradeData
        Public PktCount As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
Public Structure DataRequest
        ''' <summary>
        ''' A request consisting of the header alone.
        ''' </summary>
        <MarshalAs(UnmanagedType.Struct)> Public MsgHdr As ClientServer.MSG_HEADER
    End Structure

    ''' <summary>
    ''' Holds two ordinary managed strings with no MarshalAs size, so unlike its neighbours it has
    ''' no fixed inline byte layout; Dim inside a Structure makes both fields public.
    ''' </summary>
    Public Structure EntityIDInfo
        Dim sLieange As String
        Dim sEntityName As String
    End Structure

    ''' <summary>
    ''' Stored as a 2-byte UShort, and numbering starts at 1, so a zero value matches none of the
    ''' named codes.
    ''' </summary>
    Public Enum ErrorCodes As UShort
        Login = 1
        Database = 2
        InvalidSegment = 3
    End Enum

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure GetAuoSaveTime
        Public Const cNoOfRecs As Short = 20
        Public Pktcount As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stAuoSave() As GetAuoSaveTimeData
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure HeirarchyDataRes
        Public Const cNoOfRecs As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public Data() As HeirarchyDataResData
        Public PktCount As Integer
    End Structure

    ''' <summary>
    ''' Under 2-byte packing the offsets are ClosingIndex 0-7, IndicesID 8-11 and IndexValue 12-19
    ''' (no gap after the Integer), then NoOfDownMove 20-27, NoOfUpMove 28-35, _tTime 36-43, Change
    ''' 44-51 and PChange 52-59. That gives 60 bytes; the tTime property itself adds none.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure IndicesData
        Public ClosingIndex As Double
        Public IndicesID As Integer
        Public IndexValue As Double
        Public NoOfDownMove As Int64
        Public NoOfUpMove As Int64
        Private _tTime As Double
        ' The date travels as an OLE date (8 bytes, as a marshalled Date would).
        Property tTime As Date
            Get
                ' FromOADate throws ArgumentException for a value outside the OLE date range, so a
                ' bad field shows up when tTime is read; a stored 0 converts to the OLE base date,
                ' not Date.MinValue.
                Return Date.FromOADate(_tTime)
            End Get
            Set(value As Date)
                _tTime = value.ToOADate
            End Set
        End Property
        Public Change As Double
        Public PChange As Double
    End Structure

    ''' <summary>
    ''' Has no StructLayout attribute, so it uses default packing; the header is followed by exactly
    ''' ten PrevINDICES records.
    ''' </summary>
    Public Structure IndicesDetailsResponse
        <MarshalAs(UnmanagedType.Struct)> Public MsgHeader As ClientServer.MSG_HEADER
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Public Indices() As PrevINDICES
    End Structure

    ''' <summary>
    ''' Stored as one byte. After SPCnxNifty = 0 the members count up by one, so BankNifty is 5,
    ''' Sensex 8 and CnxNiftyMidCap50 9, while Unknown is fixed at 255.
    ''' </summary>
    Public Enum IndicesNameEnum As Byte
        SPCnxNifty = 0
        SPCnxDefty
        SPCnx500
        Cnx100
        CnxIT
        BankNifty
        CnxMidcap
        CnxNiftyJunior
        Sensex
        CnxNiftyMidCap50
        Unknown = 255
    End Enum

    ''' <summary>
    ''' Carries seven NSEIndices records after the header.
    ''' </summary>
    Public Structure Indices_Heap
        <MarshalAs(UnmanagedType.Struct)> Public MsgHeader As ClientServer.MSG_HEADER
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Public Indices() As NSEIndices
    End Structure

    ''' <summary>
    ''' Embeds a single NSEIndices record rather than an array, so this packet is smaller than the
    ''' seven-record Indices_Heap.
    ''' </summary>
    Public Structure Indices_Heap_1
        <MarshalAs(UnmanagedType.Struct)> Public MsgHeader As ClientServer.MSG_HEADER
        <MarshalAs(UnmanagedType.Struct)> Public Indices As NSEIndices
    End Structure

    ''' <summary>
    ''' Two one-byte fields, so the structure is 2 bytes with no padding.
    ''' </summary>
    Public Structure LogoutResponse
        Public ReturnValue As Byte
        Public Relogin As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure LongShortResponse
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public LSData() As LongShortData
        Public PktCount As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
Public Structure M2MSummaryRes
        Public Const cNoOfRecs As Short = 50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public M2MCFSummary() As M2MSummary
        Public PktCount As Integer
    End Structure

    ''' <summary>
    ''' A UInt16 length followed by a MessageCodes value; it is a separate type from the
    ''' ClientServer.MSG_HEADER used by the other structures here, so the two are not
    ''' interchangeable.
    ''' </summary>
    Public Structure MSGHEADER
        Public MsgLen As UInt16
        Public MsgCd As MessageCodes
    End Structure

    ''' <summary>
    ''' Holds up to 100 MaalFodoClientDetails entries and a one-byte isLastPacket, and with no
    ''' StructLayout attribute it uses default packing.
    ''' </summary>
    Public Structure MaalFodoRequest
        Public Const cNOOFREQ As Short = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNOOFREQ)> _
        Public MaalFodoReqDet() As MaalFodoClientDetails
        Public isLastPacket As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure MarginPositionRes
        Public Const cNoOfRecs As Short = 150
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public MarginPos() As MarginPosition
        Public SendComplete As Byte
    End Structure

End Module
