' Defines the fixed-size records that the client and server exchange for login, logout, password
' change, version checks, menus, mail settings and client lists, plus a helper that turns a string
' into a padded byte buffer. Each text field is kept in a private Byte array whose MarshalAs
' SizeConst gives its width. A String property pads or cuts the text to exactly that width with
' PadRight(n+1).Remove(n) before ASCII encoding, so the array always matches the marshalled size.
' Getters decode through mdlCommon.Byte2String, and many of them trim the spaces the setter added.
' In a structure made with Dim or New rather than unmarshalled, each backing array stays Nothing
' until its property is set.
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports ClassLibrary.clsException
Imports ClassLibrary.mdlCommon
Imports ClientServer
Imports ClientServer.mdlCommon

Partial Public Module mdlStructures
    ''' <summary>
    ''' Returns exactly iSize ASCII bytes: shorter text is padded with spaces and longer text is
    ''' cut. PadRight asks for one character more than needed, so the string is always longer than
    ''' iSize and Remove(iSize) always gets a valid start index. PadRight never shortens a string,
    ''' so longer text reaches Remove whole. For example, ("AB", 5) pads to "AB" plus four spaces (6
    ''' characters), and Remove leaves "AB" plus three spaces, which is 5 bytes. ("ABCDEFG", 5)
    ''' gives "ABCDE". Characters outside ASCII encode as '?', and a Nothing value fails on
    ''' PadRight.
    ''' </summary>
    Public Function String2Byte(ByVal value As String, iSize As Integer) As Byte()
        Return ASCIIEncoding.ASCII.GetBytes(value.PadRight(iSize + 1).Remove(iSize))
    End Function

#Region "Login-Structs"

#Region "ErrormsgStruct"
    ''' <summary>
    ''' Carries a 255-character error text with a MessageCodes value and an exchange segment. No
    ''' StructLayout attribute is given, so the Visual Basic default of sequential layout with
    ''' default packing applies.
    ''' </summary>
    Public Structure ErrorMessage
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)> Private _ErrorMessage() As Byte
        Dim MsgCd As MessageCodes
        Dim seg As Custom.ExchSegment
        Property ErrorMessage As String
            Get
                ' Trim drops the pad spaces the setter adds, so text set as "Bad login" reads back
                ' without its 246 trailing blanks.
                Return Trim(mdlCommon.Byte2String(_ErrorMessage))
            End Get
            Set(value As String)
                ' Padding to 256 and then removing from index 255 leaves exactly 255 characters,
                ' matching SizeConst; anything past character 255 is lost.
                value = value.PadRight(256).Remove(255)
                _ErrorMessage = ASCIIEncoding.ASCII.GetBytes(value)
            End Set
        End Property
    End Structure

