' Defines fixed-layout records that map byte for byte onto binary scrip master, scrip detail, ISIN
' and derivative series records, so marshaling can copy them to or from unmanaged memory. In each
' record, number fields come first and text follows in fixed-size byte arrays. The order in which
' fields are declared is the byte order, and properties take no space. Text properties convert
' between strings and those arrays as ASCII: setters pad with spaces and cut to exactly the
' declared size, and getters decode the bytes, with most of them also stripping nulls and spaces.
' Reading a text property before its array is assigned throws, because a new structure starts with
' every array as Nothing.
Imports System.Data
Imports System.Data.SqlClient
Imports tranSANTo
Imports System.Text
Imports DotNet.Data.Ftp
Imports System.Runtime.InteropServices
Imports tranBSEMarket
Imports NDM
Imports tranDBOps
Imports tranGroupRights

Module MdlBSEScripMaster
    ''' <summary>
    ''' Pack 2 aligns each field to at most 2 bytes, and byte arrays to 1, so no gaps appear between
    ''' fields. The fields add up to 97 bytes, but the total size rounds up to an even 98. That is
    ''' one byte more than BSEScripMaster below, which has the same field sizes with Pack 1.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Structure BSEScripmaster_old
        ''' <summary>
        ''' Offsets run scripcode 0, marketlot 4, then the seven Short fields from 8 to 21, so the
        ''' first text array starts at offset 22.
        ''' </summary>
        Dim scripcode As Integer
        Dim marketlot As Integer
        Dim filler1 As Short
        Dim filler2 As Short
        Dim filler3 As Short
        Dim BcastFlag As Short
        Dim filler4 As Short
        Dim AVMBuyMargin As Short
        Dim AVMSellMargin As Short
        '.........................
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
        Dim _ScripID() As Byte
        ''' <summary>
        ''' Every getter in this structure decodes all bytes of its array and returns them
        ''' untrimmed. A 12-byte ID holding "ABC" comes back as "ABC" followed by nine spaces, or
        ''' followed by nulls if the source bytes held nulls.
        ''' </summary>
        Public Property ScripID As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ScripID)
            End Get
            Set(ByVal value As String)             ' it will padded with space & chopped at given size
                ' PadRight(13) then Remove(12) always yields exactly 12 characters. "ABC" becomes
                ' 13 characters and is cut to 12. A 20-character value is left unchanged by
                ' PadRight and cut to its first 12. ASCII encoding gives one byte per character,
                ' replacing non-ASCII characters with '?', so the array length equals SizeConst. A
                ' Nothing value throws before the array changes.
                _ScripID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(13).Remove(12))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=31)>
        Dim _ScripName() As Byte
        Public Property ScripName As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ScripName)
            End Get
            Set(ByVal value As String)
                ' The one extra pad character is what lets Remove(31) succeed on values shorter
                ' than 31 characters.
                _ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(32).Remove(31))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Dim _GroupName() As Byte
        Public Property GroupName As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_GroupName)
            End Get
            Set(ByVal value As String)
                _GroupName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Dim _NDFlag() As Byte
        Public Property NDFlag As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_NDFlag)
            End Get
            Set(ByVal value As String)
                ' One-character fields follow the same rule: "Y" becomes "Y " and then "Y", and an
                ' empty string is stored as a single space byte.
                _NDFlag = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)>
        Dim _NDSDate() As Byte
        Public Property NDSDate As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_NDSDate)
            End Get
            Set(ByVal value As String)
                ' Dates are kept as raw text and never parsed here. A 10-character value gets one
                ' trailing space to fill the 11 bytes.
                _NDSDate = System.Text.Encoding.ASCII.GetBytes(value.PadRight(12).Remove(11))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)>
        Dim _NDEDate() As Byte
        Public Property NDEDate As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_NDEDate)
            End Get
            Set(ByVal value As String)
                _NDEDate = System.Text.Encoding.ASCII.GetBytes(value.PadRight(12).Remove(11))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Dim _SuspStatus() As Byte
        Public Property SuspStatus As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_SuspStatus)
            End Get
            Set(ByVal value As String)
                _SuspStatus = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Dim _Filler() As Byte
        Public Property Filler As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_Filler)
            End Get
            Set(ByVal value As String)
                _Filler = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Dim _AVMFlag() As Byte
        Public Property AVMFlag As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_AVMFlag)
            End Get
            Set(ByVal value As String)
                _AVMFlag = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property

        '.........................
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Dim _MktPicBCastFlag() As Byte
        Public Property MktPicBCastFlag As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_MktPicBCastFlag)
            End Get
            Set(ByVal value As String)
                ' These 3 bytes occupy offsets 94 to 96 and end the field data.
                _MktPicBCastFlag = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Pack 1 leaves no padding, so each offset is the running sum of the sizes before it, and the
    ''' record totals 216 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Structure BSEScripmasterDet
        ''' <summary>
        ''' The four Integers sit at offsets 0, 4, 8 and 12, TotDividend at 16 and BitWiseInfo at
        ''' 18.
        ''' </summary>
        Dim scripcode As Integer
        Dim HawalaRate As Integer
        Dim BSpecMargin As Integer
        Dim SspecMargin As Integer
        Dim TotDividend As Short
        ''' <summary>
        ''' Test a flag listed below with (BitWiseInfo And (1 &lt;&lt; n)) &lt;&gt; 0. For bit 4,
        ''' for example, the mask is 16.
        ''' </summary>
        Dim BitWiseInfo As Short
        '   0-    1 -  Spot RestFlag 
        '    1 -    1 -  Interma Exposure Limit for Client I2
        '    2 -    1 -  Interma Exposure Limit for Inhouse
        '    3 -    1 -  Single Deliver in 5 days for Client S5
        '    4 -    1 -  Indexed group FLag
        '    5 -    1 -  Hedged Group FLag
        '    6 -    1 -  BrokerSub(Future) for contract month 8 days to expiry
        '    7 -    1 -  BrokerSub(Option) for strike price with
        '                within 5 % of NOW(5)
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)>
        Dim _SpotStartDate() As Byte
        ''' <summary>
        ''' The five 11-byte date fields run back to back from offset 20 to 74.
        ''' </summary>
        Public Property SpotStartDate As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_SpotStartDate)
            End Get
            Set(ByVal value As String)
                _SpotStartDate = System.Text.Encoding.ASCII.GetBytes(value.PadRight(12).Remove(11))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)>
        Dim _SpotEndDate() As Byte
        Public Property SpotEndDate As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_SpotEndDate)
            End Get
            Set(ByVal value As String)
                _SpotEndDate = System.Text.Encoding.ASCII.GetBytes(value.PadRight(12).Remove(11))
            End Set
        End Property
        '=================================================================================
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)>
        Dim _ExDateR() As Byte
        Public Property ExDateR As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ExDateR)
            End Get
            Set(ByVal value As String)
                _ExDateR = System.Text.Encoding.ASCII.GetBytes(value.PadRight(12).Remove(11))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)>
        Dim _ExDateB() As Byte
        Public Property ExDateB As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ExDateB)
            End Get
            Set(ByVal value As String)
                _ExDateB = System.Text.Encoding.ASCII.GetBytes(value.PadRight(12).Remove(11))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)>
        Dim _ExDateD() As Byte
        Public Property ExDateD As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_ExDateD)
            End Get
            Set(ByVal value As String)
                _ExDateD = System.Text.Encoding.ASCII.GetBytes(value.PadRight(12).Remove(11))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=13)>
        Dim _ISIN() As Byte
        Public Property ISIN As String
            Get
                ' Unlike the other getters, this one removes null characters anywhere in the text
                ' and then trims spaces from both ends. "AB" followed by eleven nulls returns
                ' "AB".
                Return System.Text.Encoding.ASCII.GetString(_ISIN).Replace(vbNullChar, "").Trim
            End Get
            Set(ByVal value As String)
                ' ISIN takes 13 bytes at offsets 75 to 87.
                _ISIN = System.Text.Encoding.ASCII.GetBytes(value.PadRight(14).Remove(13))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        Dim _DivFinYear() As Byte
        Public Property DivFinYear As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_DivFinYear)
            End Get
            Set(ByVal value As String)
                ' DivFinYear fills offsets 88 to 95, so the next date starts at 96.
                _DivFinYear = System.Text.Encoding.ASCII.GetBytes(value.PadRight(9).Remove(8))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)>
        Dim _BCStartDate() As Byte
        Public Property BCStartDate As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_BCStartDate)
            End Get
            Set(ByVal value As String)
                _BCStartDate = System.Text.Encoding.ASCII.GetBytes(value.PadRight(12).Remove(11))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)>
        Dim _BCEndDate() As Byte
        Public Property BCEndDate As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_BCEndDate)
            End Get
            Set(ByVal value As String)
                ' BCStartDate, BCEndDate and RecordDate sit at offsets 96, 107 and 118. Rating
                ' then fills 129 to 159.
                _BCEndDate = System.Text.Encoding.ASCII.GetBytes(value.PadRight(12).Remove(11))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)>
        Dim _RecordDate() As Byte
        Public Property RecordDate As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_RecordDate)
            End Get
            Set(ByVal value As String)
                _RecordDate = System.Text.Encoding.ASCII.GetBytes(value.PadRight(12).Remove(11))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=31)>
        Dim _Rating() As Byte
        Public Property Rating As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_Rating)
            End Get
            Set(ByVal value As String)
                _Rating = System.Text.Encoding.ASCII.GetBytes(value.PadRight(32).Remove(31))
            End Set
        End Property
        '==================================================================================
        '  
        ' FaceValue should  be exact integer , decimal part removed
        ' it residue 0x20

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Dim _BuyMarInd() As Byte
        Public Property BuyMarInd As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_BuyMarInd)
            End Get
            Set(ByVal value As String)
                ' BuyMarInd is at offset 160 and SellMarInd at 161, and Filler_ca fills 162 and
                ' 163.
                _BuyMarInd = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Dim _SellMarInd() As Byte
        Public Property SellMarInd As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_SellMarInd)
            End Get
            Set(ByVal value As String)
                _SellMarInd = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Dim _Filler_ca() As Byte
        Public Property Filler_ca As String
            Get
                Return System.Text.Encoding.ASCII.GetString(_Filler_ca)
            End Get
            Set(ByVal value As String)
                _Filler_ca = System.Text.Encoding.ASCII.GetBytes(value.PadRight(3).Remove(2))
            End Set
        End Property

        ''' <summary>
        ''' FaceValue is an 8-byte Long at offsets 164 to 171. It is a plain field with no
        ''' conversion, so whatever integer a caller stores is copied as is.
        ''' </summary>
        Dim FaceValue As Long
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)>
        Dim DummyFiller() As Byte
        ''' <summary>
        ''' Here the field is DummyFiller and the property is _DummyFiller, the reverse of the
        ''' naming used elsewhere. Only the field takes space: 40 bytes at offsets 172 to 211.
        ''' </summary>
        Public Property _DummyFiller As String
            Get
                Return System.Text.Encoding.ASCII.GetString(DummyFiller)
            End Get
            Set(ByVal value As String)
                DummyFiller = System.Text.Encoding.ASCII.GetBytes(value.PadRight(41).Remove(40))
            End Set
        End Property

        ''' <summary>
        ''' TickSize_l is a 4-byte Integer at offset 212, closing the record at 216 bytes.
        ''' </summary>
        Dim TickSize_l As Integer
    End Structure

    ''' <summary>
    ''' The record is 20 bytes: Scripcode at 0 to 3, ISIN at 4 to 16 and the filler at 17 to 19.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Structure BSEISINScrip
        'I Hardly feel  Marshal of  ScripCode w.r.t "4" bytes
        Dim Scripcode As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=13)>
        Dim _ISIN() As Byte
        Public Property ISIN As String
            Get
                ' This getter returns the raw 13 characters, padding included. To get a trimmed
                ' value, use the ISIN property of BSEScripmasterDet instead.
                Return System.Text.Encoding.ASCII.GetString(_ISIN)
            End Get
            Set(ByVal value As String)
                _ISIN = System.Text.Encoding.ASCII.GetBytes(value.PadRight(14).Remove(13))
            End Set
        End Property
        '.........................
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Dim _Filler() As Byte
    End Structure

    ''' <summary>
    ''' With Pack 1, the number fields take 68 bytes and the text arrays 107 more, for 175 bytes in
    ''' all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Structure BSESERIES
        Dim ProductID As Integer
        Dim AssetID As Integer
        Dim Scripcode As Integer
        ''' <summary>
        ''' MultipleFactor is an 8-byte Long at offsets 12 to 19, so BCastNumber starts at 20.
        ''' </summary>
        Dim MultipleFactor As Long
        Dim BCastNumber As Integer
        Dim MarketLot As Integer
        Dim CeilingDepth As Integer
        Dim StrikePrice As Integer
        Dim Filler1 As Integer
        Dim Filler2 As Integer
        Dim DecimalFactor As Integer
        Dim PQFactor As Integer
        ''' <summary>
        ''' TickSize is another 8-byte Long, at offsets 52 to 59. ExpirtaionTime and UnderlyingID
        ''' follow at 60 and 64, and text begins at 68.
        ''' </summary>
        Dim TickSize As Long
        Dim ExpirtaionTime As Integer
        Dim UnderlyingID As Integer
        '.........................
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Private pProductType() As Byte
        Public Property ProductType As String
            Get
                ' TrimEnd(Chr(0)) first drops trailing nulls, then Trim drops leading and trailing
                ' spaces: "AB " followed by nulls returns "AB". Nulls are stripped only from the
                ' end before spaces are trimmed, so "AB", a null, then a space returns "AB" plus
                ' the null.
                Return Trim(System.Text.Encoding.ASCII.GetString(pProductType).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                pProductType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        Private pProductCode() As Byte
        Public Property ProductCode As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pProductCode).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                pProductCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(9).Remove(8))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=37)>
        Private pScripName() As Byte
        Public Property ScripName As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pScripName).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                ' ScripName is the widest text field: 37 bytes at offsets 79 to 115.
                pScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(38).Remove(37))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Private pContractType() As Byte
        Public Property ContractType As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pContractType).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                pContractType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Private pSeriesType() As Byte
        Public Property SeriesType As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pSeriesType).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                pSeriesType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Private pCallPutFlag() As Byte
        Public Property CallPutFlag As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pCallPutFlag).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                pCallPutFlag = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Private pOptionStyle() As Byte
        Public Property OptionStyle As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pOptionStyle).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                pOptionStyle = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)>
        Private pStartDate() As Byte
        Public Property StartDate As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pStartDate).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                ' StartDate and ExpirationDate are stored as text at offsets 120 and 131. Their
                ' format depends on the producer of the record.
                pStartDate = System.Text.Encoding.ASCII.GetBytes(value.PadRight(12).Remove(11))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)>
        Private pExpirationDate() As Byte
        Public Property ExpirationDate As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pExpirationDate).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                pExpirationDate = System.Text.Encoding.ASCII.GetBytes(value.PadRight(12).Remove(11))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)>
        Private pContractMonth() As Byte
        Public Property ContractMonth As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pContractMonth).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                pContractMonth = System.Text.Encoding.ASCII.GetBytes(value.PadRight(8).Remove(7))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
        Private pScripID() As Byte
        Public Property ScripID As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pScripID).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                ' ScripID fills offsets 149 to 160, just after the 7-byte ContractMonth.
                pScripID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(13).Remove(12))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        Private pAssetCode() As Byte
        Public Property AssetCode As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pAssetCode).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                pAssetCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(9).Remove(8))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Private pAssetType() As Byte
        Public Property AssetType As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pAssetType).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                pAssetType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Private pSettelmentType() As Byte
        Public Property SettelmentType As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pSettelmentType).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                pSettelmentType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Private pScripGroup() As Byte
        Public Property ScripGroup As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pScripGroup).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                ' ScripGroup takes the last 4 bytes, offsets 171 to 174.
                pScripGroup = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Field sizes and order match BSEScripmaster_old, but Pack 1 gives exactly 97 bytes. NdFlag,
    ''' SuspStatus, Filler5 and AVMFlag are raw Byte fields, so a caller stores a character by its
    ''' code, for example Asc("Y").
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Structure BSEScripMaster
        Dim Scripcode As Integer
        Dim MarketLot As Integer
        Dim Filler1 As Short
        Dim Filler2 As Short
        Dim Filler3 As Short
        Dim BcastFlag As Short
        Dim Filler4 As Short
        Dim AVMBuyMargin As Short
        Dim AVMSellMargin As Short
        '.........................
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
        Private pScripId() As Byte
        Public Property ScripId As String
            Get
                ' Getters here trim as BSESERIES does: trailing nulls first, then spaces on both
                ' ends.
                Return Trim(System.Text.Encoding.ASCII.GetString(pScripId).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)
                ' Reassigning the parameter first gives the same 12-character result as the
                ' one-line setters.
                value = value.PadRight(13).Remove(12)
                pScripId = System.Text.Encoding.ASCII.GetBytes(value)
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=31)>
        Private pScripName() As Byte
        Public Property ScripName As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pScripName).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                pScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(32).Remove(31))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Private pGroupName() As Byte
        Public Property GroupName As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pGroupName).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                pGroupName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property

        ''' <summary>
        ''' NdFlag is the single byte at offset 68, between GroupName (65 to 67) and NDSDate (69 to
        ''' 79).
        ''' </summary>
        Dim NdFlag As Byte

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)>
        Private pNDSDate() As Byte
        Public Property NDSDate As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pNDSDate).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                pNDSDate = System.Text.Encoding.ASCII.GetBytes(value.PadRight(12).Remove(11))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)>
        Private pNDEDate() As Byte
        Public Property NDEDate As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pNDEDate).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                pNDEDate = System.Text.Encoding.ASCII.GetBytes(value.PadRight(12).Remove(11))
            End Set
        End Property

        ''' <summary>
        ''' SuspStatus, Filler5 and AVMFlag are the bytes at offsets 91, 92 and 93.
        ''' </summary>
        Dim SuspStatus As Byte
        Dim Filler5 As Byte
        Dim AVMFlag As Byte
        '.........................
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Private pMktPicBCatFlag() As Byte
        Public Property MktPicBCatFlag As String
            Get
                Return Trim(System.Text.Encoding.ASCII.GetString(pMktPicBCatFlag).TrimEnd(Chr(0)))
            End Get
            Set(ByVal value As String)     ' it will padded with space & chopped at given size
                ' Same pad-then-cut rule at 3 bytes. The array fills offsets 94 to 96 and ends the
                ' record.
                pMktPicBCatFlag = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property

    End Structure


End Module
