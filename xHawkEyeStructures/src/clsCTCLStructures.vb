Imports System.Runtime.InteropServices
Imports ClassLibrary.mdlCommon

''' <summary>
''' Wire structures of the CTCL terminal registrations.
''' </summary>
Public Class clsCTCLStructures
    ''' <summary>
    ''' One CTCL terminal registration.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stCTCLData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _CTCLData() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _MarketSegment() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _NeatUserID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _LoginID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _PurposeOfId() As Byte
        Public DateOfActivation As Long
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _StatusOfOffice() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _Address1() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _Address2() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _Address3() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _City() As Byte
        Public Pincode As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _State() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _PhoneNo() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ModeOFConnectivity() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _NBTest() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _RegistrationNo() As Byte
        Public RefresherCourse As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _LetterRefernceNo() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _PersonName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _FathersName() As Byte
        Public DOBOfApprovedPerson As Long
        Public ValidityOfTest As Long
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _MapInNo() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _PanNo() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _RelationshipWithMember() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _SubBrokerRegNo() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SubBrokerName() As Byte
        Public Property CTCLData() As String
            Get
                Return Byte2String(_CTCLData)
            End Get
            Set(ByVal value As String)
                _CTCLData = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property MarketSegment() As String
            Get
                Return Byte2String(_MarketSegment)
            End Get
            Set(ByVal value As String)
                _MarketSegment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property NeatUserID() As String
            Get
                Return Byte2String(_NeatUserID)
            End Get
            Set(ByVal value As String)
                _NeatUserID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property LoginID() As String
            Get
                Return Byte2String(_LoginID)
            End Get
            Set(ByVal value As String)
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property PurposeOfId() As String
            Get
                Return Byte2String(_PurposeOfId)
            End Get
            Set(ByVal value As String)
                _PurposeOfId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property StatusOfOffice() As String
            Get
                Return Byte2String(_StatusOfOffice)
            End Get
            Set(ByVal value As String)
                _StatusOfOffice = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Address1() As String
            Get
                Return Byte2String(_Address1)
            End Get
            Set(ByVal value As String)
                _Address1 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property Address2() As String
            Get
                Return Byte2String(_Address2)
            End Get
            Set(ByVal value As String)
                _Address2 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property Address3() As String
            Get
                Return Byte2String(_Address3)
            End Get
            Set(ByVal value As String)
                _Address3 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property City() As String
            Get
                Return Byte2String(_City)
            End Get
            Set(ByVal value As String)
                _City = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public Property State() As String
            Get
                Return Byte2String(_State)
            End Get
            Set(ByVal value As String)
                _State = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public Property PhoneNo() As String
            Get
                Return Byte2String(_PhoneNo)
            End Get
            Set(ByVal value As String)
                _PhoneNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property
        Public Property ModeOFConnectivity() As String
            Get
                Return Byte2String(_ModeOFConnectivity)
            End Get
            Set(ByVal value As String)
                _ModeOFConnectivity = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property NBTest() As String
            Get
                Return Byte2String(_NBTest)
            End Get
            Set(ByVal value As String)
                _NBTest = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property RegistrationNo() As String
            Get
                Return Byte2String(_RegistrationNo)
            End Get
            Set(ByVal value As String)
                _RegistrationNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property LetterRefernceNo() As String
            Get
                Return Byte2String(_LetterRefernceNo)
            End Get
            Set(ByVal value As String)
                _LetterRefernceNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property PersonName() As String
            Get
                Return Byte2String(_PersonName)
            End Get
            Set(ByVal value As String)
                _PersonName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property FathersName() As String
            Get
                Return Byte2String(_FathersName)
            End Get
            Set(ByVal value As String)
                _FathersName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property MapInNo() As String
            Get
                Return Byte2String(_MapInNo)
            End Get
            Set(ByVal value As String)
                _MapInNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property PanNo() As String
            Get
                Return Byte2String(_PanNo)
            End Get
            Set(ByVal value As String)
                _PanNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property RelationshipWithMember() As String
            Get
                Return Byte2String(_RelationshipWithMember)
            End Get
            Set(ByVal value As String)
                _RelationshipWithMember = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property SubBrokerRegNo() As String
            Get
                Return Byte2String(_SubBrokerRegNo)
            End Get
            Set(ByVal value As String)
                _SubBrokerRegNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property SubBrokerName() As String
            Get
                Return Byte2String(_SubBrokerName)
            End Get
            Set(ByVal value As String)
                _SubBrokerName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' One CTCL terminal registration with its terminal ID.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stDisplayData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _CTCLData() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _MarketSegment() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _NeatUserID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _TerminalID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _LoginID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _PurposeOfId() As Byte
        Public DateOfActivation As Long
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _StatusOfOffice() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _Address1() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _Address2() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _Address3() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _City() As Byte
        Public Pincode As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _State() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _PhoneNo() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ModeOFConnectivity() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _NBTest() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _RegistrationNo() As Byte
        Public RefresherCourse As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _LetterRefernceNo() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _PersonName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _FathersName() As Byte
        Public DOBOfApprovedPerson As Long
        Public ValidityOfTest As Long
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _MapInNo() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _PanNo() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _RelationshipWithMember() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _SubBrokerRegNo() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SubBrokerName() As Byte
        Public Property CTCLData() As String
            Get
                Return Byte2String(_CTCLData)
            End Get
            Set(ByVal value As String)
                _CTCLData = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property MarketSegment() As String
            Get
                Return Byte2String(_MarketSegment)
            End Get
            Set(ByVal value As String)
                _MarketSegment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property NeatUserID() As String
            Get
                Return Byte2String(_NeatUserID)
            End Get
            Set(ByVal value As String)
                _NeatUserID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property TerminalID() As String
            Get
                Return Byte2String(_TerminalID)
            End Get
            Set(ByVal value As String)
                _TerminalID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property
        Public Property LoginID() As String
            Get
                Return Byte2String(_LoginID)
            End Get
            Set(ByVal value As String)
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property PurposeOfId() As String
            Get
                Return Byte2String(_PurposeOfId)
            End Get
            Set(ByVal value As String)
                _PurposeOfId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property StatusOfOffice() As String
            Get
                Return Byte2String(_StatusOfOffice)
            End Get
            Set(ByVal value As String)
                _StatusOfOffice = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Address1() As String
            Get
                Return Byte2String(_Address1)
            End Get
            Set(ByVal value As String)
                _Address1 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property Address2() As String
            Get
                Return Byte2String(_Address2)
            End Get
            Set(ByVal value As String)
                _Address2 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property Address3() As String
            Get
                Return Byte2String(_Address3)
            End Get
            Set(ByVal value As String)
                _Address3 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property City() As String
            Get
                Return Byte2String(_City)
            End Get
            Set(ByVal value As String)
                _City = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public Property State() As String
            Get
                Return Byte2String(_State)
            End Get
            Set(ByVal value As String)
                _State = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
        Public Property PhoneNo() As String
            Get
                Return Byte2String(_PhoneNo)
            End Get
            Set(ByVal value As String)
                _PhoneNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property
        Public Property ModeOFConnectivity() As String
            Get
                Return Byte2String(_ModeOFConnectivity)
            End Get
            Set(ByVal value As String)
                _ModeOFConnectivity = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property NBTest() As String
            Get
                Return Byte2String(_NBTest)
            End Get
            Set(ByVal value As String)
                _NBTest = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property RegistrationNo() As String
            Get
                Return Byte2String(_RegistrationNo)
            End Get
            Set(ByVal value As String)
                _RegistrationNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property LetterRefernceNo() As String
            Get
                Return Byte2String(_LetterRefernceNo)
            End Get
            Set(ByVal value As String)
                _LetterRefernceNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property PersonName() As String
            Get
                Return Byte2String(_PersonName)
            End Get
            Set(ByVal value As String)
                _PersonName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property FathersName() As String
            Get
                Return Byte2String(_FathersName)
            End Get
            Set(ByVal value As String)
                _FathersName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property MapInNo() As String
            Get
                Return Byte2String(_MapInNo)
            End Get
            Set(ByVal value As String)
                _MapInNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property PanNo() As String
            Get
                Return Byte2String(_PanNo)
            End Get
            Set(ByVal value As String)
                _PanNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property RelationshipWithMember() As String
            Get
                Return Byte2String(_RelationshipWithMember)
            End Get
            Set(ByVal value As String)
                _RelationshipWithMember = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property SubBrokerRegNo() As String
            Get
                Return Byte2String(_SubBrokerRegNo)
            End Get
            Set(ByVal value As String)
                _SubBrokerRegNo = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property SubBrokerName() As String
            Get
                Return Byte2String(_SubBrokerName)
            End Get
            Set(ByVal value As String)
                _SubBrokerName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stDisplayCTCLReq
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _TerminalID() As Byte
        Public Property TerminalID() As String
            Get
                Return Byte2String(_TerminalID)
            End Get
            Set(ByVal value As String)
                _TerminalID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stDisplayCTCLResponse
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Public DispCTCLData() As stCTCLData
        Public ChkTerminalId As Byte
        Public SendComplete As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stCtclRequest
        Public CtclReqData As stDisplayData
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stCtclResponse
        Public bStatus As Boolean
    End Structure

    ''' <summary>
    ''' Display filters: comma lists of segments, tests and purposes, and an activation date range.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stDisplayRqData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _MarketSegment() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _NBTest() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _PurposeOfId() As Byte
        Public DateFrom As Long
        Public DateTo As Long
        Public Property MarketSegment() As String
            Get
                Return Byte2String(_MarketSegment)
            End Get
            Set(ByVal value As String)
                _MarketSegment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property NBTest() As String
            Get
                Return Byte2String(_NBTest)
            End Get
            Set(ByVal value As String)
                _NBTest = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property PurposeOfId() As String
            Get
                Return Byte2String(_PurposeOfId)
            End Get
            Set(ByVal value As String)
                _PurposeOfId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stDisplayRequest
        Public DisplayRqData As stDisplayRqData
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stDisplayResponse
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Public DisplayData() As stDisplayData
        Public SendComplete As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stUpdateCTCLData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _TerminalID() As Byte
        Public Property TerminalID() As String
            Get
                Return Byte2String(_TerminalID)
            End Get
            Set(ByVal value As String)
                _TerminalID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' One CTCL user ID and its segment.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stUserData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Userid() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Segment() As Byte
        Public Property Userid() As String
            Get
                Return Byte2String(_Userid)
            End Get
            Set(ByVal value As String)
                _Userid = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property Segment() As String
            Get
                Return Byte2String(_Segment)
            End Get
            Set(ByVal value As String)
                _Segment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Up to 5 CTCL user IDs per packet; SendComplete is 1 on the last.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stCTCLUserIDResponse
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Public Userdata() As stUserData
        Public SendComplete As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)>
    Public Structure stUpdateCTCLReq
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Public DisplayUpdateData() As stUpdateCTCLData
    End Structure
End Class