#End Region

    ''' <summary>
    ''' With sequential layout and Pack 2, iMsgTyp sits at offset 0, the message text at 2 and the
    ''' login ID at 1025. Byte arrays need no alignment, so no padding falls between them.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=2)>
    Public Structure stMessageAll
        Dim iMsgTyp As Short
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1023)> Private m_Msg() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private m_LoginID() As Byte

        Property Msg As String
            Get
                ' There is no Trim here, so whatever pad spaces Byte2String leaves are handed back
                ' to the caller.
                Return mdlCommon.Byte2String(m_Msg)
            End Get
            Set(value As String)
                ' Cut or padded to 1023 characters to match SizeConst; a Nothing value throws on
                ' PadRight.
                m_Msg = ASCIIEncoding.ASCII.GetBytes(value.PadRight(1024).Remove(1023))
            End Set
        End Property

        Property LoginID As String
            Get
                Return mdlCommon.Byte2String(m_LoginID)
            End Get
            Set(value As String)
                ' The login ID is held to 10 characters; "USER1" is stored as "USER1" followed by
                ' five spaces.
                m_LoginID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

    End Structure

#Region "Clients"

#Region "LoginRequest"
    ''' <summary>
    ''' Login request sent by a client: fixed-width text for the code, password, addresses and
    ''' machine identifiers, followed by a request number and a last-login value. With no Pack
    ''' attribute, default packing decides the offsets.
    ''' </summary>
    Public Structure ClientLoginRequest
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Private _Password() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _LocalIP() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _PublicIP() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _HDSerialNumber() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _MACAddress() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _MachineID() As Byte
        ''' <summary>
        ''' The seven text arrays total 145 bytes, so RequestNo sits at offset 145. Default packing
        ''' then moves LastLoginDt, an 8-byte Long, from 146 up to offset 152.
        ''' </summary>
        Dim RequestNo As Byte
        Dim LastLoginDt As Long
        Property ClientCode As String
            Get
                ' Trim removes the setter's padding, and it also removes any leading or trailing
                ' spaces the caller really sent.
                Return Trim(mdlCommon.Byte2String(_ClientCode))
            End Get
            Set(value As String)
                ' Held to 20 characters, as SizeConst requires; a 25-character code keeps only its
                ' first 20.
                value = value.PadRight(21).Remove(20)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(value)
            End Set
        End Property
        Property Password As String
            Get
                Return Trim(mdlCommon.Byte2String(_Password))
            End Get
            Set(value As String)
                ' 40-character field padded with spaces. Because the getter trims, trailing spaces
                ' that are part of the value do not survive a round trip.
                value = value.PadRight(41).Remove(40)
                _Password = ASCIIEncoding.ASCII.GetBytes(value)
            End Set
        End Property

        Property LocalIP As String
            Get
                Return Trim(mdlCommon.Byte2String(_LocalIP))
            End Get
            Set(value As String)
                ' 15 characters holds the longest dotted IPv4 form, four 3-digit parts and three
                ' dots. Longer text is cut at 15.
                value = value.PadRight(16).Remove(15)
                _LocalIP = ASCIIEncoding.ASCII.GetBytes(value)
            End Set
        End Property

        Property PublicIP As String
            Get
                Return Trim(mdlCommon.Byte2String(_PublicIP))
            End Get
            Set(value As String)
                value = value.PadRight(16).Remove(15)
                _PublicIP = ASCIIEncoding.ASCII.GetBytes(value)
            End Set
        End Property

        Property HDSerialNumber As String
            Get
                Return Trim(mdlCommon.Byte2String(_HDSerialNumber))
            End Get
            Set(value As String)
                ' The serial number is held to 15 characters.
                value = value.PadRight(16).Remove(15)
                _HDSerialNumber = ASCIIEncoding.ASCII.GetBytes(value)
            End Set
        End Property

        Property MACAddress As String
            Get
                Return Trim(mdlCommon.Byte2String(_MACAddress))
            End Get
            Set(value As String)
                ' Held to 20 characters.
                value = value.PadRight(21).Remove(20)
                _MACAddress = ASCIIEncoding.ASCII.GetBytes(value)
            End Set
        End Property

        Property MachineID As String
            Get
                Return Trim(mdlCommon.Byte2String(_MachineID))
            End Get
            Set(value As String)
                ' Held to 20 characters, padded with spaces.
                value = value.PadRight(21).Remove(20)
                _MachineID = ASCIIEncoding.ASCII.GetBytes(value)
            End Set
        End Property
    End Structure
#End Region

