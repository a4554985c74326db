' Defines fixed-size records that are exchanged as raw bytes: margin summaries, client report
' lines, equity risk rows, zonal remarks with their validation request and response, alert batches
' and single alerts, a general error record, and a batch of offline client positions. Each text
' field is a byte array whose length the MarshalAs attribute fixes. Its property pads or cuts a
' string to that length on set and turns the bytes back into text through Byte2String on get.
' Money and rate fields are stored as scaled whole numbers and exposed as Single, divided by 100
' or 10000. On/off flags are numbers in which only 1 reads as True. Batch records carry an inline
' array of item records whose element count is fixed by a constant.
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Runtime.InteropServices

Partial Public Module mdlStructures

    Partial Public Structure stCommM2MSummary


        ''' <summary>
        ''' The backing field holds the amount multiplied by 100. Setting 1234.56 stores 123456, and
        ''' the getter divides by 100 to return 1234.56. Every money property of this structure uses
        ''' this hundredths scaling, so code that reads the backing fields directly sees the scaled
        ''' figures, not amounts.
        ''' </summary>
        Public Property TodaysSPANMgn() As Single
            Get
                Return _TodaysSPANMgn / 100
            End Get
            Set(ByVal Value As Single)
                _TodaysSPANMgn = Value * 100
            End Set
        End Property

        Public Property TodaysExpMgn() As Single
            Get
                Return _TodaysExpMgn / 100
            End Get
            Set(ByVal Value As Single)
                _TodaysExpMgn = Value * 100
            End Set
        End Property

        Public Property TodaysTotMgn() As Single
            Get
                Return _TodaysTotMgn / 100
            End Get
            Set(ByVal Value As Single)
                _TodaysTotMgn = Value * 100
            End Set
        End Property

        ''' <summary>
        ''' The increase or decrease figures pass through the same factor of 100 as the totals. Any
        ''' comparison between them and the totals must be made on the unscaled property values or
        ''' on the raw backing fields, never on one of each.
        ''' </summary>
        Public Property IncDecMargin() As Single
            Get
                Return _IncDecMargin / 100
            End Get
            Set(ByVal Value As Single)
                _IncDecMargin = Value * 100
            End Set
        End Property

        Public Property IncDecExpMargin() As Single
            Get
                Return _IncDecExpMargin / 100
            End Get
            Set(ByVal Value As Single)
                _IncDecExpMargin = Value * 100
            End Set
        End Property

        Public Property IncDecTotMargin() As Single
            Get
                Return _IncDecTotMargin / 100
            End Get
            Set(ByVal Value As Single)
                _IncDecTotMargin = Value * 100
            End Set
        End Property

        ''' <summary>
        ''' Same hundredths rule: a net obligation of 5000.5 is kept as 500050 and read back as
        ''' 5000.5.
        ''' </summary>
        Public Property NetObligation() As Single
            Get
                Return _NetObligation / 100
            End Get
            Set(ByVal Value As Single)
                _NetObligation = Value * 100
            End Set
        End Property

        Public Property Collateral() As Single
            Get
                Return _Collateral / 100
            End Get
            Set(ByVal Value As Single)
                _Collateral = Value * 100
            End Set
        End Property

        Public Property CTCChrgs() As Single
            Get
                Return _CTCChrgs / 100
            End Get
            Set(ByVal Value As Single)
                _CTCChrgs = Value * 100
            End Set
        End Property

        Public Property TrnsctnChrgs() As Single
            Get
                Return _TrnsctnChrgs / 100
            End Get
            Set(ByVal Value As Single)
                _TrnsctnChrgs = Value * 100
            End Set
        End Property

        ''' <summary>
        ''' The cheque amount follows the same scaling as the charges above it, so 2500 is stored as
        ''' 250000.
        ''' </summary>
        Public Property ChqAmt() As Single
            Get
                Return _ChqAmt / 100
            End Get
            Set(ByVal Value As Single)
                _ChqAmt = Value * 100
            End Set
        End Property


    End Structure
    ''' <summary>
    ''' Sequential layout with Pack 2 keeps fields in declaration order with at most 2-byte
    ''' alignment. The 10-byte and 50-byte arrays end at offset 60, and the 8-byte Long follows
    ''' directly, giving 68 bytes in all. Reordering, resizing or changing the packing changes the
    ''' bytes the other side reads.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure ClientReportsData
        ''' <summary>
        ''' Exactly 10 bytes are marshaled here. The ClientCode setter always yields an array of
        ''' that length, which the marshaler needs for a ByValArray field.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _Message() As Byte
        Public _Percentage As Long


        Public Property ClientCode() As String
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                ' PadRight(11) makes the string at least 11 characters long, so Remove(10) always
                ' has a valid start index, and Remove(10) then cuts it to exactly 10. "AB12"
                ' becomes "AB12" plus six spaces, and a 15-character code keeps only its first 10.
                ' ASCII encoding gives one byte per character and turns non-ASCII characters into
                ' '?'. A Nothing value raises NullReferenceException at PadRight.
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property Message() As String
            Get
                Message = Byte2String(_Message)
            End Get
            Set(ByVal Value As String)
                ' The same pad-then-cut scheme at width 50: a longer message is cut after 50
                ' characters, and a shorter one is filled with trailing spaces.
                _Message = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property

        ''' <summary>
        ''' The percentage is held as hundredths in a Long. The setter multiplies by 100 and the
        ''' implicit conversion to Long rounds to the nearest whole number, so 12.346 is stored as
        ''' 1235 and reads back as 12.35.
        ''' </summary>
        Public Property Percentage() As Single
            Get
                Return _Percentage / 100
            End Get
            Set(ByVal Value As Single)
                _Percentage = Value * 100
            End Set
        End Property


    End Structure
    ''' <summary>
    ''' Six text fields take 100 bytes, and the 19 Longs up to MARGINSHORTFALL end at 252. The
    ''' Integer ends at 256 and the Short at 258. Under Pack 2 the next Long starts at 258 with no
    ''' padding to an 8-byte boundary, and the last ten Longs end at 338. The numeric fields have no
    ''' scaling properties and carry whatever raw values the other side sends.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stEquityRMSData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _LoginID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _FamilyCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _GroupCode As Byte()
        Public LEDGERBALANCE As Long
        Public CHEQUERECD As Long
        Public HOLDAPP As Long
        Public HOLDAPP_AHC As Long
        Public HOLDUNAPP As Long
        Public EQBUY As Long
        Public EQSELL As Long
        Public EQSHORTSELL As Long
        Public MARGINFO As Long
        Public MARGINCURRENCY As Long
        Public M2MCASH As Long
        Public M2MFO As Long
        Public M2MCURRENCY As Long
        Public OPTBUYPREM As Long
        Public OPTSELLPREM As Long
        Public DEBIT As Long
        Public RISKPERC As Long
        Public SHORTFALL As Long
        Public MARGINSHORTFALL As Long
        Public DataWithZero As Integer
        ''' <summary>
        ''' This 2-byte Short leaves the offset at 258, and only Pack 2 lets the following Long
        ''' begin there. With default packing the remaining fields would shift.
        ''' </summary>
        Public ColorFlag As Short
        Public D7ABV As Long
        Public D8ABV As Long
        Public D9ABV As Long
        Public D10ABV As Long
        Public D15ABV As Long
        Public D30ABV As Long
        Public D45ABV As Long
        Public D75ABV As Long
        Public apppercentage As Long
        Public unapppercentage As Long
        ''' <summary>
        ''' Login, client, branch, family and group codes are all cut or padded to 10 characters.
        ''' The client name is cut or padded to 50.
        ''' </summary>
        Public Property LoginID() As String
            Get
                LoginID = Byte2String(_LoginID)
            End Get
            Set(ByVal Value As String)
                _LoginID = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property ClientCode() As String
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property ClientName() As String
            Get
                ClientName = Byte2String(_ClientName)
            End Get
            Set(ByVal Value As String)
                _ClientName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property BranchCode() As String
            Get
                BranchCode = Byte2String(_BranchCode)
            End Get
            Set(ByVal Value As String)
                _BranchCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property FamilyCode() As String
            Get
                FamilyCode = Byte2String(_FamilyCode)
            End Get
            Set(ByVal Value As String)
                _FamilyCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        ''' <summary>
        ''' GroupCode uses the same 10-character rule as the other codes even though its backing
        ''' field is declared with the array-type syntax.
        ''' </summary>
        Public Property GroupCode() As String
            Get
                GroupCode = Byte2String(_GroupCode)
            End Get
            Set(ByVal Value As String)
                _GroupCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
    End Structure

   
    ''' <summary>
    ''' The codes in this record are 20 bytes wide, not 10, followed by 100 bytes of remarks and an
    ''' 8-byte Long: 168 bytes under Pack 2. A 15-character client code survives here but would be
    ''' cut to 10 characters in the other records.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stZonalRemarksData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _Remarks() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _LoginID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _BranchID() As Byte
        Public Amount As Long


        Public Property ClientCode() As String
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Remarks() As String
            Get
                Remarks = Byte2String(_Remarks)
            End Get
            Set(ByVal Value As String)
                ' Remarks are padded or cut to exactly 100 characters. PadRight(101) guarantees
                ' Remove(100) a valid index.
                _Remarks = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(101).Remove(100))
            End Set
        End Property

        Public Property LoginID() As String
            Get
                LoginID = Byte2String(_LoginID)
            End Get
            Set(ByVal Value As String)
                _LoginID = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property BranchID() As String
            Get
                BranchID = Byte2String(_BranchID)
            End Get
            Set(ByVal Value As String)
                _BranchID = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(21).Remove(20))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' No StructLayout attribute is given, so the default sequential layout of a Visual Basic
    ''' structure applies. The backing array is Public, so callers may fill it directly, and it must
    ''' then hold 20 bytes to marshal.
    ''' </summary>
    Public Structure ZoneRemarksValidateRequest
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Public _LoginID() As Byte

        Public Property LoginID() As String
            Get
                LoginID = Byte2String(_LoginID)
            End Get
            Set(ByVal Value As String)
                _LoginID = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(21).Remove(20))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Two single-byte status fields precede a 255-byte message, so the record is 257 bytes long.
    ''' </summary>
    Public Structure ZoneRemarksValidateResponse
        Public bStatus As Byte
        Public Success As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)> Private _Message() As Byte

        Public Property Message() As String
            Get
                ' VB Trim strips leading and trailing spaces, which removes the padding the setter
                ' adds, so callers get only the meaningful text.
                Message = Trim(Byte2String(_Message))
            End Get
            Set(ByVal Value As String)
                ' The parameter is reused to hold the fixed-width form: padded to 256 so that
                ' Remove(255) is valid, then cut to exactly 255 characters.
                Value = Value.PadRight(256).Remove(255)
                _Message = System.Text.Encoding.ASCII.GetBytes(Value)
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' The remarks text is the only field here: a bare 100-byte block under Pack 2.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stRemarks
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _Remarks() As Byte

        Public Property Remarks() As String
            Get
                Remarks = Byte2String(_Remarks)
            End Get
            Set(ByVal Value As String)
                _Remarks = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(101).Remove(100))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Pack 1 places the Short count, the inline array and the trailing flag byte with no alignment
    ''' gaps. Serializable also lets the structure go through .NET binary serialization as a whole.
    ''' </summary>
    <Serializable(), StructLayout(LayoutKind.Sequential, Pack:=1)> Public Structure AlertMessges
        ''' <summary>
        ''' cNoOfRecs is the SizeConst of Data, so the array is always marshaled as 50 slots
        ''' whatever Recs holds. Data must be allocated with 50 elements before marshaling.
        ''' </summary>
        Public Const cNoOfRecs As Integer = 50
        Public Recs As Short
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> Public Data() As AlertMessage_Data
        Private _SendComp As Byte
        Public Property SendComp() As Boolean
            Get
                ' Only a stored 1 reads as True; any other byte, such as 2 or 255 arriving from
                ' the wire, reads as False. The setter writes only 0 or 1.
                Return _SendComp = 1
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    _SendComp = 1
                Else
                    _SendComp = 0
                End If
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' With no StructLayout attribute, the default sequential layout orders a 300-byte message, a
    ''' 100-byte header, an Integer serial and a Long time.
    ''' </summary>
    <Serializable()> Public Structure AlertMessage_Data
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=300)> Private _Msg() As Byte 'Msg of Alert (Client Code, Alert Date etc...)
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=100)> Private _Header() As Byte 'Header!!!
        Public SrNo As Integer
        ''' <summary>
        ''' _TimeOfSend is a public raw Long with no property, so its unit and epoch are whatever
        ''' the producer and consumer agree on.
        ''' </summary>
        Public _TimeOfSend As Long
        Public Property Msg() As String 'body of the alert 
            Get
                Msg = Byte2String(_Msg)
            End Get
            Set(ByVal Value As String)
                ' String2Byte receives the same 300 as the SizeConst, so the array it returns
                ' matches the marshaled width.
                _Msg = String2Byte(Value, 300)
            End Set
        End Property

        Public Property Header() As String 'Alert Header
            Get
                Header = Byte2String(_Header)
            End Get
            Set(ByVal Value As String)
                ' The header is built to 100 bytes, matching its SizeConst just as the body is
                ' matched to 300.
                _Header = String2Byte(Value, 100)
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' A single alert carries its type, body and header text, a serial number, three delivery
    ''' switches stored as Integers, and a raw send time.
    ''' </summary>
    <Serializable()> Public Structure AlertMsg
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Private _MsgType() As Byte 'Type of Alert (Margin Surrender etc..)
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=300)> Private _Msg() As Byte 'Msg of Alert (Client Code, Alert Date etc...)
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=100)> Private _Header() As Byte 'Header!!!
        Public SrNo As Integer
        Public _WithSound As Integer
        Public _SendMail As Integer
        Public _ShowPopup As Integer
        ''' <summary>
        ''' The send time is a public raw Long with no conversion property, like its counterpart in
        ''' AlertMessage_Data.
        ''' </summary>
        Public _TimeOfSend As Long
        Public Property MsgType() As String  'Type of alert (Margin Surrender etc.)
            Get
                MsgType = Byte2String(_MsgType)
            End Get
            Set(ByVal Value As String)
                _MsgType = String2Byte(Value, 50 + 1)
            End Set
        End Property
        Public Property Msg() As String 'body of the alert 
            Get
                Msg = Byte2String(_Msg)
            End Get
            Set(ByVal Value As String)
                ' The body of a single alert uses the same 300-byte width as AlertMessage_Data, so
                ' the text keeps its length when copied between the two.
                _Msg = String2Byte(Value, 300)
            End Set
        End Property

        Public Property Header() As String 'Alert Header
            Get
                Header = Byte2String(_Header)
            End Get
            Set(ByVal Value As String)
                _Header = String2Byte(Value, 100)
            End Set
        End Property

        ''' <summary>
        ''' WithSound, SendMail and ShowPopup all map True to 1 and False to 0 in a 4-byte Integer.
        ''' On read, any value other than 1, including -1, counts as False.
        ''' </summary>
        Public Property WithSound() As Boolean  'If TRUE Sound else NO Sound
            Get
                Return _WithSound = 1
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    _WithSound = 1
                Else
                    _WithSound = 0
                End If
            End Set
        End Property
        Public Property SendMail() As Boolean ''If TRUE Sendmail
            Get
                Return _SendMail = 1
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    _SendMail = 1
                Else
                    _SendMail = 0
                End If
            End Set
        End Property
        Public Property ShowPopup() As Boolean 'if TRUE Popup else No
            Get
                Return _ShowPopup = 1
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    _ShowPopup = 1
                Else
                    _ShowPopup = 0
                End If
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Each of the three 1024-byte texts has a matching Integer switch: PopupText with Popup,
    ''' SoundText with Sound and TickerText with Ticker. The record is therefore dominated by 3072
    ''' bytes of text.
    ''' </summary>
    <Serializable()> Public Structure ClientAlerts
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Private _MsgType() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1024)> Private _PopupText() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1024)> Private _SoundText() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1024)> Private _TickerText() As Byte
        Public SrNo As Integer
        Public _Sound As Integer
        Public _Popup As Integer
        Public _Ticker As Integer
        Public _TimeOfSend As Long
        Public Property MsgType() As String
            Get
                MsgType = Byte2String(_MsgType)
            End Get
            Set(ByVal Value As String)
                _MsgType = String2Byte(Value, 50 + 1)
            End Set
        End Property
        Public Property PopupText() As String
            Get
                PopupText = Byte2String(_PopupText)
            End Get
            Set(ByVal Value As String)
                ' Popup, ticker and sound text are each built to 1024 bytes by String2Byte,
                ' matching their SizeConst.
                _PopupText = String2Byte(Value, 1024)
            End Set
        End Property
        Public Property TickerText() As String
            Get
                TickerText = Byte2String(_TickerText)
            End Get
            Set(ByVal Value As String)
                _TickerText = String2Byte(Value, 1024)
            End Set
        End Property
        Public Property SoundText() As String
            Get
                SoundText = Byte2String(_SoundText)
            End Get
            Set(ByVal Value As String)
                _SoundText = String2Byte(Value, 1024)
            End Set
        End Property
        ''' <summary>
        ''' Sound, Popup and Ticker share one rule: True is written as 1, and a read gives True only
        ''' for exactly 1.
        ''' </summary>
        Public Property Sound() As Boolean
            Get
                Return _Sound = 1
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    _Sound = 1
                Else
                    _Sound = 0
                End If
            End Set
        End Property
        Public Property Popup() As Boolean
            Get
                Return _Popup = 1
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    _Popup = 1
                Else
                    _Popup = 0
                End If
            End Set
        End Property
        Public Property Ticker() As Boolean
            Get
                Return _Ticker = 1
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    _Ticker = 1
                Else
                    _Ticker = 0
                End If
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' ErrNo and MsgCd are typed by the ErrorCodes and MessageCodes enumerations. Their marshaled
    ''' width follows those enumerations' underlying types, so changing an underlying type moves
    ''' every later field.
    ''' </summary>
    Public Structure GeneralError
        Public ErrNo As ErrorCodes
        Public MsgCd As MessageCodes
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=100)> Private _Msg() As Byte

        Public Property ClientCode() As String
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                ' The client code is built to 10 bytes and the message to 100, the same widths as
                ' their SizeConst values.
                _ClientCode = String2Byte(Value, 10)
            End Set
        End Property

        Public Property Msg() As String
            Get
                Msg = Byte2String(_Msg)
            End Get
            Set(ByVal Value As String)
                _Msg = String2Byte(Value, 100)
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' One batch carries 120 position rows inline, followed by the client, branch and category of
    ''' the batch and three numeric fields. Data must be allocated with exactly cNoOfRecs elements
    ''' before marshaling, and the whole record's size grows by 120 times any change to
    ''' stClientPosnDataoffline.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stOfflineOrders

        ''' <summary>
        ''' Int16 is enough for the count, and the constant also serves as the SizeConst of Data
        ''' below.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 120
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=cNoOfRecs)> Public Data() As stClientPosnDataoffline
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        ''' <summary>
        ''' Unlike ClientCode, this backing array is Public. Writing it directly skips the padding
        ''' in BranchCode, so it must then hold 10 bytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Public _BranchCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Private _Category() As Byte
        Public LedgerBalance As Long
        Public Pktcount As Integer
        Public MktIncDec As Long

        Public Property ClientCode() As String
            Get
                ClientCode = Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property BranchCode() As String
            Get
                BranchCode = Byte2String(_BranchCode)
            End Get
            Set(ByVal Value As String)
                _BranchCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property Category() As String
            Get
                Category = Byte2String(_Category)
            End Get
            Set(ByVal Value As String)
                ' The category is cut or padded to 4 characters: "EQ" is stored as "EQ" plus two
                ' spaces.
                _Category = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(5).Remove(4))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Partial Public Structure stClientPosnDataoffline
        ''' <summary>
        ''' The sixteen text fields declared here add up to 265 bytes, an odd count. Under Pack 2,
        ''' one pad byte is inserted before the Integer TokenNo that follows them.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Private _Exchange() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BSEScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _NSEScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ScripName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Private _Series() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _CCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Private _OptType() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Private _Category() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public _BranchCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _BranchName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _MACode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _MAName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ProductCOde() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _Instrument() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Private _AZCat() As Byte
        ''' <summary>
        ''' TokenNo and the Long quantities that follow are raw numbers with no scaling property.
        ''' </summary>
        Public TokenNo As Integer
        Public BOD As Long
        Public BuyQty As Long
        Public SellQty As Long
        Public Expiry As Long
        Public NetQty As Long
        Public AHCValue As Long
        Public MktIncDec As Long
        ''' <summary>
        ''' These Singles hold already-scaled whole numbers rather than amounts. Rates, averages,
        ''' last price, strike, liquidation value, booked and M2M figures use ten-thousandths;
        ''' margins, values, ledger, haircut and the numerator and denominator fields use
        ''' hundredths.
        ''' </summary>
        Private _BkdM2M As Single
        Private _Bkd As Single
        Private _M2M As Single
        Private _LiqVal As Single
        Private _HairCut As Single
        Private _TotValAHC As Single
        Private _StrikePrice As Single
        Private _BuyValue As Single
        Private _SellValue As Single
        Private _Rate As Single
        Private _BuyAvgRate As Single
        Private _SellAvgRate As Single
        Private _LastRate As Single
        Private _SPANMgn As Single
        Private _ExpMgn As Single
        Private _SpotPrice As Single
        Private _BODValue As Single
        Private _NetValue As Single
        Private _Ledger As Single
        Private _AdditionalMgn As Single
        Private _SpecialMgn As Single
        Private _TenderMgn As Single
        Private _TotalMgn As Single
        Private _Price_Denominator As Single
        Private _General_Denominator As Single
        Private _General_Numerator As Single
        Private _Price_Numerator As Single
        Private _NBFCQty As Single
        Private _IntraQty As Single


        Public Property Exchange() As String
            Get
                Exchange = Byte2String(_Exchange)
            End Get
            Set(ByVal Value As String)
                ' The exchange text is cut or padded to 5 characters; a name longer than 5 loses
                ' its tail.
                _Exchange = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(6).Remove(5))
            End Set
        End Property

        Public Property OptType() As String
            Get
                OptType = Byte2String(_OptType)
            End Get
            Set(ByVal Value As String)
                ' The option type is kept to 3 characters, padding shorter values with spaces.
                _OptType = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(4).Remove(3))
            End Set
        End Property

        Public Property Category() As String
            Get
                Category = Byte2String(_Category)
            End Get
            Set(ByVal Value As String)
                _Category = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(5).Remove(4))
            End Set
        End Property

        Public Property BranchCode() As String
            Get
                BranchCode = Byte2String(_BranchCode)
            End Get
            Set(ByVal Value As String)
                _BranchCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property BranchName() As String
            Get
                BranchName = Byte2String(_BranchName)
            End Get
            Set(ByVal Value As String)
                _BranchName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property BSEScripCode() As String
            Get
                BSEScripCode = Byte2String(_BSEScripCode)
            End Get
            Set(ByVal Value As String)
                _BSEScripCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property NSEScripCode() As String
            Get
                NSEScripCode = Byte2String(_NSEScripCode)
            End Get
            Set(ByVal Value As String)
                ' NSE scrip codes get 15 characters while BSE codes get 10, matching the two
                ' SizeConst values above.
                _NSEScripCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property ScripName() As String
            Get
                ScripName = Byte2String(_ScripName)
            End Get
            Set(ByVal Value As String)
                _ScripName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property SymbolSeries() As String
            Get
                SymbolSeries = Byte2String(_SymbolSeries)
            End Get
            Set(ByVal Value As String)
                ' The symbol-series text uses the full 50 bytes, while ScripName above is limited
                ' to 20.
                _SymbolSeries = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property Series() As String
            Get
                Series = Byte2String(_Series)
            End Get
            Set(ByVal Value As String)
                _Series = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(3).Remove(2))
            End Set
        End Property

        Public Property CCode() As String
            Get
                CCode = Byte2String(_CCode)
            End Get
            Set(ByVal Value As String)
                _CCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property MACode() As String
            Get
                ' Unlike most getters here, MACode, MAName and ProductCode trim their result, so
                ' callers receive the text without the setter's padding spaces.
                Return Byte2String(_MACode).Trim
            End Get
            Set(ByVal Value As String)
                _MACode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property MAName() As String
            Get
                Return Byte2String(_MAName).Trim
            End Get
            Set(ByVal Value As String)
                _MAName = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property ProductCode() As String
            Get
                Return Byte2String(_ProductCOde).Trim()
            End Get
            Set(ByVal Value As String)
                _ProductCOde = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property Instrument() As String
            Get
                Instrument = Byte2String(_Instrument)
            End Get
            Set(ByVal Value As String)
                _Instrument = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property AZCat() As String
            Get
                AZCat = Byte2String(_AZCat)
            End Get
            Set(ByVal Value As String)
                ' PadRight(2).Remove(1) keeps only the first character, and an empty input becomes
                ' a single space.
                _AZCat = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(2).Remove(1))
            End Set
        End Property


        ''' <summary>
        ''' Rates are kept in ten-thousandths: 123.4567 is stored as 1234567 and divided back to
        ''' 123.4567. A Single holds whole numbers exactly only up to 16,777,216, so all four
        ''' decimals survive only while the rate stays below 1677.7216.
        ''' </summary>
        Public Property Rate() As Single
            Get
                Return _Rate / 10000
            End Get
            Set(ByVal Value As Single)
                ' CLng rounds the scaled value to the nearest whole number before it is stored, so
                ' a fifth decimal is rounded away: 10.12346 becomes 101235.
                _Rate = CLng(Value * 10000)
            End Set
        End Property

        Public Property BuyAvgRate() As Single
            Get
                Return _BuyAvgRate / 10000
            End Get
            Set(ByVal Value As Single)
                _BuyAvgRate = CLng(Value * 10000)
            End Set
        End Property
        ''' <summary>
        ''' LiqVal assigns the result to the property name instead of using Return, but it divides
        ''' by the same 10000 as the rates.
        ''' </summary>
        Public Property LiqVal() As Single
            Get
                LiqVal = _LiqVal / 10000
            End Get
            Set(ByVal Value As Single)
                _LiqVal = CLng(Value * 10000)
            End Set
        End Property

        Public Property M2M() As Single
            Get
                Return _M2M / 10000
            End Get
            Set(ByVal Value As Single)
                _M2M = CLng(Value * 10000)
            End Set
        End Property

        Public Property Bkd() As Single
            Get
                Return _Bkd / 10000
            End Get
            Set(ByVal Value As Single)
                _Bkd = CLng(Value * 10000)
            End Set
        End Property

        Public Property BkdM2M() As Single
            Get
                Return _BkdM2M / 10000
            End Get
            Set(ByVal Value As Single)
                _BkdM2M = CLng(Value * 10000)
            End Set
        End Property

        Public Property SellAvgRate() As Single
            Get
                Return _SellAvgRate / 10000
            End Get
            Set(ByVal Value As Single)
                _SellAvgRate = CLng(Value * 10000)
            End Set
        End Property

        Public Property LastRate() As Single
            Get
                Return _LastRate / 10000
            End Get
            Set(ByVal Value As Single)
                _LastRate = CLng(Value * 10000)
            End Set
        End Property

        ''' <summary>
        ''' SPANMgn drops to hundredths: 1500.25 is stored as 150025. Reading the backing field with
        ''' the 10000 factor used for rates would be off by a factor of 100.
        ''' </summary>
        Public Property SPANMgn() As Single
            Get
                Return _SPANMgn / 100
            End Get
            Set(ByVal Value As Single)
                _SPANMgn = CLng(Value * 100)
            End Set
        End Property

        ''' <summary>
        ''' The numerator and denominator fields are also hundredths, so a denominator of 1 is
        ''' stored as 100.
        ''' </summary>
        Public Property Price_Denominator() As Single
            Get
                Return _Price_Denominator / 100
            End Get
            Set(ByVal Value As Single)
                _Price_Denominator = CLng(Value * 100)
            End Set
        End Property

        Public Property General_Denominator() As Single
            Get
                Return _General_Denominator / 100
            End Get
            Set(ByVal Value As Single)
                _General_Denominator = CLng(Value * 100)
            End Set
        End Property

        Public Property General_Numerator() As Single
            Get
                Return _General_Numerator / 100
            End Get
            Set(ByVal Value As Single)
                _General_Numerator = CLng(Value * 100)
            End Set
        End Property

        Public Property Price_Numerator() As Single
            Get
                Return _Price_Numerator / 100
            End Get
            Set(ByVal Value As Single)
                _Price_Numerator = CLng(Value * 100)
            End Set
        End Property

        Public Property ExpMgn() As Single
            Get
                Return _ExpMgn / 100
            End Get
            Set(ByVal Value As Single)
                _ExpMgn = CLng(Value * 100)
            End Set
        End Property

        Public Property StrikePrice() As Single
            Get
                Return _StrikePrice / 10000
            End Get
            Set(ByVal Value As Single)
                ' Unlike the other setters, this one has no CLng, so the product is stored
                ' unrounded: 12.34567 is kept as about 123456.7.
                _StrikePrice = Value * 10000
            End Set
        End Property

        ''' <summary>
        ''' SpotPrice uses hundredths while LastRate and StrikePrice use ten-thousandths: a spot of
        ''' 250.75 is stored as 25075.
        ''' </summary>
        Public Property SpotPrice() As Single
            Get
                Return _SpotPrice / 100
            End Get
            Set(ByVal Value As Single)
                _SpotPrice = CLng(Value * 100)
            End Set
        End Property

        Public Property BODValue() As Single
            Get
                Return _BODValue / 100
            End Get
            Set(ByVal Value As Single)
                _BODValue = CLng(Value * 100)
            End Set
        End Property

        Public Property BuyValue() As Single
            Get
                Return _BuyValue / 100
            End Get
            Set(ByVal Value As Single)
                _BuyValue = CLng(Value * 100)
            End Set
        End Property

        Public Property SellValue() As Single
            Get
                Return _SellValue / 100
            End Get
            Set(ByVal Value As Single)
                _SellValue = CLng(Value * 100)
            End Set
        End Property

        Public Property NetValue() As Single
            Get
                Return _NetValue / 100
            End Get
            Set(ByVal Value As Single)
                _NetValue = CLng(Value * 100)
            End Set
        End Property

        ''' <summary>
        ''' The ledger figure is kept in hundredths like the other values; 1000.5 becomes 100050.
        ''' </summary>
        Public Property Ledger() As Single
            Get
                Return _Ledger / 100
            End Get
            Set(ByVal Value As Single)
                _Ledger = CLng(Value * 100)
            End Set
        End Property

        Public Property Haircut() As Single
            Get
                Return _HairCut / 100
            End Get
            Set(ByVal Value As Single)
                _HairCut = CLng(Value * 100)
            End Set
        End Property

        Public Property TotValAHC() As Single
            Get
                Return _TotValAHC / 100
            End Get
            Set(ByVal Value As Single)
                _TotValAHC = CLng(Value * 100)
            End Set
        End Property

        Public Property AdditionalMgn() As Single
            Get
                Return _AdditionalMgn / 100
            End Get
            Set(ByVal Value As Single)
                _AdditionalMgn = CLng(Value * 100)
            End Set
        End Property

        Public Property SpecialMgn() As Single
            Get
                Return _SpecialMgn / 100
            End Get
            Set(ByVal Value As Single)
                _SpecialMgn = CLng(Value * 100)
            End Set
        End Property

        Public Property TenderMgn() As Single
            Get
                Return _TenderMgn / 100
            End Get
            Set(ByVal Value As Single)
                _TenderMgn = CLng(Value * 100)
            End Set
        End Property

        ''' <summary>
        ''' The total margin is stored exactly as given in hundredths. The setter does not add up
        ''' the SPAN, exposure, additional, special or tender margins.
        ''' </summary>
        Public Property TotalMgn() As Single
            Get
                Return _TotalMgn / 100
            End Get
            Set(ByVal Value As Single)
                _TotalMgn = CLng(Value * 100)
            End Set
        End Property


    End Structure
End Module
