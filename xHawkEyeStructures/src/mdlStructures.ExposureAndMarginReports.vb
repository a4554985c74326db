' Defines fixed-layout value types that carry exposure, margin, position-request and hierarchy
' report records as raw bytes. Each type is laid out sequentially with 2-byte packing, so it can
' be marshalled to or from a flat buffer whose offsets follow declaration order exactly. Text
' columns live in private byte arrays whose length is fixed by MarshalAs SizeConst, and public
' string properties translate them. Setters pad or cut the text to exactly that many characters
' and encode it as ASCII, while getters hand the bytes to Byte2String, some also trimming. Flags
' are single bytes mirrored by Boolean properties, and one summary type exposes Long amounts as
' Single values scaled by 100. Adding, reordering or resizing any field shifts every later offset
' and must be matched by whatever writes or reads the buffer.
Imports ClientServer.mdlCommon
Imports ClassLibrary.clsValidations
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Partial Public Module mdlStructures

    Partial Public Structure stClientWiseUncoveredReportData


        ''' <summary>
        ''' Ageing is stored as exactly ten ASCII bytes. For example, "5 days" is padded to "5 days"
        ''' plus five spaces (eleven characters), then cut back to ten characters. A
        ''' fifteen-character value instead keeps only its first ten characters.
        ''' </summary>
        Public Property Ageing() As String
            Get
                Return Byte2String(_Ageing)
            End Get
            Set(ByVal value As String)
                ' String.Remove(startIndex) throws when startIndex is not inside the string, so
                ' padding to one character beyond the target keeps Remove(10) valid even for an
                ' empty value. A Nothing value fails earlier, at PadRight, with a
                ' NullReferenceException.
                _Ageing = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Layout with Pack 2: Pktcount takes offsets 0-3, Recs 4-5, and Data starts at 6. With 100
    ''' records of 142 bytes, Data ends at 14205, SendComp sits at 14206, and the total size of
    ''' 14207 is rounded up to 14208 to keep 2-byte alignment.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stClientWiseScripWiseVarMgnResp
        ''' <summary>
        ''' Declared as a Const so it can be used inside the MarshalAs attribute argument below.
        ''' Changing it changes the packet size by 142 bytes per record, so both ends of the buffer
        ''' must agree on it.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 100
        Public Pktcount As Integer
        ''' <summary>
        ''' Recs is a 2-byte Int16 placed straight after the 4-byte Pktcount, so Data begins at
        ''' offset 6 rather than 8 under 2-byte packing.
        ''' </summary>
        Public Recs As Int16
        ''' <summary>
        ''' The marshalled length of Data is fixed at cNoOfRecs elements and does not follow the
        ''' value of Recs. Every element is laid out in full whether or not it carries a row.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public Data() As stClientWiseScripWiseVarMgn

        ''' <summary>
        ''' The flag is held as a Byte so it takes one byte in the layout. A Boolean field would by
        ''' default marshal as a 4-byte Win32 BOOL and move every later offset.
        ''' </summary>
        Private _SendComp As Byte
        Public Property SendComp() As Boolean
            Get
                ' Only a stored value of exactly 1 reads as True. Any other non-zero byte arriving
                ' in a buffer, such as 2, reads as False.
                Return _SendComp = 1
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _SendComp = 1
                Else
                    _SendComp = 0
                End If
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' Each record is 110 bytes of text (10+20+20+20+10+30) followed by four 8-byte Longs starting
    ''' at offset 110, for 142 bytes in all. Pack 2 lets the first Long sit at 110 instead of being
    ''' pushed to 112.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stClientWiseScripWiseVarMgn

        ''' <summary>
        ''' The private arrays alone define the layout. The properties declared between them add no
        ''' bytes, so moving a property does not shift offsets, but moving an array does.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchCode() As Byte

        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                ' ASCII.GetBytes yields one byte per character, and characters outside ASCII
                ' become '?'. The array therefore always has the 10 elements SizeConst declares,
                ' matching the padded-and-cut string length.
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ScripCode() As Byte

        Public Property ScripCode() As String
            Get
                Return Byte2String(_ScripCode)
            End Get
            Set(ByVal value As String)
                ' Same pad-then-cut rule for a 20-byte field: pad to 21 so Remove(20) has a valid
                ' start index, then keep the first 20 characters.
                _ScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property



        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ClientCode() As Byte

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ZoneCode() As Byte

        Public Property ZoneCode() As String
            Get
                Return Byte2String(_ZoneCode)
            End Get
            Set(ByVal value As String)
                ' ZoneCode here is 20 bytes, and its getter does not trim, unlike the ZoneCode of
                ' stBranchWiseScripConReport.
                _ZoneCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientType() As Byte

        Public Property ClientType() As String
            Get
                Return Byte2String(_ClientType)
            End Get
            Set(ByVal value As String)
                _ClientType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _Symbol() As Byte

        Public Property Symbol() As String
            Get
                Return Byte2String(_Symbol)
            End Get
            Set(ByVal value As String)
                ' Symbol is the widest text field in this record, at 30 bytes. It ends at offset
                ' 110, where the numeric fields begin.
                _Symbol = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        ''' <summary>
        ''' These four amounts are plain Longs with no scaling applied in this structure. Their
        ''' values are read and written exactly as stored in the buffer.
        ''' </summary>
        Public VarPerc As Long
        Public BuyValue As Long
        Public SellValue As Long
        Public TotValue As Long
    End Structure

    ''' <summary>
    ''' Layout: 120 bytes of text (10+20+20+20+10+30+10), then one 8-byte Long at offset 120, for
    ''' 128 bytes in total.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stBranchWiseScripConReport
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchCode() As Byte

        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _NSEScripCode() As Byte

        Public Property NSEScripCode() As String
            Get
                Return Byte2String(_NSEScripCode)
            End Get
            Set(ByVal value As String)
                _NSEScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _BSECode() As Byte

        Public Property BSECode() As String
            Get
                ' BSECode and ZoneCode are the only getters in this structure that call Trim on
                ' the Byte2String result. Trim removes leading and trailing white space such as
                ' the spaces the setter pads with. The other getters here return the Byte2String
                ' result untouched.
                Return Byte2String(_BSECode).Trim
            End Get
            Set(ByVal value As String)
                _BSECode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ZoneCode() As Byte

        Public Property ZoneCode() As String
            Get
                Return Byte2String(_ZoneCode).Trim
            End Get
            Set(ByVal value As String)
                _ZoneCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Series() As Byte

        Public Property Series() As String
            Get
                Return Byte2String(_Series)
            End Get
            Set(ByVal value As String)
                _Series = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property


        ''' <summary>
        ''' BSEGroup takes 30 bytes, though most group-like fields elsewhere in this module are 10.
        ''' Its setter pads to 31 and keeps 30 characters.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _BSEGroup() As Byte

        Public Property BSEGroup() As String
            Get
                Return Byte2String(_BSEGroup)
            End Get
            Set(ByVal value As String)
                _BSEGroup = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property


        ''' <summary>
        ''' ClientCode is only 10 bytes in this record, while several other records here use 20. A
        ''' code longer than 10 characters is silently cut when assigned.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' NetBuyingBSENSEAmt begins at offset 120, directly after the last text byte, because the
        ''' text total is already even.
        ''' </summary>
        Public NetBuyingBSENSEAmt As Long
    End Structure


    ''' <summary>
    ''' All six text arrays are declared together before the properties, which does not change the
    ''' layout. The 210 bytes of text (10+20+20+50+10+100) come first, followed by ten Longs from
    ''' offset 210, for 290 bytes in total.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
 Public Structure stClientExposureReport
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ZoneCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientType() As Byte
        ''' <summary>
        ''' Remarks is the longest text field in this record, at 100 bytes. Its setter pads to 101
        ''' and cuts at 100, so longer remarks are truncated.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Private _Remarks() As Byte
        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property ZoneCode() As String
            Get
                Return Byte2String(_ZoneCode)
            End Get
            Set(ByVal value As String)
                _ZoneCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                ' ClientName keeps at most 50 characters. A 60-character name loses its last ten
                ' characters, and a shorter one is space-padded to 50 before encoding.
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property ClientType() As String
            Get
                Return Byte2String(_ClientType)
            End Get
            Set(ByVal value As String)
                _ClientType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks)
            End Get
            Set(ByVal value As String)
                _Remarks = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        ''' <summary>
        ''' The ten Longs follow in exactly this order from offset 210. Inserting one shifts every
        ''' later amount by 8 bytes.
        ''' </summary>
        Public RealTimeLedgerBal As Long
        Public StockVal1AHC As Long
        Public BalanceDebit As Long
        Public StockVal2AHC As Long
        Public ExposureVal As Long
        Public CoverValBHC As Long
        Public CoverBHCPerc As Long
        Public CoverValAHC As Long
        Public CoverAHCPerc As Long
        Public ScripCnt As Long
    End Structure


    ''' <summary>
    ''' Layout: 70 bytes of text (ClientCode 10, ClientName 50, BranchCode 10), then nineteen Longs
    ''' from offset 70, for 222 bytes in total.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stCurrencyCombinedData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                ' ClientCode is 10 bytes here, so the setter pads to 11 and keeps 10 characters.
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchCode() As Byte

        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' The balance, margin, premium and M2M figures are stored as raw Longs. No conversion is
        ''' done in this structure, so callers handle any unit.
        ''' </summary>
        Public MCXSXLedBal As Long
        Public NSESXLedBal As Long
        Public TotalledBal As Long
        Public MCXSXPrevMgn As Long
        Public MCXSXTodaysMgn As Long
        Public NSESXPrevMgn As Long
        Public NSESXTodaysMgn As Long
        Public PrevTotalMgn As Long
        Public TodaysTotalMgn As Long
        Public TotalIncDecMgn As Long
        Public OptBuyPremum As Long
        Public OptSellPremum As Long
        Public OptBSPremum As Long
        Public OptionLiquidValue As Long
        Public TotalBkd As Long
        Public TotalM2M As Long
        Public TotalBkdM2M As Long
        Public TotFinLedBal As Long
        Public TotalColl As Long

    End Structure

    ''' <summary>
    ''' Layout: 70 bytes of text (ClientCode 10, BranchCode 30, ClientName 30), then eighteen Longs
    ''' from offset 70, for 214 bytes in total.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stMINEZOShortMarginData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' BranchCode is 30 bytes wide in this record, compared with 10 in most other records here.
        ''' Values copied between them may be cut.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _BranchCode() As Byte

        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        ''' <summary>
        ''' ClientName holds only 30 characters here, against 50 in the other records of this
        ''' module. Longer names lose their tail on assignment.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _ClientName() As Byte

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property


        ''' <summary>
        ''' The eighteen Longs follow in this order, and each one is read and written raw.
        ''' </summary>
        Public GrossLedBal As Long
        Public CurrentSTKAvail As Long
        Public CreditforSell As Long
        Public LedBal As Long
        Public PendingCheque As Long
        Public SPANMargin As Long
        Public CurrSPANMargin As Long
        Public NetOptValue As Long
        Public CurrNetOptValue As Long
        Public BookedMTM As Long
        Public BookedPL As Long
        Public WithoutPendcheque As Long
        Public WithPendcheque As Long
        Public Penaltyamt As Long
        Public AfterHairCut As Long
        Public BeforeHairCut As Long
        Public BeforeHCSTKAvail As Long
        Public AfterHCSTKAvail As Long

    End Structure


    ''' <summary>
    ''' The text fields total 357 bytes (25+50+2+25+255), an odd length. Pack 2 therefore inserts
    ''' one padding byte at offset 357 so Child starts at 358, giving a total size of 362.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure HeirarchyDataResData ' EntityHierarchy_Resp
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=25)> Private _EntityID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _EntityName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Private _BusinessType() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=25)> Private _ParentID() As Byte
        ''' <summary>
        ''' Lineage is the largest text field in the module, at 255 bytes. Its setter pads to 256
        ''' and cuts at 255.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)> Private _Lineage() As Byte

        Public Property EntityID() As String
            Get
                ' Each getter here removes null characters wherever they appear in the Byte2String
                ' result, then trims. For example, "E01" stored as "E01" plus 22 spaces reads back
                ' as "E01". Leading spaces in the stored text are lost as well.
                Return Byte2String(_EntityID).Replace(vbNullChar, String.Empty).Trim()
            End Get
            Set(ByVal value As String)
                ' Written as 25 + 1 to show the one extra padding character that keeps Remove(25)
                ' inside the string. The stored text is always exactly 25 ASCII bytes.
                _EntityID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(25 + 1).Remove(25))
            End Set
        End Property

        Public Property EntityName() As String
            Get
                Return Byte2String(_EntityName).Replace(vbNullChar, String.Empty).Trim()
            End Get
            Set(ByVal value As String)
                _EntityName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(50 + 1).Remove(50))
            End Set
        End Property

        Public Property BusinessType() As String
            Get
                Return Byte2String(_BusinessType).Replace(vbNullChar, String.Empty).Trim()
            End Get
            Set(ByVal value As String)
                ' BusinessType keeps only two characters. For example, "ABC" is stored as "AB",
                ' and "A" as "A" followed by a space.
                _BusinessType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2 + 1).Remove(2))
            End Set
        End Property

        Public Property ParentID() As String
            Get
                Return Byte2String(_ParentID).Replace(vbNullChar, String.Empty).Trim()
            End Get
            Set(ByVal value As String)
                _ParentID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(25 + 1).Remove(25))
            End Set
        End Property

        Public Property Lineage() As String
            Get
                Return Byte2String(_Lineage).Replace(vbNullChar, String.Empty).Trim()
            End Get
            Set(ByVal value As String)
                _Lineage = System.Text.Encoding.ASCII.GetBytes(value.PadRight(255 + 1).Remove(255))
            End Set
        End Property

        ''' <summary>
        ''' Child is a 4-byte Int32. Under Pack 2 it needs only 2-byte alignment, which is why a
        ''' single padding byte suffices before it.
        ''' </summary>
        Public Child As Int32
    End Structure
    ''' <summary>
    ''' Layout: 150 bytes of text (10+20+50+20+50), then twelve Longs at offsets 150-245, then three
    ''' more text fields: PerC at 246, RMName at 296 and ClientType at 346-350. That makes 351
    ''' bytes, rounded up to 352.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stMargin_CommData

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte

        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ClientCode() As Byte

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _MACODE() As Byte

        Public Property MACODE() As String
            Get
                Return Byte2String(_MACODE)
            End Get
            Set(ByVal value As String)
                _MACODE = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _MaName() As Byte

        Public Property MaName() As String
            Get
                Return Byte2String(_MaName)
            End Get
            Set(ByVal value As String)
                _MaName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        ''' <summary>
        ''' These twelve amounts sit between two groups of text fields, so resizing any text field
        ''' above them moves the amounts, and the amounts in turn move PerC, RMName and ClientType.
        ''' </summary>
        Public LedCombined As Long
        Public UnClearChq As Long
        Public ADDITIONAL_NCDEX_MARGIN As Long
        Public ADDITIONAL_MCX_MARGIN As Long
        Public MARGIN_NCDEX As Long
        Public MARGIN_MCX As Long
        Public TOTALMARGIN As Long
        Public StockBHCut As Long
        Public StockAHCut As Long
        Public M2MMCX As Long
        Public M2MNCDEX As Long
        Public NET_AVAILABLE_MARGIN As Long
        ''' <summary>
        ''' PerC is a 50-byte text field, not a number. Its value is stored and returned as
        ''' characters exactly as set, within the 50-byte cut.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _PerC() As Byte

        Public Property Perc() As String
            Get
                Return Byte2String(_PerC)
            End Get
            Set(ByVal value As String)
                _PerC = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _RMName() As Byte

        Public Property RMName() As String
            Get
                Return Byte2String(_RMName)
            End Get
            Set(ByVal value As String)
                _RMName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        ''' <summary>
        ''' ClientType is only 5 bytes here. The setter pads to 6 and keeps 5 characters, and the
        ''' getter trims the padding spaces back off.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Private _ClientType() As Byte
        Public Property ClientType() As String
            Get
                Return (Byte2String(_ClientType)).Trim
            End Get
            Set(ByVal value As String)
                _ClientType = System.Text.Encoding.ASCII.GetBytes(value.PadRight(6).Remove(5))
            End Set

        End Property

    End Structure

    ''' <summary>
    ''' Layout: 160 bytes of text (10+20+50+20+50+10), then sixteen Longs from offset 160, for 288
    ''' bytes in total.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Public Structure stMargin_ShortFallCURRFOData

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte

        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ClientCode() As Byte

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        ''' <summary>
        ''' BranchName holds 20 characters, while ClientName and RmName hold 50.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _BranchName() As Byte
        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName)
            End Get
            Set(ByVal value As String)
                _BranchName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set

        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _RmName() As Byte
        Public Property RmName() As String
            Get
                Return Byte2String(_RmName)
            End Get
            Set(ByVal value As String)
                _RmName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set

        End Property

        ''' <summary>
        ''' ONOFFLine is a 10-byte text field rather than a flag byte. Its value round-trips as
        ''' text, padded to 10 characters.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ONOFFLine() As Byte

        Public Property ONOFFLine() As String
            Get
                Return Byte2String(_ONOFFLine)
            End Get
            Set(ByVal value As String)
                _ONOFFLine = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' The sixteen Longs that follow are read and written raw, in declaration order from offset
        ''' 160.
        ''' </summary>
        Public LEDGER As Long

        Public DAYLEDGER As Long
        Public CONFIRMCOLLTRAL As Long
        Public CURRENCYTOTALMARGIN As Long
        Public CURRENCYMTMLOSS As Long
        Public FUTUREMARGIN As Long
        Public PREMIUMRECEIVED As Long
        Public PREMIUMPAID As Long
        Public FUTUREMTMLOSS As Long
        Public OPTIONMTMLOSS As Long
        Public MARGINSHORTAGE As Long
        Public DAYMARGINSHORTAGE As Long

        ''' <summary>
        ''' SPANPER and MTMPER are whole-number Longs. Any scaling they carry is not applied in this
        ''' structure.
        ''' </summary>
        Public SPANPER As Long
        Public MTMPER As Long
        Public FOExposureMgn As Long
        Public MarginShrotfallMTMLoss As Long

    End Structure


    ''' <summary>
    ''' Layout: LoginID at 0-9, ClientCode at 10-19 and Segment at 20-25. The four flag bytes follow
    ''' at offsets 26-29, and FilterType sits at 30-33, for 34 bytes in total.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Public Structure stClientPosnRequestNew

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _LoginID() As Byte

        Public Property LoginID() As String
            Get
                ' A default-initialised instance has Nothing in _LoginID until the setter runs, so
                ' this getter returns an empty string in that case. The other getters pass their
                ' arrays to Byte2String without this check.
                Return If(Not IsNothing(_LoginID), Byte2String(_LoginID).Trim, "")
            End Get
            Set(ByVal value As String)
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' Segment is 6 bytes, so the setter pads to 7 and keeps 6 characters.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Private _Segment() As Byte

        Public Property Segment() As String
            Get
                Return Byte2String(_Segment)
            End Get
            Set(ByVal value As String)
                _Segment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(7).Remove(6))
            End Set
        End Property

        ''' <summary>
        ''' The four flag bytes _MyClients, _MyClients1, _Filter and _MyClients2 occupy consecutive
        ''' offsets in this order. Reordering these declarations swaps which flag the receiver reads
        ''' at each position.
        ''' </summary>
        Private _MyClients As Byte
        Public Property MyClients() As Boolean
            Get
                ' Only the byte value 1 maps to True. Any other stored value, including non-zero
                ' ones from a buffer, maps to False.
                If _MyClients = 1 Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _MyClients = 1
                Else
                    _MyClients = 0
                End If
            End Set
        End Property

        Private _MyClients1 As Byte
        ''' <summary>
        ''' Same 1/0 byte mapping as MyClients, stored at offset 27.
        ''' </summary>
        Public Property MyClients1() As Boolean
            Get
                If _MyClients1 = 1 Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _MyClients1 = 1
                Else
                    _MyClients1 = 0
                End If
            End Set
        End Property

        Private _Filter As Byte
        ''' <summary>
        ''' Filter is stored at offset 28, with the same 1/0 byte mapping as the other flags.
        ''' </summary>
        Public Property Filter() As Boolean
            Get
                If _Filter = 1 Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _Filter = 1
                Else
                    _Filter = 0
                End If
            End Set
        End Property

        Private _MyClients2 As Byte
        ''' <summary>
        ''' MyClients2 is stored at offset 29, the last flag byte before FilterType.
        ''' </summary>
        Public Property MyClients2() As Boolean
            Get
                If _MyClients2 = 1 Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    _MyClients2 = 1
                Else
                    _MyClients2 = 0
                End If
            End Set
        End Property

        ''' <summary>
        ''' FilterType is a 4-byte Int32 starting at offset 30. Pack 2 lets it follow the flag bytes
        ''' without the extra padding that 4-byte alignment would need.
        ''' </summary>
        Public FilterType As Int32

    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Partial Public Structure stCommM2MSummary
        ''' <summary>
        ''' The text fields in this part total 160 bytes (30+10+40+10+50+10+10) before the first
        ''' Long. BranchCode at 30 bytes and BranchID at 10 bytes are distinct fields with separate
        ''' setters.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _BranchCode() As Byte
        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Private _BranchName() As Byte
        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName)
            End Get
            Set(ByVal value As String)
                _BranchName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(41).Remove(40))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _CustCode() As Byte
        Public Property CustCode() As String
            Get
                Return Byte2String(_CustCode)
            End Get
            Set(ByVal value As String)
                _CustCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _FamilyCode() As Byte
        Public Property FamilyCode() As String
            Get
                Return Byte2String(_FamilyCode)
            End Get
            Set(ByVal value As String)
                _FamilyCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' The backing Long is public, so it can be set directly in hundredths. The COLedBal
        ''' property offers the same value as a Single in whole units.
        ''' </summary>
        Public _COLedBal As Long
        Public Property COLedBal() As Single
            Get
                ' Dividing a Long by 100 with "/" gives a floating-point Double, which is then
                ' narrowed to Single. For example, a stored value of 123456 reads as 1234.56.
                Return _COLedBal / 100
            End Get
            Set(ByVal value As Single)
                ' Multiplying by 100 and storing into a Long rounds to the nearest integer, with
                ' halves going to the even neighbour, so 1234.56 stores as 123456. A Single
                ' carries about seven significant digits, so amounts above roughly 167772.16 no
                ' longer keep every hundredth. Products beyond the Long range throw an
                ' OverflowException.
                _COLedBal = value * 100
            End Set
        End Property

        Public _CommodityM2M As Long
        Public Property CommodityM2M() As Single
            Get
                Return _CommodityM2M / 100
            End Get
            Set(ByVal value As Single)
                ' Same scale of 100 as COLedBal: a value of -25.5 is stored as -2550 and read back
                ' as -25.5.
                _CommodityM2M = value * 100
            End Set
        End Property

        Public _OptBuyPrem As Long
        Public Property OptBuyPrem() As Single
            Get
                Return _OptBuyPrem / 100
            End Get
            Set(ByVal value As Single)
                _OptBuyPrem = value * 100
            End Set
        End Property

        Public _OptSellPrem As Long
        Public Property OptSellPrem() As Single
            Get
                Return _OptSellPrem / 100
            End Get
            Set(ByVal value As Single)
                _OptSellPrem = value * 100
            End Set
        End Property

        Public _OptBSPrem As Long
        Public Property OptBSPrem() As Single
            Get
                Return _OptBSPrem / 100
            End Get
            Set(ByVal value As Single)
                _OptBSPrem = value * 100
            End Set
        End Property

        Public _DayObligation As Long
        Public Property DayObligation() As Single
            Get
                Return _DayObligation / 100
            End Get
            Set(ByVal value As Single)
                ' DayObligation follows the same hundredths scaling. A negative obligation such as
                ' -10.01 is stored as -1001.
                _DayObligation = value * 100
            End Set
        End Property

        Public _OptM2M As Long
        Public Property OptM2M() As Single
            Get
                Return _OptM2M / 100
            End Get
            Set(ByVal value As Single)
                _OptM2M = value * 100
            End Set
        End Property

        Public _InitSPANMgn As Long
        Public Property InitSPANMgn() As Single
            Get
                Return _InitSPANMgn / 100
            End Get
            Set(ByVal value As Single)
                ' InitSPANMgn, InitExpMgn and InitTotMgn each scale independently. A total is
                ' stored exactly as given and is not derived from the other two.
                _InitSPANMgn = value * 100
            End Set
        End Property

        Public _InitExpMgn As Long
        Public Property InitExpMgn() As Single
            Get
                Return _InitExpMgn / 100
            End Get
            Set(ByVal value As Single)
                _InitExpMgn = value * 100
            End Set
        End Property

        Public _InitTotMgn As Long
        Public Property InitTotMgn() As Single
            Get
                Return _InitTotMgn / 100
            End Get
            Set(ByVal value As Single)
                _InitTotMgn = value * 100
            End Set
        End Property

        ''' <summary>
        ''' These eleven Longs have no property wrappers in this structure. They are read and
        ''' written as the raw stored numbers, without the division by 100 used by the fields above.
        ''' </summary>
        Public _TodaysSPANMgn As Long
        Public _TodaysExpMgn As Long
        Public _TodaysTotMgn As Long
        Public _IncDecMargin As Long
        Public _IncDecExpMargin As Long
        Public _IncDecTotMargin As Long
        Public _NetObligation As Long
        Public _Collateral As Long
        Public _CTCChrgs As Long
        Public _TrnsctnChrgs As Long
        Public _ChqAmt As Long

        ''' <summary>
        ''' CoverPerc is an 8-byte Double placed after the Longs. It is stored and read as given,
        ''' with no scaling.
        ''' </summary>
        Public CoverPerc As Double

    End Structure


End Module