#Region "LoginRequest"
    ''' <summary>
    ''' Same fields in the same order as ClientLoginRequest, with ConnectionType and
    ''' ScripMasterbinStatus appended. Every field up to LastLoginDt therefore keeps the same offset
    ''' in both records.
    ''' </summary>
    Public Structure ClientLoginRequestNEW
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Private _Password() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _LocalIP() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _PublicIP() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _HDSerialNumber() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _MACAddress() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _MachineID() As Byte
        Dim RequestNo As Byte
        Dim LastLoginDt As Long
        Dim ConnectionType As Int16
        Dim ScripMasterbinStatus As Int16
        ''' <summary>
        ''' The setters below use the same widths as ClientLoginRequest, so the same text encodes to
        ''' the same bytes in either record.
        ''' </summary>
        Property ClientCode As String
            Get
                Return Trim(mdlCommon.Byte2String(_ClientCode))
            End Get
            Set(value As String)
                value = value.PadRight(21).Remove(20)
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(value)
            End Set
        End Property
        Property Password As String
            Get
                Return Trim(mdlCommon.Byte2String(_Password))
            End Get
            Set(value As String)
                ' Held to 40 characters; trailing spaces in the value are lost on read because the
                ' getter trims.
                value = value.PadRight(41).Remove(40)
                _Password = ASCIIEncoding.ASCII.GetBytes(value)
            End Set
        End Property

        Property LocalIP As String
            Get
                Return Trim(mdlCommon.Byte2String(_LocalIP))
            End Get
            Set(value As String)
                ' Held to 15 characters, enough for a dotted IPv4 address.
                value = value.PadRight(16).Remove(15)
                _LocalIP = ASCIIEncoding.ASCII.GetBytes(value)
            End Set
        End Property

        Property PublicIP As String
            Get
                Return Trim(mdlCommon.Byte2String(_PublicIP))
            End Get
            Set(value As String)
                value = value.PadRight(16).Remove(15)
                _PublicIP = ASCIIEncoding.ASCII.GetBytes(value)
            End Set
        End Property

        Property HDSerialNumber As String
            Get
                Return Trim(mdlCommon.Byte2String(_HDSerialNumber))
            End Get
            Set(value As String)
                ' Held to 15 characters.
                value = value.PadRight(16).Remove(15)
                _HDSerialNumber = ASCIIEncoding.ASCII.GetBytes(value)
            End Set
        End Property

        Property MACAddress As String
            Get
                Return Trim(mdlCommon.Byte2String(_MACAddress))
            End Get
            Set(value As String)
                ' Held to 20 characters.
                value = value.PadRight(21).Remove(20)
                _MACAddress = ASCIIEncoding.ASCII.GetBytes(value)
            End Set
        End Property

        Property MachineID As String
            Get
                Return Trim(mdlCommon.Byte2String(_MachineID))
            End Get
            Set(value As String)
                ' Held to 20 characters.
                value = value.PadRight(21).Remove(20)
                _MachineID = ASCIIEncoding.ASCII.GetBytes(value)
            End Set
        End Property
    End Structure
#End Region

#Region "EXE-Version"
    ''' <summary>
    ''' Holds a single 15-character version text.
    ''' </summary>
    Public Structure ClientEXEVerNo
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _VerNo() As Byte
        Property VerNo As String
            Get
                Return Trim(mdlCommon.Byte2String(_VerNo))
            End Get
            Set(value As String)
                ' A version string longer than 15 characters is cut, and the getter trims the
                ' padding back off.
                _VerNo = ASCIIEncoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property
    End Structure
#End Region

