' Defines fixed-width structures for client contact data, context-menu rights, ledger balances,
' expiries, arbitrage and risk-report requests, risk-report rows and client positions, laid out so
' each maps onto a set binary layout when marshaled. Text is held in private byte arrays whose
' MarshalAs SizeConst sets the width. Each string property's setter pads or cuts the value to that
' width and encodes it as ASCII, and its getter converts the bytes back through Byte2String. Money
' and rate values in stClientPositionData are stored as scaled Int64 and exposed as Single. Byte
' offsets come from field declaration order and Pack:=2, so properties can move freely but fields
' cannot, and Option Strict Off permits the implicit Double-to-Single and Single-to-Int64
' narrowing in the scaled properties.
Option Strict Off
Option Explicit On

Imports ClassLibrary.mdlCommon

Partial Public Module mdlStructures

#Region "Stay Live"

    Partial Structure stClientEamilPhoneData

        Public Property Name() As String
            Get
                Return Byte2String(_Name)
            End Get
            Set(ByVal value As String)
                ' PadRight(51) makes the string at least 51 characters long and Remove(50) then
                ' drops everything from index 50, so the result is exactly 50 characters. "ABC"
                ' becomes "ABC" plus 47 spaces, and a 70-character name keeps only its first 50.
                ' ASCII.GetBytes then gives one byte per character and turns any non-ASCII
                ' character into '?'. Passing Nothing throws at PadRight.
                _Name = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property EmailID() As String
            Get
                ' A default instance of the structure leaves this array Nothing, so this check
                ' returns an empty string instead of handing Nothing to Byte2String.
                If Not IsNothing(_EmailID) Then
                    Return Byte2String(_EmailID)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                ' The value is cut or padded to 35 characters. That is much narrower than the
                ' 100-byte EmailID in stClientEamilPhoneDataOLD, so an address that fits there can
                ' be truncated here.
                _EmailID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(36).Remove(35))
            End Set
        End Property
        Public Property ParentID() As String
            Get
                If Not IsNothing(_ParentID) Then
                    Return Byte2String(_ParentID)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                ' The value is fixed at 10 characters; "P1" is stored as "P1" followed by 8
                ' spaces.
                _ParentID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property Lineage() As String
            Get
                If Not IsNothing(_Lineage) Then
                    Return Byte2String(_Lineage)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                ' Lineage is fixed at 60 characters here, against 255 in
                ' stClientEamilPhoneDataOLD, so the two structures cannot exchange this text
                ' without possible truncation.
                _Lineage = System.Text.Encoding.ASCII.GetBytes(value.PadRight(61).Remove(60))
            End Set
        End Property
        Public Property FamilyCode() As String
            Get
                ' Unlike EmailID, ParentID and Lineage, this getter has no Nothing check, so on a
                ' default instance the result depends on what Byte2String does with Nothing.
                Return Byte2String(_FamilyCode)
            End Get
            Set(ByVal value As String)
                _FamilyCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property RMCode() As String
            Get
                Return Byte2String(_RMCode)
            End Get
            Set(ByVal value As String)
                _RMCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property MACode() As String
            Get
                Return Byte2String(_MACode)
            End Get
            Set(ByVal value As String)
                _MACode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property GroupID() As String
            Get
                Return Byte2String(_GroupID)
            End Get
            Set(ByVal value As String)
                _GroupID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property Datadt() As DateTime
            Get
                ' The DateTime itself is never stored; each read rebuilds it from the stored value
                ' through SecondsFrom1980ToDt.
                Return SecondsFrom1980ToDt(_Datadt)
            End Get
            Set(ByVal value As DateTime)
                ' The setter keeps only the result of SecondsFrom1980, so any part of the DateTime
                ' that this conversion drops is lost on the round trip.
                _Datadt = SecondsFrom1980(value)
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Fields are laid out in declaration order with 2-byte packing. That gives 450 bytes of text
    ''' (10+10+50+100+25+255) followed by ContactNo, for 458 bytes in all. The text widths differ
    ''' from stClientEamilPhoneData, so the two layouts are not interchangeable.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)> _
    Structure stClientEamilPhoneDataOLD
        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                ' The value is cut or padded to 10 characters, matching the 10-byte SizeConst of
                ' _BranchCode so the array length and the declared layout agree.
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property Code() As String
            Get
                Return Byte2String(_Code)
            End Get
            Set(ByVal value As String)
                _Code = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property
        Public Property Name() As String
            Get
                Return Byte2String(_Name)
            End Get
            Set(ByVal value As String)
                _Name = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property
        Public Property EmailID() As String
            Get
                If Not IsNothing(_EmailID) Then
                    Return Byte2String(_EmailID)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                ' The value is fixed at 100 characters to fill the 100-byte _EmailID slot.
                _EmailID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property
        Public Property ParentID() As String
            Get
                If Not IsNothing(_ParentID) Then
                    Return Byte2String(_ParentID)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                ' The value is fixed at 25 characters; "ABCDEFGHIJKLMNOPQRSTUVWXYZ" loses its
                ' final "Z".
                _ParentID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(26).Remove(25))
            End Set
        End Property
        Public Property Lineage() As String
            Get
                If Not IsNothing(_Lineage) Then
                    Return Byte2String(_Lineage)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                ' The value is fixed at 255 characters. A short value becomes mostly trailing
                ' spaces, and those spaces are part of the stored bytes.
                _Lineage = System.Text.Encoding.ASCII.GetBytes(value.PadRight(256).Remove(255))
            End Set
        End Property

        ''' <summary>
        ''' Byte offsets follow this field order, not the property order above: BranchCode at 0,
        ''' Code at 10, Name at 20, EmailID at 70, ParentID at 170 and Lineage at 195. Reordering
        ''' these lines moves every later field.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchCode As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _Code As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Private _Name As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=100)> Private _EmailID As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=25)> Private _ParentID As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=255)> Private _Lineage As Byte()
        ''' <summary>
        ''' ContactNo sits at offset 450 with no padding because 450 is even. It has no property, so
        ''' callers read and write it directly.
        ''' </summary>
        Public ContactNo As Long
    End Structure


