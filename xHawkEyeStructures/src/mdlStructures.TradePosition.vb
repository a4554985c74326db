' Declares fixed-layout records, packed on 2-byte boundaries, that interop marshaling turns into
' raw bytes and back. Text lives in fixed-length byte arrays and numbers in public fields, mostly
' 8-byte VB Long values, with a few Short, Integer and Single fields. Each string property's
' setter pads or cuts its value to exactly that field's SizeConst and then ASCII-encodes it; its
' getter turns the bytes back through Byte2String, and some getters trim the result while others
' do not. TradeUpdationRes holds fifteen TradeUpdation records inline, with a packet count and a
' completion flag. Only fields, in declaration order, make up the layout, so reordering, resizing
' or adding one shifts every byte after it.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text


Partial Public Module mdlStructures

    ''' <summary>
    ''' Field order and SizeConst values set the marshaled layout. The first 30 text arrays add up
    ''' to 873 bytes. Buysell needs a 2-byte boundary, so one pad byte follows them, and the numeric
    ''' block brings the record to 1,200 bytes. Properties add nothing to that size. Members
    ''' declared with Dim in a Structure are public, so numeric values are read and written
    ''' directly, while text goes through the properties.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure TradePosition
        '10
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private pBranchcode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private pclientCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Private pScripCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)>
        Private pScripCodeNse As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
        Private pSymbolSeries As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Private pSeries As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private pOrgClCd As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
        Private pScripName As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)>
        Private _BranchName As Byte()
        '50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
        Private _ClientName As Byte()
        '50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
        Private _FamilyName As Byte()
        '50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
        Private _DealerID As Byte()
        '50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
        Private _CTCLID As Byte()
        '50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
        Private _CPCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private pOrgBrCd As Byte()
        '40
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)>
        Private _OrgBrName As Byte()
        '50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
        Private _OrgClName As Byte()

        '50
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
        Private _GroupCode As Byte()
        '20
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Private _Product As Byte()
        '30
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
        Private _ClientCategory As Byte()
        '30
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
        Private _ClientRMSCategory As Byte()
        '30
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
        Private _ClientStatus As Byte()
        '30
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
        Private _Region As Byte()
        '30
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
        Private _Branch As Byte()
        '30
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
        Private _Franchise As Byte()

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Private _SellBuy As Byte()
        '15
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)>
        Private _Ordrno As Byte()
        '15
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)>
        Private _Trdeno As Byte()
        '15
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)>
        Private _UserID As Byte()
        '15
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)>
        Private _Partner As Byte()
        ''' <summary>
        ''' Buysell starts at offset 874. The text before it totals an odd 873 bytes, and Pack:=2
        ''' still aligns a Short to 2, so one pad byte comes first. Making any earlier text field
        ''' one byte shorter or longer removes that pad and moves every later field.
        ''' </summary>
        Dim Buysell As Short
        ''' <summary>
        ''' A VB Long is 8 bytes (Int64), so each Long declared here takes 8 bytes of the layout.
        ''' TradedQty begins at offset 876, and the nine Longs through TradeNo end at 948.
        ''' </summary>
        Dim TradedQty As Long
        Dim TotalClients As Long
        Dim BuyTurnOver As Long
        Dim SellTurnOver As Long
        Dim BuyQty As Long
        Dim SellQty As Long
        Dim TradePrice As Long
        Dim OrderNo As Long
        Dim TradeNo As Long
        '20
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Private _ICEXOrderNo As Byte()
        ''' <summary>
        ''' Ordertime sits at offset 968, between two 20-byte text arrays. Both arrays have even
        ''' lengths, so no padding appears around it, and the second array ends at 996.
        ''' </summary>
        Dim Ordertime As Long
        '20
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Private _ICEXTrdNo As Byte()
        Dim LedBal As Long
        Dim TerminalID As Long
        Dim TradeTime As Long
        Dim MTM As Long
        Dim BOD As Long
        Dim NetQty As Long
        Dim TotalTO As Long
        Dim NetTO As Long
        Dim IntraDayQty As Long
        Dim LastRate As Long
        Dim Difference As Long
        Dim StrikePrice As Long
        Dim NetMargin As Long
        Dim NetColl As Long
        Dim Expiry As Long
        Dim UnClear As Long
        Dim SharesColl As Long
        Dim CommMgn As Long
        Dim Debit As Long
        Dim RMSPerc As Long
        Dim ShortFall As Long
        Dim ChkBox As Long
        ''' <summary>
        ''' Bonus is the only 4-byte Integer in this block and sits at offset 1172. The three MTM
        ''' fields after it start at 1176, so widening Bonus to Long would move them and grow the
        ''' record.
        ''' </summary>
        Dim Bonus As Integer
        Dim BsecashMTM As Long
        Dim NseCashMTM As Long
        Dim NseFnoMTM As Long

        Public Property Partner As String
            Get
                ' Trim drops leading and trailing whitespace from Byte2String's result, so a value
                ' stored with the setter's space padding reads back without it.
                Return Byte2String(_Partner).Trim
            End Get
            Set(value As String)
                ' The value is padded to 16 and then cut to 15, so an ASCII value always yields
                ' exactly 15 bytes. String.Remove(15) throws unless the string is longer than 15,
                ' and the extra pad character guarantees that. "AB" becomes "AB" plus 13 spaces,
                ' and a 17-character value keeps only its first 15. Setting Nothing throws on
                ' PadRight, and characters outside ASCII do not survive the encoding.
                _Partner = Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property UserID As String
            Get
                Return Byte2String(_UserID).Trim
            End Get
            Set(value As String)
                ' UserID follows the same width-15 rule as Partner, so longer IDs are silently
                ' cut.
                _UserID = Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property SellBuy As String
            Get
                Return Byte2String(_SellBuy).Trim
            End Get
            Set(value As String)
                ' SellBuy follows the same rule at width 4: "B" is stored as "B" plus three
                ' spaces, and anything longer than four characters loses its tail.
                _SellBuy = Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

        Public Property Ordrno As String
            Get
                ' Unlike Partner and UserID, this getter does not trim. Callers get Byte2String's
                ' result as it comes, with whatever padding it keeps, which matters when comparing
                ' order numbers.
                Return Byte2String(_Ordrno)
            End Get
            Set(value As String)
                _Ordrno = Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property Trdeno As String
            Get
                ' Trdeno is untrimmed like Ordrno. Its setter caps it at 15 characters, the same
                ' width as Ordrno.
                Return Byte2String(_Trdeno)
            End Get
            Set(value As String)
                _Trdeno = Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property ClientRMSCategory As String
            Get
                Return Byte2String(_ClientRMSCategory).Trim
            End Get
            Set(value As String)
                ' The six category and location properties from here to ClientCategory all use
                ' width 30. A value is padded to 31 and then cut to 30 characters.
                _ClientRMSCategory = Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        Public Property Franchise As String
            Get
                Return Byte2String(_Franchise).Trim
            End Get
            Set(value As String)
                _Franchise = Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        Public Property Branch As String
            Get
                Return Byte2String(_Branch).Trim
            End Get
            Set(value As String)
                _Branch = Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        Public Property Region As String
            Get
                Return Byte2String(_Region).Trim
            End Get
            Set(value As String)
                _Region = Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        Public Property ClientStatus As String
            Get
                Return Byte2String(_ClientStatus).Trim
            End Get
            Set(value As String)
                _ClientStatus = Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        Public Property ClientCategory As String
            Get
                Return Byte2String(_ClientCategory).Trim
            End Get
            Set(value As String)
                _ClientCategory = Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        Public Property Product As String
            Get
                Return Byte2String(_Product).Trim
            End Get
            Set(value As String)
                ' Product is at width 20, so a 25-character value keeps only its first 20
                ' characters.
                _Product = Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property GroupCode As String
            Get
                Return Byte2String(_GroupCode).Trim
            End Get
            Set(value As String)
                ' The PadRight argument must stay exactly one above the SizeConst. With
                ' PadRight(50), a 50-character value would make Remove(50) throw. With a smaller
                ' pad, short values would produce fewer bytes than the 50-byte array declares.
                _GroupCode = Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property BranchName As String
            Get
                Return Byte2String(_BranchName).Trim
            End Get
            Set(value As String)
                ' BranchName is 40 bytes, ten fewer than ClientName and FamilyName, so branch
                ' names longer than 40 characters are cut here.
                _BranchName = Encoding.ASCII.GetBytes(value.PadRight(41).Remove(40))
            End Set
        End Property

        Public Property Branchcode As String
            Get
                ' The code properties (Branchcode, ClientCode, ScripCode and the others that read
                ' a p-prefixed array) return Byte2String's result without Trim, unlike the name
                ' properties.
                Return Byte2String(pBranchcode)
            End Get
            Set(value As String)
                pBranchcode = Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientCode As String
            Get
                Return Byte2String(pclientCode)
            End Get
            Set(value As String)
                ' ClientCode fits 10 characters. TradePosition stores client codes half as wide as
                ' stNewAgeingData and stCombineMarginData, which use 20.
                pclientCode = Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientName As String
            Get
                Return Byte2String(_ClientName).Trim
            End Get
            Set(value As String)
                _ClientName = Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property FamilyName As String
            Get
                Return Byte2String(_FamilyName).Trim
            End Get
            Set(value As String)
                _FamilyName = Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property ScripCode As String
            Get
                Return Byte2String(pScripCode)
            End Get
            Set(value As String)
                ' ScripCode is 20 bytes while ScripCodeNse below is 15, so the two codes are cut
                ' at different lengths.
                pScripCode = Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property ScripCodeNse As String
            Get
                Return Byte2String(pScripCodeNse)
            End Get
            Set(value As String)
                pScripCodeNse = Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property SymbolSeries As String
            Get
                Return Byte2String(pSymbolSeries)
            End Get
            Set(value As String)
                pSymbolSeries = Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property Series As String
            Get
                Return Byte2String(pSeries)
            End Get
            Set(value As String)
                ' Series holds four characters; "EQ" is stored as "EQ" plus two spaces.
                pSeries = Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

        Public Property OrgClCode As String
            Get
                Return Byte2String(pOrgClCd)
            End Get
            Set(value As String)
                pOrgClCd = Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ScripName As String
            Get
                Return Byte2String(pScripName)
            End Get
            Set(value As String)
                pScripName = Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property DealerID As String
            Get
                ' TradePosition's DealerID holds 50 bytes, but TradeUpdation's holds only 20.
                ' Copying a value across through the properties keeps just its first 20
                ' characters.
                Return Byte2String(_DealerID)
            End Get
            Set(value As String)
                _DealerID = Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property ICEXOrderNo As String
            Get
                Return Byte2String(_ICEXOrderNo)
            End Get
            Set(value As String)
                ' ICEXOrderNo is stored as 20-byte text, apart from the numeric OrderNo field.
                ' Setting one does not change the other.
                _ICEXOrderNo = Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property ICEXTrdNo As String
            Get
                Return Byte2String(_ICEXTrdNo)
            End Get
            Set(value As String)
                _ICEXTrdNo = Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property CTCLID As String
            Get
                Return Byte2String(_CTCLID)
            End Get
            Set(value As String)
                ' CTCLID and CPCode are both 50 bytes and untrimmed on read.
                _CTCLID = Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property CPCode As String
            Get
                Return Byte2String(_CPCode)
            End Get
            Set(value As String)
                _CPCode = Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property OrgBranchName As String
            Get
                Return Byte2String(_OrgBrName).Trim
            End Get
            Set(value As String)
                ' The original-branch pair mirrors the current-branch pair's widths: 40 bytes for
                ' the name and 10 for the code.
                _OrgBrName = Encoding.ASCII.GetBytes(value.PadRight(41).Remove(40))
            End Set
        End Property

        Public Property OrgBranchcode As String
            Get
                Return Byte2String(pOrgBrCd)
            End Get
            Set(value As String)
                pOrgBrCd = Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property OrgClientName As String
            Get
                Return Byte2String(_OrgClName).Trim
            End Get
            Set(value As String)
                ' OrgClientName is trimmed on read like ClientName, while OrgClCode is not.
                _OrgClName = Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' The whole response is marshaled as one block of 2,436 bytes. It holds fifteen 162-byte
    ''' TradeUpdation records (2,430 bytes), then the 4-byte Pktcount, then the one-byte flag, and
    ''' one pad byte rounds the size up to a multiple of 2.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure TradeUpdationRes
        ''' <summary>
        ''' This constant is both the public count and the SizeConst of TradePos. Changing it
        ''' changes the number of inline records and the structure size together.
        ''' </summary>
        Public Const cNoOfRecs As Short = 15
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)>
        Dim TradePos() As TradeUpdation
        Dim Pktcount As Integer
        ''' <summary>
        ''' A Boolean field would marshal as 4 bytes by default. Declaring the flag as a Byte keeps
        ''' it at one byte, and SendComp converts it to and from Boolean.
        ''' </summary>
        Private _SendComp As Byte
        Public Property SendComp As Boolean
            Get
                ' Only a byte value of exactly 1 reads as True. A 0, or any other value such as
                ' 255, reads as False.
                Return _SendComp = 1
            End Get
            Set(value As Boolean)
                ' The setter writes only 0 or 1, so a flag set through this property always reads
                ' back as it was set.
                If (value = True) Then
                    _SendComp = 1
                Else
                    _SendComp = 0
                End If
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' This record holds only byte arrays, which have 1-byte alignment. Its marshaled size is the
    ''' plain sum 50+50+20+2+10+30 = 162 bytes, with no padding.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure TradeUpdation
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
        Private _SalesPersonName As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
        Private _ClientName As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Private _DealerID As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Private _Segment As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _Loginid As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
        Private _OrdTrdNo As Byte()

        Public Property SalesPersonName As String
            Get
                ' SalesPersonName is returned untrimmed, while ClientName below is trimmed.
                Return Byte2String(_SalesPersonName)
            End Get
            Set(value As String)
                _SalesPersonName = Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property ClientName As String
            Get
                Return Byte2String(_ClientName).Trim
            End Get
            Set(value As String)
                _ClientName = Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property DealerID As String
            Get
                Return Byte2String(_DealerID)
            End Get
            Set(value As String)
                ' At width 20, a value is padded to 21 and then cut to 20, so longer dealer IDs
                ' keep their first 20 characters.
                _DealerID = Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property Segment As String
            Get
                Return Byte2String(_Segment)
            End Get
            Set(value As String)
                ' Only two characters fit: "ABC" is stored as "AB", and "A" as "A" plus a space.
                _Segment = Encoding.ASCII.GetBytes(value.PadRight(3).Remove(2))
            End Set
        End Property

        Public Property LoginId As String
            Get
                Return Byte2String(_Loginid)
            End Get
            Set(value As String)
                _Loginid = Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property OrdTrdNo As String
            Get
                Return Byte2String(_OrdTrdNo)
            End Get
            Set(value As String)
                ' OrdTrdNo is one 30-byte text field, where TradePosition has separate 15-byte
                ' order and trade numbers.
                _OrdTrdNo = Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' The layout takes 48 bytes: the 20-byte name, three Longs at offsets 20, 28 and 36, and a
    ''' 4-byte Single at 44. Nothing here derives QtyPerC from the quantities; whoever fills the
    ''' record sets it.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure stFNOScripMktPosnData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Private _ScripName() As Byte
        Dim ExchQty As Long
        Dim OurQty As Long
        Dim NoOfClients As Long
        Dim QtyPerC As Single

        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(ByVal value As String)
                ' ScripName is 20 bytes here, against 50 in TradePosition, so names copied across
                ' keep only their first 20 characters.
                _ScripName = Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' The layout takes 124 bytes: 60 bytes of text, then eight Longs from offset 60. TotalQty and
    ''' TotalTurnOver are plain fields. Nothing here sums the per-exchange values into them.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure stTradingMemberData

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _TMCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
        Private _TMName() As Byte

        Dim BSECashQty As Long
        Dim NSECashQty As Long
        Dim NSEFNOQty As Long
        Dim TotalQty As Long
        Dim BSECashTurnOver As Long
        Dim NSECashTurnOver As Long
        Dim NSEFNOTurnOver As Long
        Dim TotalTurnOver As Long

        Public Property TMCode() As String
            Get
                Return Byte2String(_TMCode)
            End Get
            Set(ByVal value As String)
                ' TMCode uses width 10, padded to 11 and then cut to 10 characters.
                _TMCode = Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property TMName() As String
            Get
                Return Byte2String(_TMName)
            End Get
            Set(ByVal value As String)
                _TMName = Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' The layout takes 62 bytes. IsHeader is a 2-byte Short at offset 60, not a Boolean, so any
    ''' non-zero value survives as it is written.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure stDTFileGenerate

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
        Private _FileName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _FileExt() As Byte
        Dim IsHeader As Short


        Public Property FileName() As String
            Get
                Return Byte2String(_FileName)
            End Get
            Set(ByVal value As String)
                _FileName = Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property FileExt() As String
            Get
                Return Byte2String(_FileExt)
            End Get
            Set(ByVal value As String)
                ' FileExt holds 10 characters and FileName 50; each is stored without trimming and
                ' read back untrimmed.
                _FileExt = Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' The seven text arrays total 290 bytes. The four Longs follow at offsets 290, 298, 306 and
    ''' 314, for 322 bytes in all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure stNewAgeingData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Private _ScripCodeNse As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Private _ScripCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Private _ClientCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _Name As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _DataDt As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _Segment As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=200)>
        Private _Remarks As Byte()
        Dim Buy As Long
        Dim Sell As Long
        Dim Net As Long
        Dim Time As Long

        Public Property [Remarks]() As String
            Get
                Return Byte2String(_Remarks)
            End Get
            Set(ByVal value As String)
                ' Remarks is the widest field, at 200 bytes. Its pad goes to 201 so that
                ' Remove(200) never throws.
                _Remarks = Encoding.ASCII.GetBytes(value.PadRight(201).Remove(200))
            End Set
        End Property

        Public Property Segment() As String
            Get
                Return Byte2String(_Segment)
            End Get
            Set(ByVal value As String)
                _Segment = Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property DataDt() As String
            Get
                Return Byte2String(_DataDt)
            End Get
            Set(ByVal value As String)
                _DataDt = Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property Name() As String
            Get
                Return Byte2String(_Name)
            End Get
            Set(ByVal value As String)
                ' Name holds only 10 characters, so longer values keep their first ten.
                _Name = Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property ScripCode() As String
            Get
                Return Byte2String(_ScripCode)
            End Get
            Set(ByVal value As String)
                _ScripCode = Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property ScripCodeNse() As String
            Get
                Return Byte2String(_ScripCodeNse)
            End Get
            Set(ByVal value As String)
                _ScripCodeNse = Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property


    End Structure

    ''' <summary>
    ''' Eight 20-byte text arrays (160 bytes) precede 74 Long fields (592 bytes), for 752 bytes in
    ''' all. Every text field here is 20 bytes, narrower than TradePosition's 30- to 50-byte
    ''' equivalents.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure stCombineMarginData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Private _ClientName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Private _Region() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Private _ClientStatus() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Private _ClientType() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Private _RMSCategory() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Private _Branch() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Private _Franchisee() As Byte

        Dim GrossRatio As Long
        Dim NetRatio As Long
        Dim AvlGroMargin As Long
        Dim AvlNetMargin As Long
        Dim Ledger As Long
        Dim AdHoc As Long
        Dim PayIn As Long
        Dim SettleCheque As Long
        Dim TDayBuy As Long
        Dim TDaySell As Long
        Dim NetDayBuySell As Long
        Dim NetProfit As Long
        Dim NetLoss As Long
        Dim TDayShortSell As Long
        Dim GrossColl As Long
        Dim NetColl As Long
        Dim ApprovedStk As Long
        Dim MarginTDayShortSell As Long
        Dim MarginBlockedCashMIS As Long
        Dim MarginBlockedCO As Long
        Dim MarginReleasedCO As Long
        Dim MISFOMargin As Long
        Dim NRMLFOMargin As Long
        Dim NOV As Long
        Dim TradeToday As Long
        Dim SPAN_NRML As Long
        Dim Exp_NRML As Long
        Dim SPAN_MIS As Long
        Dim Exp_MIS As Long
        Dim OPTBUYPREM As Long
        Dim OPTSELLPREM As Long
        Dim NetPremium As Long
        Dim FUTUREMARGIN As Long
        Dim ShortSell As Long
        Dim FutureBkd As Long
        Dim FutureM2M As Long
        Dim FutureBkdNrml As Long
        Dim FutureM2MNrml As Long
        Dim FutureBkdBO As Long
        Dim FutureM2MBO As Long
        Dim FutureBkdCO As Long
        Dim FutureM2MCO As Long
        Dim UnRealizedOptM2M As Long
        Dim NetProCO As Long
        Dim NetLossCO As Long
        Dim NetProBO As Long
        Dim NetLossBO As Long
        Dim NetMargin As Long
        Dim RealizedMTM As Long
        Dim UnRealizedMTM As Long
        Dim MISCurrMargin As Long
        Dim MISCurrSPANMargin As Long
        Dim MISCurrExpMargin As Long
        Dim NRMLCurrMargin As Long
        Dim NRMLCurrSPANMargin As Long
        Dim NRMLCurrExpMargin As Long
        Dim CurrMTM As Long
        Dim NOV2 As Long
        Dim MarginReq As Long
        Dim M2MPerc As Long
        Dim SpanErosion As Long
        Dim SebiMTFDebit As Long
        Dim LOAN_WITH_FO As Long
        Dim LTV_WITH_FO As Long
        Dim LOAN_WITHOUT_FO As Long
        Dim LTV_WITHOUT_FO As Long
        Dim WithoutUnrealizeOPTMTM As Long
        Dim VarNetColl As Long
        Dim VarELMNetColl As Long
        Dim RFLLoan As Long
        Dim Directcollateral As Long
        Dim MtoMwarningpresent As Long
        Dim Deliverymarginpresent As Long
        Dim Remark As Long

        Public Property Franchisee() As String
            Get
                Return Byte2String(_Franchisee)
            End Get
            Set(ByVal value As String)
                _Franchisee = Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property Branch() As String
            Get
                Return Byte2String(_Branch)
            End Get
            Set(ByVal value As String)
                _Branch = Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property RMSCategory() As String
            Get
                Return Byte2String(_RMSCategory)
            End Get
            Set(ByVal value As String)
                _RMSCategory = Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                ' ClientName is cut to 20 characters here, so a name that fits TradePosition's 50
                ' bytes may come back shortened.
                _ClientName = Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property Region() As String
            Get
                Return Byte2String(_Region)
            End Get
            Set(ByVal value As String)
                _Region = Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property ClientStatus() As String
            Get
                Return Byte2String(_ClientStatus)
            End Get
            Set(ByVal value As String)
                _ClientStatus = Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property ClientType() As String
            Get
                Return Byte2String(_ClientType)
            End Get
            Set(ByVal value As String)
                _ClientType = Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        ''' <summary>
        ''' The loan figure after VarELMNetColl: the server fills it from the SYDETIXLoan column,
        ''' and it travels in RFLLoan, the field at that place.
        ''' </summary>
        Public Property SYDETIXLoan() As Long
            Get
                ' SYDETIXLoan reads and writes the same 8 bytes as RFLLoan, so setting either name
                ' changes both. Because it is a property, it adds no storage and leaves the
                ' 752-byte layout unchanged.
                Return RFLLoan
            End Get
            Set(ByVal value As Long)
                RFLLoan = value
            End Set
        End Property

    End Structure


End Module