#Region "TestStruct"
    ''' <summary>
    ''' Wraps an 8000-byte SQL text buffer; text longer than 8000 characters is cut.
    ''' </summary>
    Public Structure TEST
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8000)> Private _SQL() As Byte
        Property SQL As String
            Get
                Return Trim(mdlCommon.Byte2String(_SQL))
            End Get
            Set(value As String)
                ' PadRight(8001) builds the full 8000-character block even for short text, so
                ' every set allocates the whole buffer.
                _SQL = ASCIIEncoding.ASCII.GetBytes(value.PadRight(8001).Remove(8000))
            End Set
        End Property
    End Structure
#End Region

#Region "LoginResponse"
    ''' <summary>
    ''' Server's answer to a login. It holds a success flag, rights, port, product, server time,
    ''' message text, broadcast address, application and branch names, nine ClientVersion records
    ''' and segment values. Fields without MarshalAs, such as the numbers, the enum and the
    ''' Booleans, take the marshaller's default sizes under default packing.
    ''' </summary>
    Public Structure ClientLoginResponse
        ''' <summary>
        ''' Declared as a Byte so it takes exactly one byte; Success maps it to and from a Boolean.
        ''' </summary>
        Dim _Success As Byte
        Dim isIDBound As Byte
        Dim Value As Integer
        Dim UserRight As Integer
        ''' <summary>
        ''' A Visual Basic Long is 8 bytes, so this port value occupies 8 bytes in the record.
        ''' </summary>
        Dim iBCASTPort As Long
        Dim Product As Int64
        ''' <summary>
        ''' The date travels as an OLE date (8 bytes, as a marshalled Date would): read and written
        ''' through DateTime below.
        ''' </summary>
        Private _DateTime As Double
        Dim isNewVersionRel As Byte
        ''' <summary>
        ''' A Boolean with no MarshalAs marshals by default as a 4-byte BOOL, unlike the one-byte
        ''' Byte flags before it.
        ''' </summary>
        Dim bCalcOptionPL As Boolean
        Dim AutoRefresh As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)> Private _Message() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _BroadCastIP() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _AppName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Private _ClientType() As Byte
        Dim LastLoginDt As Long
        ''' <summary>
        ''' Nine ClientVersion records are laid inline in this record, each with its own fixed-width
        ''' text. The array is Nothing in a newly declared structure until it is assigned.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Dim ClientVersion() As ClientVersion
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _Name() As Byte
        Dim Seg4Trading As UShort
        ''' <summary>
        ''' Seg4Trading is a 2-byte UShort while Seg4Viewing is a 4-byte Integer, so the two take
        ''' different widths in the record.
        ''' </summary>
        Dim Seg4Viewing As Integer
        Dim iAction2Perform As eAction2Perform
        Dim bisHO As Boolean

        ''' <summary>
        ''' A zero _DateTime reads as the OLE base date, and 1.5 reads as noon of the following day.
        ''' </summary>
        Property DateTime As Date
            Get
                Return Date.FromOADate(_DateTime)
            End Get
            Set(value As Date)
                ' ToOADate keeps whole days in the integer part and the time of day as a fraction;
                ' 6 p.m. adds 0.75.
                _DateTime = value.ToOADate
            End Set
        End Property
        Property Success As Boolean
            Get
                ' Only a byte of exactly 1 reads as True; 0, 2 or any other value reads as False.
                Return _Success = 1
            End Get
            Set(value As Boolean)
                ' The setter writes only 0 or 1, the two values the getter tells apart.
                If value Then
                    _Success = 1
                Else
                    _Success = 0
                End If
            End Set
        End Property
        Property Name As String
            Get
                Return Trim(mdlCommon.Byte2String(_Name))
            End Get
            Set(value As String)
                ' Held to 100 characters.
                value = value.PadRight(101).Remove(100)
                _Name = ASCIIEncoding.ASCII.GetBytes(value)
            End Set
        End Property

        ''' <summary>
        ''' Error message
        ''' </summary>
        Property Msg As String
            Get
                ' Trim removes the padding added by the setter.
                Return Trim(mdlCommon.Byte2String(_Message))
            End Get
            Set(value As String)
                value = value.PadRight(256).Remove(255)
                _Message = ASCIIEncoding.ASCII.GetBytes(value)
            End Set
        End Property
        ''' <summary>
        ''' The same message under the name the server's login code writes it.
        ''' </summary>
        Property Message As String
            Get
                ' Reads and writes go through Msg, so both names share the one 255-byte buffer and
                ' the same padding rule.
                Return Msg
            End Get
            Set(value As String)
                Msg = value
            End Set
        End Property

        Property BroadCastIP As String
            Get
                Return Trim(mdlCommon.Byte2String(_BroadCastIP))
            End Get
            Set(value As String)
                ' Held to 50 characters.
                _BroadCastIP = ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Property BranchID As String
            Get
                Return Trim(mdlCommon.Byte2String(_BranchID))
            End Get
            Set(value As String)
                ' Held to 15 characters.
                _BranchID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        Property AppName As String
            Get
                Return Trim(mdlCommon.Byte2String(_AppName))
            End Get
            Set(value As String)
                ' Held to 100 characters.
                _AppName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property

        Property ClientType As String
            Get
                Return Trim(mdlCommon.Byte2String(_ClientType))
            End Get
            Set(value As String)
                ' Held to 3 characters; "ABCD" is stored as "ABC".
                _ClientType = ASCIIEncoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property
    End Structure
#End Region

    ''' <summary>
    ''' One version entry: a 32-bit modification value, a 20-character version text exposed through
    ''' f, and a 30-character file name.
    ''' </summary>
    Public Structure ClientVersion
        Dim lastModified As UInt32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Dim _ClientVersion() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Dim _FileName() As Byte

        Property f As String
            Get
                ' This getter does not trim, so pad spaces come back as Byte2String returns them.
                Return mdlCommon.Byte2String(_ClientVersion)
            End Get
            Set(value As String)
                _ClientVersion = ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Property FileName As String
            Get
                ' Returns an empty string while _FileName is Nothing, as in a default
                ' ClientVersion, rather than passing Nothing to Byte2String.
                If IsNothing(_FileName) Then Return "" Else Return mdlCommon.Byte2String(_FileName)
            End Get
            Set(value As String)
                ' Held to 30 characters.
                _FileName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
    End Structure

#End Region

#Region "LogOutRequest"
    ''' <summary>
    ''' Logout request: a 20-character login ID followed by the Relogin byte. The property declared
    ''' between them takes no space, so Relogin sits right after the 20 ID bytes.
    ''' </summary>
    Public Structure LogoutRequest
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Dim _LoginID() As Byte
        Property LoginID As String
            Get
                Return mdlCommon.Byte2String(_LoginID)
            End Get
            Set(value As String)
                ' Held to 20 characters, untrimmed on read.
                _LoginID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Dim Relogin As Byte
    End Structure
#End Region

#Region "Positions & Limits"
    ''' <summary>
    ''' A request carrying only a 20-character login ID.
    ''' </summary>
    Public Structure PLMRequest
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Dim _LoginID() As Byte
        Property LoginID As String
            Get
                Return mdlCommon.Byte2String(_LoginID)
            End Get
            Set(value As String)
                _LoginID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' A status byte followed by a 255-character message.
    ''' </summary>
    Public Structure PLMResponse
        Dim bStatus As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)> Private _Message() As Byte
        Property Message As String
            Get
                Return Trim(mdlCommon.Byte2String(_Message))
            End Get
            Set(value As String)
                ' Held to 255 characters; the getter trims the padding.
                value = value.PadRight(256).Remove(255)
                _Message = ASCIIEncoding.ASCII.GetBytes(value)
            End Set
        End Property
    End Structure
#End Region

#Region "Password Change"

#Region "Request"
    ''' <summary>
    ''' Password-change request. Unlike the login request, the two addresses travel as 32-bit
    ''' numbers rather than text, and the client code and machine ID are 12 characters wide instead
    ''' of 20.
    ''' </summary>
    Public Structure ClientPwdChgRequest
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Private _OldPassword() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Private _NewPassword() As Byte
        ''' <summary>
        ''' Kept as a UInt32; the LocalIP and PublicIP properties convert between this number and
        ''' dotted text.
        ''' </summary>
        Private _LocalIP As UInt32
        Private _PublicIP As UInt32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _HDSrNo() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _MACAddress() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Private _MachineID() As Byte

        Property ClientCode As String
            Get
                ' Decodes the bytes directly, drops NUL characters such as those from a
                ' zero-filled buffer, then trims spaces. A zero-filled field therefore reads as an
                ' empty string.
                Return Trim(System.Text.ASCIIEncoding.ASCII.GetString(_ClientCode).Replace(vbNullChar, ""))
            End Get
            Set(value As String)
                ' Held to 12 characters; a 20-character code that fits the login request loses its
                ' last 8 characters here.
                _ClientCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(13).Remove(12))
            End Set
        End Property

        Property OldPassword As String
            Get
                Return Trim(System.Text.ASCIIEncoding.ASCII.GetString(_OldPassword).Replace(vbNullChar, ""))
            End Get
            Set(value As String)
                ' Held to 40 characters.
                _OldPassword = ASCIIEncoding.ASCII.GetBytes(value.PadRight(41).Remove(40))
            End Set
        End Property

        Property NewPassword As String
            Get
                Return Trim(System.Text.ASCIIEncoding.ASCII.GetString(_NewPassword).Replace(vbNullChar, ""))
            End Get
            Set(value As String)
                _NewPassword = ASCIIEncoding.ASCII.GetBytes(value.PadRight(41).Remove(40))
            End Set
        End Property

        Property LocalIP As String
            Get
                ' IPAddress takes a Long, so CLng widens the UInt32, and every UInt32 value lies
                ' in the constructor's accepted range. The lowest byte becomes the first octet, so
                ' &H04030201 reads back with octets 1, 2, 3 and 4 in that order.
                Return New System.Net.IPAddress(CLng(_LocalIP)).ToString()
            End Get
            Set(value As String)
                ' ClientServer.mdlCommon.GetIPAddress produces the stored number. The getter's
                ' byte order must match what that function returns for a set followed by a get to
                ' give back the same text.
                _LocalIP = ClientServer.mdlCommon.GetIPAddress(value)
            End Set
        End Property

        Property PublicIP As String
            Get
                ' Same conversion as LocalIP.
                Return New System.Net.IPAddress(CLng(_PublicIP)).ToString()
            End Get
            Set(value As String)
                _PublicIP = ClientServer.mdlCommon.GetIPAddress(value)
            End Set
        End Property

        Property HDSerialNumber As String
            Get
                Return Trim(System.Text.ASCIIEncoding.ASCII.GetString(_HDSrNo).Replace(vbNullChar, ""))
            End Get
            Set(value As String)
                ' Held to 15 characters.
                _HDSrNo = ASCIIEncoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        Property MACAddress As String
            Get
                Return Trim(System.Text.ASCIIEncoding.ASCII.GetString(_MACAddress).Replace(vbNullChar, ""))
            End Get
            Set(value As String)
                ' Held to 20 characters.
                _MACAddress = ASCIIEncoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Property MachineID As String
            Get
                Return Trim(System.Text.ASCIIEncoding.ASCII.GetString(_MachineID).Replace(vbNullChar, ""))
            End Get
            Set(value As String)
                ' Held to 12 characters.
                _MachineID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(13).Remove(12))
            End Set
        End Property
    End Structure
