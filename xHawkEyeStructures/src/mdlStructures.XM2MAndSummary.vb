' Declares structures with a fixed binary layout for passing through the interop marshaler. Text
' is held in byte arrays whose length is set by a MarshalAs ByValArray SizeConst; numbers are
' plain integer or Single fields. Each text field is paired with a String property. Its setter
' pads or cuts the value to exactly that many characters and encodes it as ASCII. Its getter
' decodes through Byte2String, and some getters also trim. Only fields count toward the marshaled
' layout, not properties, so the declaration order and each Pack value fix every byte offset. In a
' new instance every array is Nothing until its setter runs.
Partial Public Module mdlStructures

    Partial Public Structure NetMarginBrWiseData

        ''' <summary>
        ''' Ten bytes in the marshaled block. For ASCII input the ClientCode setter yields exactly
        ''' ten bytes, matching this SizeConst.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _ClientCode As Byte()

        Public Property ClientCode() As String
            Get
                ' This getter has no Trim, unlike the other getters in this structure, so whatever
                ' padding Byte2String leaves in place reaches the caller.
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                ' PadRight(11) makes the string at least eleven characters long, so Remove(10)
                ' always has a start index inside the string and keeps exactly the first ten.
                ' "AB12" gets six trailing spaces; a twelve-character code loses its last two.
                ' Without the extra one, a value of exactly ten characters would make Remove
                ' throw. A Nothing value throws at PadRight, and ASCII encoding turns characters
                ' outside ASCII into '?'.
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
        Private _ClientName As Byte()

        Public Property ClientName() As String
            Get
                ' Trimmed on read, so callers get the name without the trailing spaces the setter
                ' pads in.
                Return Byte2String(_ClientName).Trim
            End Get
            Set(ByVal value As String)
                ' Same pad-then-cut scheme at width 50. A 3-character name gets 47 trailing
                ' spaces; a 60-character name keeps only its first 50.
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
        Private _BranchName As Byte()

        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName).Trim
            End Get
            Set(ByVal value As String)
                _BranchName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _ProductCode As Byte()

        Public Property ProductCode() As String
            Get
                Return Byte2String(_ProductCode).Trim
            End Get
            Set(ByVal value As String)
                _ProductCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _MACode As Byte()

        ''' <summary>
        ''' Callers comparing MACode see it trimmed, even though the stored bytes keep the setter's
        ''' space padding.
        ''' </summary>
        Public Property MACode() As String
            Get
                Return Byte2String(_MACode).Trim
            End Get
            Set(ByVal value As String)
                _MACode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
        Private _MAName As Byte()

        Public Property MAName() As String
            Get
                Return Byte2String(_MAName).Trim
            End Get
            Set(ByVal value As String)
                _MAName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
        Private _RMName As Byte()

        Public Property RMName() As String
            Get
                Return Byte2String(_RMName).Trim
            End Get
            Set(ByVal value As String)
                _RMName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Sequential layout with Pack:=2 puts fields in declaration order, on boundaries of at most
    ''' two bytes. Here the one 20-byte code makes up the whole marshaled block.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Public Structure AZCatRequest

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)>
        Private _ClientCode As Byte()

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                ' Width 20: PadRight(21).Remove(20). A 25-character code is cut to its first 20
                ' characters, and an empty string becomes 20 spaces.
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(20 + 1).Remove(20))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' The text fields take 20+10+15+2+1 = 48 bytes. With Pack:=2 the four Int64 fields then follow
    ''' back to back from offset 48.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Public Structure AZCatData

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)>
        Private _ClientCode As Byte()

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(20 + 1).Remove(20))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _ScripCode As Byte()

        Public Property ScripCode() As String
            Get
                Return Byte2String(_ScripCode)
            End Get
            Set(ByVal value As String)
                _ScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' Fifteen bytes, an odd width. It leaves the next offset odd, but byte arrays need no
        ''' alignment, so no gap appears before Exchange.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=15)>
        Private _ScripCodeNSE As Byte()

        Public Property ScripCodeNSE() As String
            Get
                Return Byte2String(_ScripCodeNSE)
            End Get
            Set(ByVal value As String)
                _ScripCodeNSE = System.Text.Encoding.ASCII.GetBytes(value.PadRight(15 + 1).Remove(15))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
        Private _Exchange As Byte()

        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange)
            End Get
            Set(ByVal value As String)
                ' Two-character field: "B" becomes "B " and "ABC" becomes "AB".
                _Exchange = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2 + 1).Remove(2))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
        Private _AZCat As Byte()

        Public Property AZCat() As String
            Get
                Return Byte2String(_AZCat)
            End Get
            Set(ByVal value As String)
                ' One byte: PadRight(2).Remove(1) keeps just the first character, and an empty
                ' string is stored as a single space.
                _AZCat = System.Text.Encoding.ASCII.GetBytes(value.PadRight(1 + 1).Remove(1))
            End Set
        End Property

        ''' <summary>
        ''' NetPosn starts at byte 48, right after the 48 bytes of text. Reordering or resizing any
        ''' earlier field moves it and every Int64 after it.
        ''' </summary>
        Public NetPosn As Int64
        Public LastRate As Int64
        Public AZShort As Int64
        Public AZLedger As Int64

    End Structure

    ''' <summary>
    ''' Branch code and name take 10+50 = 60 bytes, so the five Int64 totals start at offset 60
    ''' under Pack:=2.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Public Structure stBranchObligData

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _BranchCode As Byte()

        Public Property BranchCode() As String
            Get
                ' Only the code is returned untrimmed here; the name getter below trims.
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
        Private _BranchName As Byte()

        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName).Trim
            End Get
            Set(ByVal value As String)
                _BranchName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        ''' <summary>
        ''' Offset 60 is even, so Pack:=2 adds no padding before BuyQty.
        ''' </summary>
        Public BuyQty As Int64
        Public SellQty As Int64
        Public BuyValue As Int64
        Public SellValue As Int64
        Public ObligationValue As Int64

    End Structure

    ''' <summary>
    ''' A 10-byte code followed by one Int64, which sits at offset 10 because Pack:=2 allows 2-byte
    ''' alignment. The block is 18 bytes.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Public Structure BrObligationData

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _BranchCode As Byte()

        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        Public Released As Int64

    End Structure

    ''' <summary>
    ''' A 10-byte code and one Int64, which starts at offset 10. The getter trims, while the setter
    ''' always stores ten bytes.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Public Structure SummaryReportRequest

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _RMCode As Byte()

        Public Property RMCode() As String
            Get
                Return Byte2String(_RMCode).Trim
            End Get
            Set(ByVal value As String)
                _RMCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        ''' <summary>
        ''' No conversion is applied to RiskPer here; callers read and write the raw Int64.
        ''' </summary>
        Public RiskPer As Int64
    End Structure

    ''' <summary>
    ''' Seven text fields total 10+10+50+10+50+10+50 = 190 bytes, so LedgerBal begins at offset 190.
    ''' The numeric run that follows mixes Int64 and Single fields.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Public Structure SummaryData

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _BrCode As Byte()

        Public Property BrCode() As String
            Get
                ' BrCode is returned untrimmed, unlike ClientCode and the rest of this structure's
                ' getters.
                Return Byte2String(_BrCode)
            End Get
            Set(ByVal value As String)
                _BrCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _ClientCode As Byte()

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode).Trim
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
        Private _ClientName As Byte()

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName).Trim
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _MACode As Byte()

        Public Property MACode() As String
            Get
                Return Byte2String(_MACode).Trim
            End Get
            Set(ByVal value As String)
                _MACode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
        Private _MAName As Byte()

        Public Property MAName() As String
            Get
                Return Byte2String(_MAName).Trim
            End Get
            Set(ByVal value As String)
                _MAName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _ProductCode As Byte()

        Public Property ProductCode() As String
            Get
                Return Byte2String(_ProductCode).Trim
            End Get
            Set(ByVal value As String)
                _ProductCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
        Private _RMName As Byte()

        Public Property RMName() As String
            Get
                Return Byte2String(_RMName).Trim
            End Get
            Set(ByVal value As String)
                _RMName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        ''' <summary>
        ''' Offset 190 is even, so the Int64 run starts with no padding under Pack:=2.
        ''' </summary>
        Public LedgerBal As Int64
        Public FNOPosition As Int64
        Public FNOMTM As Int64
        Public ShortMTM As Int64
        Public ShortSell As Int64
        Public GrossMargin As Int64
        Public ACat As Int64
        Public ACatAH As Int64
        Public NetMargin As Int64
        Public ZCat As Int64
        Public VCat As Int64
        Public ChequesRecd As Int64
        Public Released As Int64
        ''' <summary>
        ''' Amount and LiquidatedValue are four-byte Singles placed between Int64 fields. With
        ''' Pack:=2 they add no padding around them, so the following Int64 fields start four bytes
        ''' after each one.
        ''' </summary>
        Public Amount As Single
        Public LiquidatedValue As Single
        Public PerC As Int64
        Public DPA As Int64
        Public DPZ As Int64
        Public DPGlobeA As Int64
        Public DPGlobeZ As Int64
    End Structure

    ''' <summary>
    ''' Pack:=2 with sequential layout. The 21 text arrays total 454 bytes, so POA starts at offset
    ''' 454 and LedBal at 456. Every later field's offset follows from the sizes before it, so
    ''' inserting or removing a member shifts the rest.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Structure stXM2MData

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _ClientCode As Byte()

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)>
        Private _CPCode As Byte()

        Public Property CPCode() As String
            Get
                Return Byte2String(_CPCode)
            End Get
            Set(ByVal value As String)
                _CPCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(20 + 1).Remove(20))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)>
        Private _AccName As Byte()

        Public Property AccName() As String
            Get
                Return Byte2String(_AccName)
            End Get
            Set(ByVal value As String)
                _AccName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(20 + 1).Remove(20))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)>
        Private _Region As Byte()

        Public Property Region() As String
            Get
                Return Byte2String(_Region)
            End Get
            Set(ByVal value As String)
                _Region = System.Text.Encoding.ASCII.GetBytes(value.PadRight(20 + 1).Remove(20))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)>
        Private _Family As Byte()

        Public Property Family() As String
            Get
                Return Byte2String(_Family)
            End Get
            Set(ByVal value As String)
                _Family = System.Text.Encoding.ASCII.GetBytes(value.PadRight(20 + 1).Remove(20))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _SubCode As Byte()

        Public Property SubCode() As String
            Get
                Return Byte2String(_SubCode)
            End Get
            Set(ByVal value As String)
                _SubCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _BranchID As Byte()

        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
        Private _ClientName As Byte()

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
        Private _Category As Byte()

        Public Property Category() As String
            Get
                Return Byte2String(_Category)
            End Get
            Set(ByVal value As String)
                ' Four-byte field: "AB" is stored as "AB" plus two spaces, and longer values keep
                ' their first four characters.
                _Category = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4 + 1).Remove(4))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _ZoneCode As Byte()

        Public Property ZoneCode() As String
            Get
                Return Byte2String(_ZoneCode)
            End Get
            Set(ByVal value As String)
                _ZoneCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
        Private _ClientStatus As Byte()

        Public Property ClientStatus() As String
            Get
                Return Byte2String(_ClientStatus)
            End Get
            Set(ByVal value As String)
                ' Five bytes, which leaves the running offset odd. Byte arrays need no alignment,
                ' so BranchName follows right after.
                _ClientStatus = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5 + 1).Remove(5))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
        Private _BranchName As Byte()

        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName)
            End Get
            Set(ByVal value As String)
                _BranchName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
        Private _ClientType As Byte()

        Public Property ClientType() As String
            Get
                ' ClientType is trimmed on read while ClientStatus above is not, so the two
                ' same-width fields behave differently for callers.
                Return Byte2String(_ClientType).Trim
            End Get
            Set(ByVal value As String)
                _ClientType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5 + 1).Remove(5))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _ApprovedBy As Byte()

        Public Property ApprovedBy() As String
            Get
                Return Byte2String(_ApprovedBy).Trim
            End Get
            Set(ByVal value As String)
                _ApprovedBy = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
        Private _Remarks As Byte()

        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks).Trim
            End Get
            Set(ByVal value As String)
                _Remarks = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _Ageing As Byte()

        Public Property Ageing() As String
            Get
                Return Byte2String(_Ageing).Trim
            End Get
            Set(ByVal value As String)
                _Ageing = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
        Private _ZoneRemarks As Byte()

        Public Property ZoneRemarks() As String
            Get
                Return Byte2String(_ZoneRemarks).Trim
            End Get
            Set(ByVal value As String)
                _ZoneRemarks = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
        Private _Remarks1 As Byte()

        Public Property Remarks1() As String
            Get
                Return Byte2String(_Remarks1).Trim
            End Get
            Set(ByVal value As String)
                _Remarks1 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
        Private _ContactPerson As Byte()

        Public Property ContactPerson() As String
            Get
                ' Returned untrimmed, so any padding kept by Byte2String stays in the contact
                ' name.
                Return Byte2String(_ContactPerson)
            End Get
            Set(ByVal value As String)
                _ContactPerson = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
        Private _FamilyCode As Byte()

        Public Property FamilyCode() As String
            Get
                Return Byte2String(_FamilyCode)
            End Get
            Set(ByVal value As String)
                _FamilyCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(30 + 1).Remove(30))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _BranchType As Byte()

        Public Property BranchType() As String
            Get
                Return Byte2String(_BranchType)
            End Get
            Set(ByVal value As String)
                _BranchType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' A two-byte Short at offset 454, directly after the text block. It moves LedBal to offset
        ''' 456.
        ''' </summary>
        Public POA As Short
        Public LedBal As Int64
        Public ChequeRecd As Int64
        Public CashBuyValue As Int64
        Public CashSellValue As Int64
        Public CashM2M As Int64
        Public FNOM2M As Int64
        Public FNOMargin As Int64
        Public PrevFNOMgn As Int64
        Public ACEMgn As Int64
        Public ACEM2M As Int64
        Public TotalM2M As Int64
        Public ShortSell As Int64
        Public OptBSPrem As Int64
        Public RealTimeLedBal As Int64
        Public Collateral As Int64
        Public LiquidateValue As Int64
        Public CoverPerc As Int64
        Public ACat As Int64
        Public ACatAHC As Int64
        Public ZCat As Int64
        Public Others As Int64
        Public CollaterAHC As Int64
        Public Perc2 As Int64
        Public TotalExposure As Int64
        Public StockValue As Int64
        Public ShortMargin As Int64
        Public SPANMgn As Int64
        Public TotalShortMgn As Int64
        Public MgnAvailOnBOD As Int64
        Public MgnAvailOnLTP As Int64
        Public BODGHVPerc As Int64
        Public BODTHVPerc As Int64
        Public CurrGHVPerc As Int64
        Public CurrTHVPerc As Int64
        Public NetCashPosn As Int64

        'For new templates
        Public IncDecMargin As Int64 ' INCREASE/DECREASE/N.A
        ''' <summary>
        ''' Like the other numeric members, this is a raw Int64 with no scaling or conversion in the
        ''' structure.
        ''' </summary>
        Public OptBuySellPrem As Int64 ' CR/DR of Prem Amt
        Public CMTM As Int64  ' C.ToT+C.Cur+CCarry
        Public FMTM As Int64 ' F.ToT+F.Cur+FCarry
        Public SMgn As Int64
        Public ApprovedUncoveredLimit As Int64 'Previously Known As FUND BOD
        Public ValidityDate As Int64
        Public ExpUnderlying As Int64
        Public CurrSpanMgn As Int64
        Public CurrPrem As Int64
        Public RemarksAmt As Int64
        Public CurrencyMTM As Int64
        Public TodaysCURRMTM As Int64
        Public SpanExpCurrMgnApp As Int64
        Public UnclearCheques As Int64
        Public MgnshortFall As Int64

        'For XMObligation report
        Public EPIStock As Int64
        Public TotStkValExch As Int64
        Public TurnOver As Int64

        Public CovervalAHC As Int64
        Public SBNetBalAmt As Int64

        'For outstanding report, to differentiate the RealMPL column
        Public SpanExpCurr As Int64
        Public ExposureMulti As Int64

        'New columns in BCast11AData for Branch
        Public ExcessMgnUtilized As Int64
        Public ChequeRec As Int64
        Public RealTimeLed As Int64
        Public OSSales As Int64

        '02-Feb-2018
        Public CTTChrgs As Int64
        Public TrnsctnChrgs As Int64
        Public GrossCommLedger As Int64

        '29-April-2019
        Public RealTmTotStkAHCLKP As Int64

        Public MutualFundValAHC As Int64
        Public MutualFundValBHC As Int64

        'For USD BSE
        Public Spnmgn As Int64
        Public Expmgn As Int64
        Public PayinOut As Int64
        Public MarginAvl As Int64
        Public AddMgn As Int64
        Public TenderMgn As Int64

        'For USD NSE
        Public M2M As Int64
        Public BkdPL As Int64
        ''' <summary>
        ''' Amt is an Int16 in the middle of Int64 fields. Under Pack:=2 the next Int64 starts just
        ''' two bytes later, not at the next 8-byte boundary.
        ''' </summary>
        Public Amt As Int16

        'For IRD / ELM / LIQ VALUE
        Public DelvMarg As Int64
        Public ELMLong As Int64
        Public ELMShort As Int64
        Public OptLiqVal As Int64
        Public OptMTM As Int64
        Public OptionPremium As Int64
        Public OptionMargin As Int64
        Public AddLimit As Int64
        Public TotalReq As Int64
        Public PremToRec As Int64
        Public PremToPay As Int64
        Public PSpan As Int64
        Public PExposure As Int64
        Public PTotalReq As Int64

        'For avoiding double circle at Branches and Zone.
        Public CTurnover As Int64
        Public Naked As Int64
        Public cashperc As Int64

        Public OptM2M As Int64
        Public OptBuyValue As Int64
        Public OptsellValue As Int64

    End Structure

    ''' <summary>
    ''' There is no StructLayout attribute, so default sequential layout applies with default
    ''' packing. The Int64 is aligned to 8, which puts it at offset 56 after the 50-byte code, not
    ''' at 50 as under Pack:=2.
    ''' </summary>
    Structure MaalFodoClientDetails

        ''' <summary>
        ''' This backing array is Public, so callers can assign it directly. That bypasses the
        ''' setter's padding, and the array may then not be 50 bytes long.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
        Public m_ClientCode As Byte()

        Public Property ClientCode() As String
            Get
                Return Byte2String(m_ClientCode)
            End Get
            Set(ByVal value As String)
                ' Width 50: a short code is padded with spaces to 50, and a longer one is cut to
                ' its first 50 characters.
                m_ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        Public LedgBal As Int64

    End Structure

    ''' <summary>
    ''' Pack:=2 structure that begins with an embedded message header. The fields after it are laid
    ''' out right behind the header's own marshaled size.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Public Structure AdsDeclSameTurnOver

        ''' <summary>
        ''' The header is marshaled inline as a nested structure, not as a pointer, so its size
        ''' moves every later offset.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)>
        Public MsgHeader As ClientServer.MSG_HEADER

        ''' <summary>
        ''' Public backing array; assigning it directly skips the setter's fixed one-byte sizing.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
        Public _Exch As Byte()

        Public Property Exch() As String
            Get
                Return Byte2String(_Exch)
            End Get
            Set(ByVal value As String)
                ' One-character field: only the first character is kept, and an empty value
                ' becomes a single space.
                _Exch = System.Text.Encoding.ASCII.GetBytes(value.PadRight(1 + 1).Remove(1))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
        Public _ExchType As Byte()

        Public Property ExchType() As String
            Get
                Return Byte2String(_ExchType)
            End Get
            Set(ByVal value As String)
                _ExchType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(1 + 1).Remove(1))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
        Public _CPType As Byte()

        Public Property CPType() As String
            Get
                Return Byte2String(_CPType)
            End Get
            Set(ByVal value As String)
                ' Two characters: "X" is stored as "X " and longer values are cut to two.
                _CPType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2 + 1).Remove(2))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)>
        Public _ADSName As Byte()

        Public Property ADSName() As String
            Get
                Return Byte2String(_ADSName)
            End Get
            Set(ByVal value As String)
                _ADSName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(20 + 1).Remove(20))
            End Set
        End Property

        ''' <summary>
        ''' The three counts are four-byte Int32 fields, unlike the Int64 fields elsewhere in this
        ''' file. TurnOver follows them as an Int64 on a 2-byte boundary.
        ''' </summary>
        Public Adv As Int32
        Public Dec As Int32
        Public Same As Int32
        Public TurnOver As Int64

    End Structure

    'This is for NSE FNO Broadcast data
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1)>
    Public Structure BCast4FNOMgnDet

        ''' <summary>
        ''' With Pack:=1 there is no padding at all. Symbol fills bytes 0–9, Expiry bytes 10–13, the
        ''' previous rate 14–17 and the last rate 18–21, for 22 bytes in all.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _Symbol As Byte()

        Public Property Symbol() As String
            Get
                Return Byte2String(_Symbol)
            End Get
            Set(ByVal value As String)
                _Symbol = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' A raw Int32 with no conversion in this structure.
        ''' </summary>
        Public Expiry As Int32

        ''' <summary>
        ''' The rate is stored as a whole number of hundredths in an Int32. Only the property
        ''' converts it to and from a Single.
        ''' </summary>
        Private _PrevRate As Int32

        Public Property PrevRate() As Single
            Get
                ' "/" is floating division, so a stored 12346 reads back as 123.46. The Double
                ' result is narrowed to Single, which can add tiny binary rounding to the last
                ' digit.
                Return _PrevRate / 100
            End Get
            Set(ByVal value As Single)
                ' value * 100 is converted to Int32 by rounding to nearest, with halves going to
                ' even. For example, 123.456 gives 12345.6, stored as 12346, so only two decimals
                ' survive. A magnitude above about 21,474,836.47 exceeds the Int32 range, and the
                ' conversion throws an OverflowException.
                _PrevRate = value * 100
            End Set
        End Property

        Private _LastRate As Int32

        Public Property LastRate() As Single
            Get
                Return _LastRate / 100
            End Get
            Set(ByVal value As Single)
                ' Same hundredths scaling as PrevRate: 99.995 becomes about 9999.5 after
                ' multiplying, and that rounds to 10000 (or 9999 if Single precision lands just
                ' below the half), read back as 100 or 99.99.
                _LastRate = value * 100
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' A 10-byte code followed by a four-byte Single at offset 10, a 14-byte block under Pack:=2.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Public Structure CurrentRateResponse

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _ScripCode As Byte()

        Public Property ScripCode() As String
            Get
                Return Byte2String(_ScripCode)
            End Get
            Set(ByVal value As String)
                _ScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(10 + 1).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' Stored and marshaled as an IEEE Single with no scaling, unlike the hundredths used in
        ''' BCast4FNOMgnDet.
        ''' </summary>
        Public CurrentRate As Single

    End Structure

    ''' <summary>
    ''' Pack:=2 sequential layout. An inline array of TradePosition records comes first, so the
    ''' offsets of Pktcount and the flag depend on that record type's marshaled size.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Public Structure TradePositionRes 'Sends trade position data in fixed-size batches
        ''' <summary>
        ''' This constant feeds SizeConst below, so changing it changes how many TradePosition
        ''' entries the marshaled block reserves, and with it the block's total size.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 50

        ''' <summary>
        ''' An inline array of exactly cNoOfRecs elements, not a pointer. The whole batch travels
        ''' inside the block.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)>
        Public TradePos() As xHawkEyeStructures.mdlStructures.TradePosition
        Public Pktcount As Integer
        ''' <summary>
        ''' The flag is kept as one byte rather than a Boolean field, which would marshal by default
        ''' as a four-byte value. The last member stays a single byte.
        ''' </summary>
        Private _SendComp As Byte
        Public Property SendComp() As Boolean
            Get
                ' Only a stored value of 1 reads as True; 0 and every other byte value read as
                ' False.
                Return (_SendComp = 1)
            End Get
            Set(ByVal value As Boolean)
                ' Writes only 1 or 0, so a round trip through the property always gives back the
                ' Boolean that was set.
                If value Then _SendComp = 1 Else _SendComp = 0
            End Set
        End Property
    End Structure

End Module