#End Region
    


#Region "ContextMenu"

    ''' <summary>
    ''' The two text slots take 150 and 50 bytes in that order, 200 bytes in total with no numeric
    ''' fields.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Structure stContextMenuData

        Public Property ContextMenuRights() As String
            Get
                Return Byte2String(_ContextMenuRights)
            End Get
            Set(ByVal value As String)
                ' The value is fixed at 150 characters before ASCII encoding; a 200-character
                ' rights string keeps only its first 150.
                _ContextMenuRights = System.Text.Encoding.ASCII.GetBytes(value.PadRight(151).Remove(150))
            End Set
        End Property

        Public Property ReportName() As String
            Get
                Return Byte2String(_ReportName)
            End Get
            Set(ByVal value As String)
                _ReportName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        ''' <summary>
        ''' Rights occupy bytes 0–149 and the report name bytes 150–199, in the order these two
        ''' fields are declared.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=150)> Private _ContextMenuRights As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Private _ReportName As Byte()

    End Structure

#End Region

#Region "Cl Data"
    ''' <summary>
    ''' A 10-byte client code is followed by seven Int64 balances starting at offset 10, 66 bytes in
    ''' all. No property scales the balances, so callers see the raw stored integers.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)> _
     Structure stClData
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                ' The code is fixed at 10 characters, so "C1" is sent as "C1" plus 8 spaces.
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode As Byte()
        Public CashLedBal As Int64
        Public FNOLedBal As Int64
        Public LedgerBal As Int64
        Public MCXLedBal As Int64
        Public NCDEXLedBal As Int64
        Public CurrencyLedBal As Int64
        Public MCXCurrencyLedBal As Int64
    End Structure

#End Region

#Region "Get All Expiry Structure"

    ''' <summary>
    ''' A 6-byte exchange name is followed by ExpiryDt at offset 6, 14 bytes in total.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Public Structure stAllExpiry

        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange)
            End Get
            Set(ByVal value As String)
                ' PadRight(7).Remove(6) fixes the text at 6 characters: "NSE" becomes "NSE" plus 3
                ' spaces.
                _Exchange = System.Text.Encoding.ASCII.GetBytes(value.PadRight(7).Remove(6))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Private _Exchange As Byte()
        ''' <summary>
        ''' ExpiryDt is a raw Int64 with no conversion property, unlike Datadt in
        ''' stClientEamilPhoneData.
        ''' </summary>
        Public ExpiryDt As Int64

    End Structure
#End Region

#Region "Arbitage Data"

    ''' <summary>
    ''' The four text fields take 10+10+3+10 = 33 bytes. Pack:=2 then moves IsBod to offset 34,
    ''' leaving one padding byte at 33; a change to any text width changes whether that padding byte
    ''' exists.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Structure ArbitrageDataRequest

        Public Property LoginID As String
            Get
                ' This guard covers a default instance whose _LoginID is still Nothing.
                If Not IsNothing(_LoginID) Then
                    Return Byte2String(_LoginID)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientCode As String
            Get
                ' This getter also strips NUL characters and surrounding spaces from whatever
                ' Byte2String returns, so "C001" padded to 10 bytes comes back as "C001". LoginID,
                ' Segment and DealerId are returned without this cleanup.
                Return Byte2String(_ClientCode).Replace(vbNullChar, "").Trim()
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property Segment() As String
            Get
                Return Byte2String(_Segment)
            End Get
            Set(ByVal value As String)
                ' Segment is fixed at 3 characters: "FO" becomes "FO " and "NSEFO" becomes "NSE".
                _Segment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property

        Public Property DealerId() As String
            Get
                Return Byte2String(_DealerId)
            End Get
            Set(ByVal value As String)
                _DealerId = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _LoginID As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Private _Segment As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _DealerId As Byte()
        ''' <summary>
        ''' IsBod and withexch are plain 2-byte integers at offsets 34 and 36. Seg follows at 38,
        ''' and its Custom.ExchSegment type decides how many bytes remain.
        ''' </summary>
        Public IsBod As Int16
        Public withexch As Int16
        Public Seg As Custom.ExchSegment

    End Structure

#End Region

#Region "JM Risk Report Structures"


    ''' <summary>
    ''' Two 10-byte text fields make a 20-byte request with no numeric part.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Structure JMRiskReportRequest

        Public Property LoginID As String
            Get
                If Not IsNothing(_LoginID) Then
                    Return Byte2String(_LoginID)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientCode As String
            Get
                ' NUL characters and spaces are removed after Byte2String, so a padded code
                ' compares equal to its unpadded text.
                Return Byte2String(_ClientCode).Replace(vbNullChar, "").Trim()
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _LoginID As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode As Byte()


    End Structure

    ''' <summary>
    ''' The properties are declared in a different order from the backing fields, but only the field
    ''' order counts for layout. LoginID is at 0, ClientCode at 10, ProCat at 20, RMSCategory at 30,
    ''' Branch at 50, RMName at 70, ClientName at 90, ClientRemarks at 140, ISIN at 240 and
    ''' ScripName at 260. The 41 Int64 columns start at 290, for 618 bytes in all.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Structure stJMRiskReportData

        Public Property LoginID As String
            Get
                ' Only LoginID guards against a Nothing array. Every other text getter in this
                ' structure passes its array straight to Byte2String and then trims the result.
                If Not IsNothing(_LoginID) Then
                    Return Byte2String(_LoginID)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ScripName As String
            Get
                Return Byte2String(_ScripName).Replace(vbNullChar, "").Trim()
            End Get
            Set(ByVal value As String)
                ' ScripName is fixed at 30 characters, and its getter trims the padding off again.
                _ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        Public Property ISIN As String
            Get
                Return Byte2String(_ISIN).Replace(vbNullChar, "").Trim()
            End Get
            Set(ByVal value As String)
                ' ISIN is fixed at 20 characters.
                _ISIN = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property ClientCode As String
            Get
                Return Byte2String(_ClientCode).Replace(vbNullChar, "").Trim()
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ProCat As String
            Get
                Return Byte2String(_ProCat).Replace(vbNullChar, "").Trim()
            End Get
            Set(ByVal value As String)
                _ProCat = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property RMSCategory As String
            Get
                Return Byte2String(_RMSCategory).Replace(vbNullChar, "").Trim()
            End Get
            Set(ByVal value As String)
                _RMSCategory = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property Branch As String
            Get
                Return Byte2String(_Branch).Replace(vbNullChar, "").Trim()
            End Get
            Set(ByVal value As String)
                _Branch = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property RMName As String
            Get
                Return Byte2String(_RMName).Replace(vbNullChar, "").Trim()
            End Get
            Set(ByVal value As String)
                _RMName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        Public Property ClientName As String
            Get
                Return Byte2String(_ClientName).Replace(vbNullChar, "").Trim()
            End Get
            Set(ByVal value As String)
                ' ClientName is fixed at 50 characters; a longer name is cut to its first 50.
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property ClientRemarks As String
            Get
                Return Byte2String(_ClientRemarks).Replace(vbNullChar, "").Trim()
            End Get
            Set(ByVal value As String)
                ' ClientRemarks is fixed at 100 characters to match the 100-byte _ClientRemarks
                ' slot.
                _ClientRemarks = System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100))
            End Set
        End Property

        ''' <summary>
        ''' Offsets are set by this line order. Moving a field, for example _ISIN ahead of
        ''' _ClientRemarks, shifts every slot after it.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _LoginID As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ProCat As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _RMSCategory As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _Branch As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _RMName As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=100)> Private _ClientRemarks As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _ISIN As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Private _ScripName As Byte()
        ''' <summary>
        ''' The numeric columns begin at offset 290. They are carried as raw Int64 values, and no
        ''' property in this structure scales them, including the Perc and CR fields.
        ''' </summary>
        Public GROSSNewPerc As Int64
        Public VarNewPerc As Int64
        Public MTMPerc As Int64
        Public SPANErosion As Int64
        Public BookedPL As Int64
        Public NETPREMIUM As Int64
        Public NOV As Int64
        Public TDayShortSell As Int64
        Public NetBuySell As Int64
        Public INTRADAY As Int64
        Public SPAN As Int64
        Public Exposure As Int64
        Public Ledger As Int64
        Public MTFLEDGER As Int64
        Public PAYIN As Int64
        Public GROSS As Int64
        Public NETVAR As Int64
        Public NETJM As Int64
        Public GROSS_Available As Int64
        Public VAR_Available As Int64
        Public JM_Available As Int64
        Public JMA As Int64
        Public GROUP1 As Int64
        Public OTHERS As Int64
        Public GROSSPerc As Int64
        Public VARPerc As Int64
        Public JMPerc As Int64
        Public Unclearedchques As Int64
        Public MTMLosses As Int64
        Public SpanShortfall As Int64
        Public Color As Int64
        Public NoofClients As Int64
        Public Qty_Lacs As Int64
        Public Stockval_CR As Int64
        Public ScripConcent_Mem As Int64
        Public ConcentClient_Top5CR As Int64
        Public Scripconcent_Top5 As Int64
        Public ConcentClient_Top5 As Int64
        Public ClientInBranch As Int64
        Public OSDebit_1Lac As Int64
        Public Value As Int64

    End Structure


#End Region

#Region "Client Position Data Request Structures"

    ''' <summary>
    ''' The text fields take 10+10+3+20 = 43 bytes, so Pack:=2 inserts one padding byte and IsBod
    ''' starts at offset 44.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Structure ClientPositionDataRequest

        Public Property LoginID As String
            Get
                If Not IsNothing(_LoginID) Then
                    Return Byte2String(_LoginID)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                _LoginID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientCode As String
            Get
                Return Byte2String(_ClientCode).Replace(vbNullChar, "").Trim()
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property Segment() As String
            Get
                Return Byte2String(_Segment)
            End Get
            Set(ByVal value As String)
                ' The value is fixed at 3 characters, as in ArbitrageDataRequest.
                _Segment = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property

        Public Property Filter() As String
            Get
                Return Byte2String(_Filter)
            End Get
            Set(ByVal value As String)
                ' Filter is fixed at 20 characters; any longer filter text is cut.
                _Filter = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _LoginID As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Private _Segment As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _Filter As Byte()

        Public IsBod As Int16
        Public withexch As Int16
        ''' <summary>
        ''' Seg follows IsBod and withexch; its type's size decides the total length of the request.
        ''' </summary>
        Public Seg As Custom.ExchSegment

    End Structure

#End Region

#Region "Client Position Data"

#Region "Position"

    ''' <summary>
    ''' Fourteen byte arrays total 192 bytes, so Expiry starts at offset 192. After the Int64,
    ''' Integer and scaled fields, _BookedM2m ends the record at offset 416, giving 424 bytes in
    ''' all. Monetary properties convert between the Single a caller sees and the scaled Int64
    ''' actually stored.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Structure stClientPositionData
        ''' <summary>
        ''' This field is declared first, so it occupies bytes 0–9. Because it is public, callers
        ''' can assign it directly without the setter, and then they must keep the array exactly 10
        ''' bytes long.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Public _BranchCode As Byte()

        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(ByVal value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property DealerID() As String
            Get
                Return Byte2String(_DealerID)
            End Get
            Set(ByVal value As String)
                _DealerID = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property Category() As String
            Get
                Return Byte2String(_Category)
            End Get
            Set(ByVal value As String)
                ' Category is fixed at 4 characters.
                _Category = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange)
            End Get
            Set(ByVal value As String)
                ' Exchange is fixed at 3 characters, but its field sits after _SymbolSeries, at
                ' offset 109.
                _Exchange = System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3))
            End Set
        End Property

        Public Property BSEScripCode() As String
            Get
                Return Byte2String(_BSEScripCode)
            End Get
            Set(ByVal value As String)
                _BSEScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property NSEScripCode() As String
            Get
                Return Byte2String(_NSEScripCode)
            End Get
            Set(ByVal value As String)
                ' NSEScripCode is fixed at 15 characters, five more than BSEScripCode.
                _NSEScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property AZCat() As String
            Get
                Return Byte2String(_AZCat)
            End Get
            Set(ByVal value As String)
                ' AZCat is a single character; an empty string becomes one space and "AB" becomes
                ' "A".
                _AZCat = System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1))
            End Set
        End Property

        Public Property Series() As String
            Get
                Return Byte2String(_Series)
            End Get
            Set(ByVal value As String)
                _Series = System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4))
            End Set
        End Property

        Public Property SymbolSeries() As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(ByVal value As String)
                _SymbolSeries = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property Exchange1() As String
            Get
                Return Byte2String(_Exchange1)
            End Get
            Set(ByVal value As String)
                _Exchange1 = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(ByVal value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        Public Property BODValue() As Single
            Get
                ' Dividing by 10000 gives a Double, which Option Strict Off narrows to Single on
                ' return. A stored 1255000 reads back as 125.5.
                Return _BODValue / 10000
            End Get
            Set(ByVal value As Single)
                ' value * 10000 is a Single, and assigning it to the Int64 field rounds to the
                ' nearest whole number with ties to even. So 125.5 stores as 1255000, and digits
                ' past the fourth decimal place are lost.
                _BODValue = CSng(value * 10000)
            End Set
        End Property

        Public Property BuyValue() As Single
            Get
                Return _BuyValue / 10000
            End Get
            Set(ByVal value As Single)
                _BuyValue = CSng(value * 10000)
            End Set
        End Property

        Public Property SellValue() As Single
            Get
                Return _SellValue / 10000
            End Get
            Set(ByVal value As Single)
                _SellValue = CSng(value * 10000)
            End Set
        End Property

        Public Property NetValue() As Single
            Get
                Return _NetValue / 10000
            End Get
            Set(ByVal value As Single)
                _NetValue = CSng(value * 10000)
            End Set
        End Property

        Public Property StrikePrice() As Single
            Get
                Return _StrikePrice / 10000
            End Get
            Set(ByVal value As Single)
                ' Unlike the other setters, this one converts explicitly with CLng, which rounds
                ' the same way. 72.5 stores as 725000.
                _StrikePrice = CLng(value * 10000)
            End Set
        End Property


        Public Property Rate() As Single
            Get
                Return _Rate / 10000
            End Get
            Set(ByVal value As Single)
                _Rate = CSng(value * 10000)
            End Set
        End Property

        Public Property BuyAvgRate() As Single
            Get
                Return _BuyAvgRate / 10000
            End Get
            Set(ByVal value As Single)
                _BuyAvgRate = CSng(value * 10000)
            End Set
        End Property

        Public Property SellAvgRate() As Single
            Get
                Return _SellAvgRate / 10000
            End Get
            Set(ByVal value As Single)
                _SellAvgRate = CSng(value * 10000)
            End Set
        End Property

        Public Property LastRate() As Single
            Get
                Return _LastRate / 10000
            End Get
            Set(ByVal value As Single)
                _LastRate = CSng(value * 10000)
            End Set
        End Property

        Public Property SPANMgn() As Single
            Get
                ' Margin and P&L style fields use a scale of 100 rather than 10000, so only two
                ' decimal places survive. A stored 150075 reads back as 1500.75.
                Return _SPANMgn / 100
            End Get
            Set(ByVal value As Single)
                ' 1500.75 * 100 becomes 150075 in the Int64 field; 1500.756 would round to 150076.
                _SPANMgn = CSng(value * 100)
            End Set
        End Property

        Public Property ExposureMgn() As Single
            Get
                Return _ExposureMgn / 100
            End Get
            Set(ByVal value As Single)
                _ExposureMgn = CSng(value * 100)
            End Set
        End Property
        Public Property LiqValue() As Single
            Get
                ' LiqValue uses the same two-decimal scaling: 99.5 stores as 9950.
                Return _LiqValue / 100
            End Get
            Set(ByVal value As Single)
                _LiqValue = CSng(value * 100)
            End Set
        End Property

        Public Property AHCValue() As Single
            Get
                Return _AHCValue / 100
            End Get
            Set(ByVal value As Single)
                _AHCValue = CSng(value * 100)
            End Set
        End Property

        Public Property HairCut() As Single
            Get
                Return _HairCut / 100
            End Get
            Set(ByVal value As Single)
                _HairCut = CSng(value * 100)
            End Set
        End Property

        Public Property Booked() As Single
            Get
                Return _Booked / 100
            End Get
            Set(ByVal value As Single)
                _Booked = CSng(value * 100)
            End Set
        End Property
        Public Property MTM() As Single
            Get
                Return _MTM / 100
            End Get
            Set(ByVal value As Single)
                _MTM = CSng(value * 100)
            End Set
        End Property
        Public Property BookedM2m() As Double
            Get
                ' The property type is Double, but the quotient passes through CSng, so reads keep
                ' only Single precision, about seven significant digits. A stored 1234567891 reads
                ' back near 12345679, not 12345678.91.
                Return CSng(_BookedM2m / 100)
            End Get
            Set(ByVal value As Double)
                ' The multiply is done in Double before CLng rounds it, so 1234.567 becomes
                ' 123457.
                _BookedM2m = CLng(value * 100)
            End Set
        End Property
        Public Property PND() As Single
            Get
                Return _PND / 100
            End Get
            Set(ByVal value As Single)
                _PND = CSng(value * 100)
            End Set
        End Property
        Public Property GND() As Single
            Get
                Return _GND / 100
            End Get
            Set(ByVal value As Single)
                _GND = CSng(value * 100)
            End Set
        End Property

        Public Property SMS() As String
            Get
                Return Byte2String(_SMS)
            End Get
            Set(ByVal value As String)
                ' SMS is fixed at 5 characters.
                _SMS = System.Text.Encoding.ASCII.GetBytes(value.PadRight(6).Remove(5))
            End Set
        End Property

        Public Property Status() As String
            Get
                Return Byte2String(_Status)
            End Get
            Set(ByVal value As String)
                ' Status is fixed at 5 characters, like SMS.
                _Status = System.Text.Encoding.ASCII.GetBytes(value.PadRight(6).Remove(5))
            End Set
        End Property

        ''' <summary>
        ''' These arrays follow _BranchCode in this exact order: ClientCode at 10, DealerID at 20,
        ''' Category at 30, BSEScripCode at 34, NSEScripCode at 44, SymbolSeries at 59, Exchange at
        ''' 109, AZCat at 112, Series at 113, Exchange1 at 117, ClientName at 132, SMS at 182 and
        ''' Status at 187.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _ClientCode As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _DealerID As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
        Private _Category As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _BSEScripCode As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=15)>
        Private _NSEScripCode As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
        Private _SymbolSeries As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)>
        Private _Exchange As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
        Private _AZCat As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
        Private _Series As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=15)>
        Private _Exchange1 As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
        Private _ClientName As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
        Private _SMS As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
        Private _Status As Byte()

        ''' <summary>
        ''' Expiry, BOD and the quantity fields are raw Int64 values at offsets 192 to 224, with no
        ''' scaling property.
        ''' </summary>
        Public Expiry As Int64
        Public BOD As Int64
        Public BuyQty As Int64
        Public SellQty As Int64
        Public NetQty As Int64
        ''' <summary>
        ''' TokenNo is a 4-byte Integer at offset 232. Because packing is 2, MktLot follows at 236
        ''' with no padding.
        ''' </summary>
        Public TokenNo As Integer
        Public MktLot As Int64

        ''' <summary>
        ''' Scaled storage behind the Single properties starts here. StrikePrice through LastRate
        ''' hold the amount ×10000, and SPANMgn through GND hold ×100. The eighteen fields run from
        ''' offset 244 to 387.
        ''' </summary>
        Private _StrikePrice As Int64
        Private _Rate As Int64
        Private _BODValue As Int64
        Private _BuyValue As Int64
        Private _SellValue As Int64
        Private _BuyAvgRate As Int64
        Private _SellAvgRate As Int64
        Private _NetValue As Int64
        Private _LastRate As Int64
        Private _SPANMgn As Int64
        Private _ExposureMgn As Int64
        Private _LiqValue As Int64
        Private _AHCValue As Int64
        Private _HairCut As Int64
        Private _Booked As Int64
        Private _MTM As Int64
        Private _PND As Int64
        Private _GND As Int64
        ''' <summary>
        ''' DayNetQty is a 4-byte Integer at 388. The three raw Int64 fields after it start at 392
        ''' and have no conversion properties.
        ''' </summary>
        Public DayNetQty As Integer
        Public CoverDebtAmtPerc As Int64
        Public NetAvailableBalance As Int64
        Public OthScripsVal As Int64

        ''' <summary>
        ''' _BookedM2m is declared last, at offset 416, even though its property appears among the
        ''' other P&amp;L properties. It holds the value ×100.
        ''' </summary>
        Private _BookedM2m As Int64
    End Structure

#End Region
#End Region

#Region "Client Position Data Request Structures"

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2)>
    Partial Structure ClientPosnRequest
        ''' <summary>
        ''' Each text field in this part is a fixed ByValArray. ClientCode, MktIncDec, Lineage,
        ''' ScripName and Exch are 30 bytes, Series is 12 and the others are 10. Only Exch has a
        ''' property in this part.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _DealerID As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _LoginID As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
        Private _ClientCode As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
        Private _MktIncDec As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _BranchCode As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)>
        Private _Series As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
        Private _Segment As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
        Private _Lineage As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
        Private _ScripName As Byte()
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
        Private _Exch As Byte()
        ''' <summary>
        ''' Expiry is a raw Int64. iFromDate and iToDate are 4-byte integers with no conversion
        ''' applied here.
        ''' </summary>
        Public Expiry As Int64
        Public iFromDate As Integer
        Public iToDate As Integer
        ''' <summary>
        ''' StrikePrice here is a plain Single, unlike the ×10000 Int64 in stClientPositionData.
        ''' Callers must not scale it for this request.
        ''' </summary>
        Public StrikePrice As Single
        ''' <summary>
        ''' A Boolean field marshals as a 4-byte value by default, not as a single byte.
        ''' </summary>
        Public bSearchByDate As Boolean
        Public DataWithZero As Integer

        Public Filter As Integer

        Public Eth As Integer
        Public Filter1 As Integer
        Public Filter2 As Integer

        Public percent As Integer
        Public DP As Integer

        ''' <summary>
        ''' _IntraDay is public despite its underscore and is a 2-byte integer like IsBod.
        ''' </summary>
        Public _IntraDay As Int16
        Public IsBod As Int16
        Public Seg As Custom.ExchSegment

        Public Amt As Int64
        Public ReportCode As Integer

        Public Property Exch() As String
            Get
                Return Byte2String(_Exch)
            End Get
            Set(ByVal value As String)
                ' Exch is fixed at 30 characters to fill the 30-byte _Exch slot; "NSE" is sent
                ' with 27 trailing spaces.
                _Exch = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property
    End Structure


#End Region

End Module