#End Region

#Region "Response"
    ''' <summary>
    ''' Reply to a password change: a success byte and a 50-character message.
    ''' </summary>
    Public Structure ClientPwdChgResponse
        Dim _Success As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _Msg() As Byte

        Property Success As Boolean
            Get
                ' Only 1 counts as success.
                Return _Success = 1
            End Get
            Set(value As Boolean)
                If value Then
                    _Success = 1
                Else
                    _Success = 0
                End If
            End Set
        End Property

        Property Msg As String
            Get
                ' NULs are removed before trimming, so a zero-filled buffer reads as an empty
                ' string.
                Return Trim(System.Text.ASCIIEncoding.ASCII.GetString(_Msg).Replace(vbNullChar, ""))
            End Get
            Set(value As String)
                ' Held to 50 characters, so a longer reply text is cut.
                _Msg = ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
    End Structure
#End Region

#End Region

#End Region

#Region "UsrMenuStruct"
    ''' <summary>
    ''' A 10000-byte menu text and a 25-byte user type. Both fields are byte arrays, so Pack 2 adds
    ''' no padding and the record is 10025 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=2)>
    Public Structure UsrMenuResponse
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10000)> Private _UsrMenu() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=25)> Private _UsrType() As Byte
        Property UsrMenu As String
            Get
                ' Not trimmed; the caller receives the text as Byte2String returns it.
                Return mdlCommon.Byte2String(_UsrMenu)
            End Get
            Set(value As String)
                ' Builds a full 10000-character string on every set, however short the menu text
                ' is.
                _UsrMenu = ASCIIEncoding.ASCII.GetBytes(value.PadRight(10001).Remove(10000))
            End Set
        End Property
        Property UsrType As String
            Get
                Return mdlCommon.Byte2String(_UsrType)
            End Get
            Set(value As String)
                _UsrType = ASCIIEncoding.ASCII.GetBytes(value.PadRight(26).Remove(25))
            End Set
        End Property
    End Structure

#End Region

#Region "Contact"
    ''' <summary>
    ''' Mail settings: host, sender, copy and blind-copy addresses, password and display name as
    ''' fixed text, plus a loaded flag. Every field is byte-sized, so the record is 255 + 5×100 + 1
    ''' = 756 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=2)>
    Public Structure EmailDetails
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)> Private _Host() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _FromEmailAdd() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _CCEmailAdd() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _BCCEmailAdd() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _EmailPwd() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _DisplayName() As Byte
        Private _isLoaded As Byte

        Property Host As String
            Get
                ' Replace removes any NUL characters in the decoded text before Trim strips the
                ' pad spaces.
                Return Trim(mdlCommon.Byte2String(_Host).Replace(vbNullChar, ""))
            End Get
            Set(value As String)
                ' Held to 255 characters.
                _Host = ASCIIEncoding.ASCII.GetBytes(value.PadRight(256).Remove(255))
            End Set
        End Property

        Property FromEmailAdd As String
            Get
                Return Trim(mdlCommon.Byte2String(_FromEmailAdd).Replace(vbNullChar, ""))
            End Get
            Set(value As String)
                ' Held to 100 characters; the same width applies to the copy, blind-copy, password
                ' and display-name fields.
                _FromEmailAdd = ASCIIEncoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Property CCEmailAdd As String
            Get
                Return Trim(mdlCommon.Byte2String(_CCEmailAdd).Replace(vbNullChar, ""))
            End Get
            Set(value As String)
                _CCEmailAdd = ASCIIEncoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Property BCCEmailAdd As String
            Get
                Return Trim(mdlCommon.Byte2String(_BCCEmailAdd).Replace(vbNullChar, ""))
            End Get
            Set(value As String)
                _BCCEmailAdd = ASCIIEncoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Property EmailPwd As String
            Get
                Return Trim(mdlCommon.Byte2String(_EmailPwd).Replace(vbNullChar, ""))
            End Get
            Set(value As String)
                _EmailPwd = ASCIIEncoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Property DisplayName As String
            Get
                Return Trim(mdlCommon.Byte2String(_DisplayName).Replace(vbNullChar, ""))
            End Get
            Set(value As String)
                _DisplayName = ASCIIEncoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Property isLoaded As Boolean
            Get
                ' Only 1 reads as loaded; the setter writes 1 or 0.
                Return _isLoaded = 1
            End Get
            Set(value As Boolean)
                If value Then _isLoaded = 1 Else _isLoaded = 0
            End Set
        End Property
    End Structure

#End Region

#Region "Admin"

#Region "Client DropDown List"

    ''' <summary>
    ''' A code and name pair for a client drop-down: 15 + 100 = 115 bytes with no padding.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stClientData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _Code() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _Name() As Byte
        Property Code As String
            Get
                ' Not trimmed, unlike most login fields.
                Return mdlCommon.Byte2String(_Code)
            End Get
            Set(value As String)
                _Code = ASCIIEncoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property
        Property Name As String
            Get
                Return mdlCommon.Byte2String(_Name)
            End Get
            Set(value As String)
                _Name = ASCIIEncoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Paging request for client details. Pktcount is at offset 0, the login ID at 4 and DateInSec
    ''' at 14. Pack 2 lets the 8-byte Long start at 14 instead of 16, giving a 22-byte record.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stClientDetailsLoadRequest
        ''' <summary>
        ''' A constant, so it takes no space in the marshalled record.
        ''' </summary>
        Public Const cNoOfRecs As Short = 50
        Dim Pktcount As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _LoginID() As Byte
        Dim DateInSec As Long
        Property LoginID As String
            Get
                Return mdlCommon.Byte2String(_LoginID)
            End Get
            Set(value As String)
                ' Held to 10 characters.
                _LoginID = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' A response page holding up to 300 compact contact records, a packet count, a last-access
    ''' time and a completion byte.
    ''' </summary>
    <Serializable()>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stClientDetailsMemRes
        ''' <summary>
        ''' Equals the SizeConst of stPhEClData, so the two must be changed together.
        ''' </summary>
        Public Const cNoOfRecs As Short = 300
        Dim Pktcount As Integer
        ''' <summary>
        ''' Each stClientEamilPhoneDataMem is 72 bytes under Pack 2, so this array takes 300 × 72 =
        ''' 21600 bytes starting at offset 4.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=300)> Public stPhEClData() As stClientEamilPhoneDataMem
        ''' <summary>
        ''' The raw 32-bit date value is public, so writing it directly bypasses the conversion done
        ''' by LastAccessDatadt.
        ''' </summary>
        Dim _LastAccessDatadt As Integer
        Property LastAccessDatadt As Date
            Get
                ' Reads through SecondsFrom1980ToDt and writes through SecondsFrom1980 in
                ' ClassLibrary.mdlCommon, so the stored Integer is whatever those helpers produce.
                Return ClassLibrary.mdlCommon.SecondsFrom1980ToDt(_LastAccessDatadt)
            End Get
            Set(value As Date)
                _LastAccessDatadt = ClassLibrary.mdlCommon.SecondsFrom1980(value)
            End Set
        End Property
        Private _SendComp As Byte
        Property SendComp As Boolean
            Get
                ' Only a byte of 1 reads as True; the setter stores 1 or 0.
                Return (_SendComp = 1)
            End Get
            Set(value As Boolean)
                If value Then _SendComp = 1 Else _SendComp = 0
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' Compact contact record under Pack 2: a 10-byte code at offset 0, a 50-byte name at 10, the
    ''' date Integer at 60 and ContactNo at 64, 72 bytes in all.
    ''' </summary>
    <Serializable()>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stClientEamilPhoneDataMem
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Code() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _Name() As Byte
        Dim _Datadt As Integer
        ''' <summary>
        ''' A plain Int64 rather than text, so it cannot keep leading zeros or separators.
        ''' </summary>
        Dim ContactNo As Int64
        Property Code As String
            Get
                Return mdlCommon.Byte2String(_Code)
            End Get
            Set(value As String)
                ' Held to 10 characters.
                _Code = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Property Name As String
            Get
                Return mdlCommon.Byte2String(_Name)
            End Get
            Set(value As String)
                ' Held to 50 characters, half the width of stClientData's name.
                _Name = ASCIIEncoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Property Datadt As Date
            Get
                ' Uses the same SecondsFrom1980 conversion as the page's LastAccessDatadt.
                Return ClassLibrary.mdlCommon.SecondsFrom1980ToDt(_Datadt)
            End Get
            Set(value As Date)
                _Datadt = ClassLibrary.mdlCommon.SecondsFrom1980(value)
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' Same shape as stClientDetailsMemRes, but carrying up to 100 of the wider
    ''' stClientEamilPhoneData records.
    ''' </summary>
    <Serializable()>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stClientDataResponse1
        ''' <summary>
        ''' Equals the SizeConst of stPhEClData below; the two must be kept equal.
        ''' </summary>
        Public Const cNoOfRecs As Short = 100
        Dim Pktcount As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Public stPhEClData() As stClientEamilPhoneData
        Dim _LastAccessDatadt As Integer
        Property LastAccessDatadt As Date
            Get
                Return ClassLibrary.mdlCommon.SecondsFrom1980ToDt(_LastAccessDatadt)
            End Get
            Set(value As Date)
                _LastAccessDatadt = ClassLibrary.mdlCommon.SecondsFrom1980(value)
            End Set
        End Property
        Private _SendComp As Byte
        Property SendComp As Boolean
            Get
                Return (_SendComp = 1)
            End Get
            Set(value As Boolean)
                ' Stores 1 for True and 0 for False.
                If value Then _SendComp = 1 Else _SendComp = 0
            End Set
        End Property
    End Structure
    <Serializable()>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Partial Public Structure stClientEamilPhoneData
        ''' <summary>
        ''' The text fields are listed in record order and total 215 bytes, followed by the date
        ''' Integer and the contact number.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Code() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _Name() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=35)> Private _EmailID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ParentID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Private _Lineage() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _FamilyCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _RMCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _MACode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _GroupID() As Byte
        ''' <summary>
        ''' Public raw date value, converted the same way as in stClientEamilPhoneDataMem.
        ''' </summary>
        Dim _Datadt As Integer
        Dim ContactNo As Int64

        Property BranchCode As String
            Get
                Return mdlCommon.Byte2String(_BranchCode)
            End Get
            Set(value As String)
                ' Held to 10 characters.
                _BranchCode = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Property Code As String
            Get
                Return mdlCommon.Byte2String(_Code)
            End Get
            Set(value As String)
                ' Held to 10 characters, untrimmed on read.
                _Code = ASCIIEncoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

    End Structure
#End Region

#Region "User Menu:RightsDefAndMapping"

#End Region

#End Region

End Module
