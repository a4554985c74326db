Imports System.Runtime.InteropServices

''' <summary>
''' This module holds only fixed record layouts. Every text setter below pads or cuts its value to
''' the field's exact byte width and encodes it as ASCII, so characters outside ASCII go out as '?'
''' and a Nothing value throws before anything is stored.
''' </summary>
Public Module mdlStructMCX
 
#Region "MCX Modules"

#Region "Client Position"

#Region "BOF Clients Commodity Positions CDR 6202"
    ''' <summary>
    ''' One commodity position row as it travels between server and client. Field order, field types
    ''' and SizeConst widths fix the byte layout, so reordering, retyping or resizing any field
    ''' breaks every reader of this record. Properties add no bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2, CharSet:=CharSet.Ansi)> _
    Structure stMCXClPosnData
        ''' <summary>
        ''' The fourteen byte arrays lie back to back with no gaps and total 201 bytes. Pack:=2 then
        ''' puts one filler byte before TokenNo, so TokenNo starts at offset 202, and the row comes
        ''' to 462 bytes: 202, plus 4 for TokenNo, plus 32 Int64 fields of 8.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        ''' <summary>
        ''' ClientCode takes bytes 10 to 19, directly after BranchID at 0 to 9. The field is
        ''' private, so the ClientCode property is the only way outside code can set it, and that
        ''' setter keeps the array at 10 bytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        ''' <summary>
        ''' NSEScripCode takes bytes 20 to 29. Like every text field here, its width counts toward
        ''' the 201-byte text block, so widening it moves TokenNo and all 32 Int64 fields after it.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _NSEScripCode() As Byte
        ''' <summary>
        ''' ScripName is 20 bytes in this record, but only 15 in the SPAN and position-limit rows.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ScripName() As Byte
        ''' <summary>
        ''' SymbolSeries takes bytes 50 to 99. It and ClientName are the two widest text fields in
        ''' this record, 50 bytes each.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries() As Byte
        ''' <summary>
        ''' Exchange takes bytes 100 to 104. Its 5 bytes match the currency, SRE detail and
        ''' arbitrage rows. They differ from the 10 bytes in the intraday row and the 6-byte Exch in
        ''' the position-limit row.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Private _Exchange() As Byte
        ''' <summary>
        ''' OptType takes 3 bytes at 105 to 107. Byte arrays need no alignment, so these odd widths
        ''' pack back to back without fillers inside the text block.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Private _OptType() As Byte
        ''' <summary>
        ''' Category takes bytes 108 to 111. Every record in this module that carries Category uses
        ''' the same 4-byte width.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Private _Category() As Byte
        ''' <summary>
        ''' PriceUnit takes bytes 112 to 121, QtyUnit 122 to 128 and DelvUnit 129 to 135.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _PriceUnit() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Private _QtyUnit() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Private _DelvUnit() As Byte
        ''' <summary>
        ''' ClientName takes bytes 136 to 185. Its property is the only getter in this record that
        ''' trims.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        ''' <summary>
        ''' Series takes bytes 186 to 190. Its property is declared first among the properties, but
        ''' the layout follows field order only, so the byte offset comes from this line and not
        ''' from where the property sits.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Private _Series() As Byte
        ''' <summary>
        ''' GroupCode takes bytes 191 to 200 and ends the text block at an odd 201. That odd end is
        ''' the source of the single filler byte before TokenNo.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _GroupCode() As Byte
        ''' <summary>
        ''' Dim fields in a Structure are Public in VB, so these raw values can be read and written
        ''' from outside just like the fields declared Public. With Pack:=2 no field aligns past a
        ''' 2-byte boundary, so the Int64 after this Int32 follows directly at offset 206.
        ''' </summary>
        Dim TokenNo As Int32
        ''' <summary>
        ''' BOD starts at offset 206 and holds a raw Int64 with no scaling property. The same holds
        ''' for offline, BuyQty, SellQty, Expiry, MktLot and Multiplier through offset 261, so
        ''' callers read and write them as they arrive.
        ''' </summary>
        Dim BOD As Int64
        ''' <summary>
        ''' offline sits at offset 214 and has no property. It is still 8 bytes of the layout and
        ''' cannot be dropped without shifting every field after it.
        ''' </summary>
        Dim offline As Int64
        Dim BuyQty As Int64
        Dim SellQty As Int64
        Dim Expiry As Int64
        Dim MktLot As Int64
        Dim Multiplier As Int64
        ''' <summary>
        ''' The private scaled fields start here at offset 262. Each is reached only through its
        ''' property, which divides by 100 or 10000 on read and multiplies on write.
        ''' </summary>
        Private _StrikePrice As Int64
        Private _BuyValue As Int64
        Private _SellValue As Int64
        ''' <summary>
        ''' LiqValue sits at offset 286 and uses the 10000 scale, while its neighbours BuyValue,
        ''' SellValue and StrikePrice use 100.
        ''' </summary>
        Private _LiqValue As Int64
        ''' <summary>
        ''' Rate, BuyAvgRate, SellAvgRate and LastRate sit one after another at offsets 294, 302,
        ''' 310 and 318. All four use the 10000 scale.
        ''' </summary>
        Private _Rate As Int64
        Private _BuyAvgRate As Int64
        Private _SellAvgRate As Int64
        Private _LastRate As Int64
        ''' <summary>
        ''' SPANMgn at 326 and ExpMgn at 334 are two of the five terms that TotalMgn sums. The other
        ''' three are the public _ADDMGN, _TenderMGN and _SpecialMGN further down.
        ''' </summary>
        Private _SPANMgn As Int64
        Private _ExpMgn As Int64
        Private _SpotPrice As Int64
        Private _BODValue As Int64
        Private _NetValue As Int64
        ''' <summary>
        ''' The two numerator and denominator pairs sit at offsets 366 to 397. A raw denominator of
        ''' 0 reads as 0, and a Single ratio formed from it becomes Infinity or NaN rather than
        ''' throwing.
        ''' </summary>
        Private _Price_Numerator As Int64
        Private _Price_Denominator As Int64
        Private _General_Numerator As Int64
        Private _General_Denominator As Int64
        Private _Booked As Int64
        Private _M2M As Int64
        ''' <summary>
        ''' Shortage at offset 414 is the last private scaled field. It is not one of the terms
        ''' TotalMgn adds.
        ''' </summary>
        Private _Shortage As Int64
        ''' <summary>
        ''' These three fields are public and are also wrapped by scaled properties below. Writing a
        ''' field directly stores raw hundredths, so assigning 2500 here reads back as 25 through
        ''' TenderMGN.
        ''' </summary>
        Public _TenderMGN As Int64
        Public _ADDMGN As Int64
        Public _SpecialMGN As Int64
        ''' <summary>
        ''' DaysLeft at 446 and PrevMTM at 454 are raw public Int64 values, and PrevMTM ends the row
        ''' at 462. Any field added after it grows each row, and the 100-row packet grows by 100
        ''' times that amount.
        ''' </summary>
        Public DaysLeft As Int64
        Public PrevMTM As Int64

        ''' <summary>
        ''' The getter hands the 5 raw bytes to Byte2String without trimming, so any space padding
        ''' the setter added comes back unless Byte2String removes it.
        ''' </summary>
        Public Property Series() As String
            Get
                Return Byte2String(_Series)
            End Get
            Set(value As String)
                ' Padding to one more than the field width keeps Remove's start index inside the
                ' string, and Remove then cuts the text to exactly 5 characters. The array
                ' therefore always matches SizeConst: "AB" becomes "AB" plus three spaces, and
                ' "ABCDEFG" becomes "ABCDE".
                _Series = System.Text.Encoding.ASCII.GetBytes((value.PadRight(6).Remove(5)))
            End Set
        End Property
        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(value As String)
                ' The same pad-then-cut rule applies at width 10. "BR1" is sent as "BR1" plus
                ' seven spaces, and an 11-character code loses its last character without any
                ' error.
                _BranchID = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(value As String)
                ' ClientCode is 10 characters wide, so "C001" goes out as "C001" plus six spaces.
                _ClientCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property NSEScripCode() As String
            Get
                Return Byte2String(_NSEScripCode)
            End Get
            Set(value As String)
                _NSEScripCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(value As String)
                ' ScripName is 20 characters wide here. A name of 16 to 20 characters fits in this
                ' record but is cut to 15 in the SPAN and position-limit rows.
                _ScripName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(21).Remove(20)))
            End Set
        End Property
        Public Property SymbolSeries() As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(value As String)
                ' SymbolSeries is cut or padded to exactly 50 characters.
                _SymbolSeries = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property
        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange)
            End Get
            Set(value As String)
                ' Exchange is cut or padded to 5 characters. A 6-character value that fits the
                ' position-limit Exch field loses its last character here.
                _Exchange = System.Text.Encoding.ASCII.GetBytes((value.PadRight(6).Remove(5)))
            End Set
        End Property
        Public Property OptType() As String
            Get
                Return Byte2String(_OptType)
            End Get
            Set(value As String)
                ' OptType is padded to 3 characters, so a 2-character value gets one trailing
                ' space.
                _OptType = System.Text.Encoding.ASCII.GetBytes((value.PadRight(4).Remove(3)))
            End Set
        End Property
        Public Property Category() As String
            Get
                Return Byte2String(_Category)
            End Get
            Set(value As String)
                ' Category is padded or cut to 4 characters, for example "AB" becomes "AB" plus
                ' two spaces.
                _Category = System.Text.Encoding.ASCII.GetBytes((value.PadRight(5).Remove(4)))
            End Set
        End Property
        Public Property ClientName() As String
            Get
                ' In this record only ClientName trims on read, so the name comes back without the
                ' trailing spaces the setter pads in.
                Return Byte2String(_ClientName).Trim
            End Get
            Set(value As String)
                ' ClientName is padded to 50 characters on write, and the getter above trims them
                ' off again.
                _ClientName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property
        ''' <summary>
        ''' The four rate properties and LiqValue use a scale of 10000, while every other money
        ''' field in this record uses 100. Reading one with the other's scale is off by a factor of
        ''' 100.
        ''' </summary>
        Public Property Rate() As Double
            Get
                ' Rate is carried in ten-thousandths, so a raw 1234500 reads as 123.45. The
                ' quotient passes through Single before it widens back to Double, so only about
                ' seven significant digits survive even though the property is Double.
                Return CSng(_Rate / 10000)
            End Get
            Set(value As Double)
                ' The product is rounded into Int64 to the nearest unit, with halves going to
                ' even. A value above about 9.2E14 no longer fits in Int64 after scaling and
                ' throws OverflowException.
                _Rate = value * 10000
            End Set
        End Property
        Public Property BuyAvgRate() As Double
            Get
                ' The same ten-thousandths scale as Rate applies, so a raw 987650 reads as 98.765.
                Return CSng(_BuyAvgRate / 10000)
            End Get
            Set(value As Double)
                ' The Double product is rounded into Int64, so 12.34567 becomes 123456.7 and is
                ' stored as 123457, losing the last digit.
                _BuyAvgRate = value * 10000
            End Set
        End Property
        Public Property SellAvgRate() As Double
            Get
                Return CSng(_SellAvgRate / 10000)
            End Get
            Set(value As Double)
                _SellAvgRate = value * 10000
            End Set
        End Property
        Public Property LastRate() As Double
            Get
                ' LastRate also reads through Single, so a raw value with more than about seven
                ' significant digits comes back rounded.
                Return CSng(_LastRate / 10000)
            End Get
            Set(value As Double)
                _LastRate = value * 10000
            End Set
        End Property
        Public Property SPANMgn() As Single
            Get
                ' This field is in hundredths, so a raw 1234567 reads as 12345.67. The result is
                ' returned as Single, which holds only about seven digits exactly, so a raw
                ' 123456789 shows as 1234567.875 rather than 1234567.89.
                Return (_SPANMgn / 100)
            End Get
            Set(value As Single)
                ' The Single times 100 is rounded into Int64 with halves to even, so 0.125 becomes
                ' 12.5 and is stored as 12.
                _SPANMgn = value * 100
            End Set
        End Property
        Public Property StrikePrice() As Single
            Get
                ' StrikePrice uses hundredths, so a raw 250000 reads as 2500.
                Return (_StrikePrice / 100)
            End Get
            Set(value As Single)
                ' A strike of 2500.5 is stored as 250050. A Single this large carries only a few
                ' fractional digits, so finer fractions may already be lost before scaling.
                _StrikePrice = value * 100
            End Set
        End Property
        Public Property SpotPrice() As Single
            Get
                Return (_SpotPrice / 100)
            End Get
            Set(value As Single)
                _SpotPrice = value * 100
            End Set
        End Property
        Public Property BODValue() As Single
            Get
                Return (_BODValue / 100)
            End Get
            Set(value As Single)
                _BODValue = value * 100
            End Set
        End Property
        Public Property BuyValue() As Single
            Get
                Return (_BuyValue / 100)
            End Get
            Set(value As Single)
                ' BuyValue, SellValue and NetValue all use hundredths and are stored on their own.
                ' No member here computes NetValue from the other two.
                _BuyValue = value * 100
            End Set
        End Property
        Public Property SellValue() As Single
            Get
                Return (_SellValue / 100)
            End Get
            Set(value As Single)
                _SellValue = value * 100
            End Set
        End Property
        Public Property NetValue() As Single
            Get
                Return (_NetValue / 100)
            End Get
            Set(value As Single)
                _NetValue = value * 100
            End Set
        End Property
        ''' <summary>
        ''' Each numerator and denominator is scaled by 100 on its own, so their ratio does not
        ''' depend on the scale. Raw 100 and 200 read as 1 and 2.
        ''' </summary>
        Public Property Price_Numerator() As Single
            Get
                Return (_Price_Numerator / 100)
            End Get
            Set(value As Single)
                ' Each part is scaled on its own, so setting a numerator of 0.5 stores 50 whatever
                ' the denominator holds.
                _Price_Numerator = value * 100
            End Set
        End Property
        Public Property Price_Denominator() As Single
            Get
                Return (_Price_Denominator / 100)
            End Get
            Set(value As Single)
                _Price_Denominator = value * 100
            End Set
        End Property
        Public Property General_Numerator() As Single
            Get
                Return (_General_Numerator / 100)
            End Get
            Set(value As Single)
                _General_Numerator = value * 100
            End Set
        End Property
        Public Property General_Denominator() As Single
            Get
                Return (_General_Denominator / 100)
            End Get
            Set(value As Single)
                _General_Denominator = value * 100
            End Set
        End Property
        Public Property PriceUnit() As String
            Get
                Return Byte2String(_PriceUnit)
            End Get
            Set(value As String)
                ' PriceUnit is cut or padded to 10 characters.
                _PriceUnit = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property Qtyunit() As String
            Get
                Return Byte2String(_QtyUnit)
            End Get
            Set(value As String)
                ' Qtyunit writes the 7-byte _QtyUnit field. A unit name longer than 7 characters
                ' is cut without error.
                _QtyUnit = System.Text.Encoding.ASCII.GetBytes((value.PadRight(8).Remove(7)))
            End Set
        End Property
        Public Property DelvUnit() As String
            Get
                Return Byte2String(_DelvUnit)
            End Get
            Set(value As String)
                ' DelvUnit is padded or cut to 7 characters, the same width as QtyUnit.
                _DelvUnit = System.Text.Encoding.ASCII.GetBytes((value.PadRight(8).Remove(7)))
            End Set
        End Property
        Public Property ExpMgn() As Single
            Get
                Return (_ExpMgn / 100)
            End Get
            Set(value As Single)
                _ExpMgn = value * 100
            End Set
        End Property
        Public Property ADDMGN() As Single
            Get
                Return (_ADDMGN / 100)
            End Get
            Set(value As Single)
                ' This setter writes the public _ADDMGN field, so a value set here and a raw write
                ' to _ADDMGN replace each other. Setting ADDMGN to 25 leaves _ADDMGN at 2500.
                _ADDMGN = value * 100
            End Set
        End Property
        Public Property TenderMGN() As Single
            Get
                Return (_TenderMGN / 100)
            End Get
            Set(value As Single)
                ' TenderMGN stores hundredths in the public _TenderMGN, which TotalMgn then sums
                ' without rescaling.
                _TenderMGN = value * 100
            End Set
        End Property
        Public Property SpecialMGN() As Single
            Get
                Return (_SpecialMGN / 100)
            End Get
            Set(value As Single)
                ' SpecialMGN is the fifth term TotalMgn adds, and it is scaled by 100 like the
                ' other four.
                _SpecialMGN = value * 100
            End Set
        End Property
        Public Property Booked() As Single
            Get
                Return (_Booked / 100)
            End Get
            Set(value As Single)
                ' Booked and M2M use hundredths, so a loss of -12.5 is stored as -1250 with its
                ' sign kept.
                _Booked = value * 100
            End Set
        End Property
        Public Property M2M() As Single
            Get
                Return (_M2M / 100)
            End Get
            Set(value As Single)
                _M2M = value * 100
            End Set
        End Property
        ''' <summary>
        ''' LiqValue is declared Double but, like the rates, passes through Single on read.
        ''' </summary>
        Public Property LiqValue() As Double
            Get
                ' LiqValue uses ten-thousandths, so a raw 50000 reads as 5. The arbitrage row
                ' reads the same raw value as 500.
                Return CSng(_LiqValue / 10000)
            End Get
            Set(value As Double)
                ' The Double is multiplied by 10000 and rounded into Int64, so 1.23456 becomes
                ' 12346 after rounding 12345.6.
                _LiqValue = value * 10000
            End Set
        End Property
        Public Property Shortage() As Single
            Get
                Return (_Shortage / 100)
            End Get
            Set(value As Single)
                ' Shortage is a plain hundredths field, so a raw 7525 reads as 75.25.
                _Shortage = value * 100
            End Set
        End Property
        ''' <summary>
        ''' TotalMgn has no setter and stores nothing. To change it, change SPANMgn, ExpMgn, ADDMGN,
        ''' TenderMGN or SpecialMGN, or their raw fields.
        ''' </summary>
        Public ReadOnly Property TotalMgn() As Single
            Get
                ' The getter sums the raw hundredths before a single division, so no rounding is
                ' added per term. For example, raw 150000 + 50000 + 25000 + 0 + 0 gives 225000,
                ' which reads as 2250. The total is computed on every read and takes no space in
                ' the record.
                Return ((_SPANMgn + _ExpMgn + _ADDMGN + _TenderMGN + _SpecialMGN) / 100)
            End Get

        End Property
        Public Property GroupCode() As String
            Get
                Return Byte2String(_GroupCode)
            End Get
            Set(value As String)
                ' GroupCode is the last text field in the layout and is padded or cut to 10
                ' characters.
                _GroupCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' One packet of position rows plus client header fields. The header is split around the row
    ''' array: ClientCode and Category come before the rows, while BranchCode, LedgerBal and
    ''' Pktcount come after them. That order is part of the layout.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stMCXClientPosnResponse
        ''' <summary>
        ''' A Const in a Structure is shared and takes no bytes. The packet is 14 header bytes,
        ''' 46200 row bytes, 10 for BranchCode, 8 for LedgerBal and 4 for Pktcount, 46236 bytes in
        ''' all.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 100
        ''' <summary>
        ''' ClientCode takes bytes 0 to 9 of the packet, ahead of the rows.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode As Byte()
        ''' <summary>
        ''' Category takes bytes 10 to 13, which puts the first row at an even offset of 14 with no
        ''' filler.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Private _Category As Byte()
        ''' <summary>
        ''' The rows are inlined as exactly cNoOfRecs records of 462 bytes each, 46200 bytes
        ''' starting at offset 14. Changing cNoOfRecs changes the packet size for both sender and
        ''' receiver.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stMCXBaseData() As stMCXClPosnData
        ''' <summary>
        ''' _BranchCode is declared with Dim, so it is public and can be assigned an array of any
        ''' length directly. Only the BranchCode property enforces its 10 bytes. It starts at offset
        ''' 46214, right after the last row.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Dim _BranchCode As Byte()
        ''' <summary>
        ''' LedgerBal sits at offset 46224 and is a raw Int64. Nothing in this structure scales it.
        ''' </summary>
        Dim LedgerBal As Int64
        ''' <summary>
        ''' Pktcount sits at offset 46232 and ends the packet at 46236.
        ''' </summary>
        Dim Pktcount As Int32
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(value As String)
                ' The packet-level ClientCode uses the same 10-character pad-and-cut rule as the
                ' ClientCode inside each row.
                _ClientCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(value As String)
                ' BranchCode is padded or cut to 10 characters before the bytes are stored after
                ' the row array.
                _BranchCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property Category() As String
            Get
                Return Byte2String(_Category)
            End Get
            Set(value As String)
                ' The packet Category is padded to 4 characters, the same width as the row field.
                _Category = System.Text.Encoding.ASCII.GetBytes((value.PadRight(5).Remove(4)))
            End Set
        End Property
    End Structure
#End Region

#Region "BOF Clients Commodity Positions CDR 6322"
    ''' <summary>
    ''' Row for the combined intraday commodity view. The six text fields total 94 bytes. TokenNo
    ''' sits between Int64 fields at offset 110 and adds no padding under Pack:=2, which gives 202
    ''' bytes per row.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stCLCommIntradayCombinedData
        ''' <summary>
        ''' In this row ClientCode takes bytes 0 to 9, CommCode 10 to 19 and BranchCode 20 to 29.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _CommCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public _BranchCode() As Byte  '10
        ''' <summary>
        ''' Category takes bytes 30 to 33 and SymbolSeries 34 to 83, leaving Exchange at 84 to 93.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Private _Category() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries() As Byte
        ''' <summary>
        ''' Exchange is 10 bytes wide in this record against 5 in the position rows, so a width
        ''' cannot be shared across record types.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _Exchange() As Byte
        ''' <summary>
        ''' BuyQty at 94 and SellQty at 102 are raw quantities and have no property.
        ''' </summary>
        Dim BuyQty As Int64
        Dim SellQty As Int64
        ''' <summary>
        ''' TokenNo is an Int32 between two Int64 fields. Under Pack:=2 the next field starts right
        ''' after it at 114, with no gap to reach an 8-byte boundary.
        ''' </summary>
        Dim TokenNo As Int32
        ''' <summary>
        ''' NetQty at 114 is stored as sent. No member of this structure computes it from BuyQty and
        ''' SellQty.
        ''' </summary>
        Dim NetQty As Int64
        Dim BkdM2M As Int64
        ''' <summary>
        ''' Totmgn at 130 is a raw Int64 with no property. SPANMgn and ExpMgn, which have hundredths
        ''' properties, are stored separately and are not summed into it here.
        ''' </summary>
        Dim Totmgn As Int64
        ''' <summary>
        ''' LiqValue is public and unscaled. No property converts it, so readers get the raw value.
        ''' </summary>
        Public LiqValue As Int64
        ''' <summary>
        ''' BuyPrice at 146 and SellPrice at 154 are read through the ten-thousandths properties
        ''' below.
        ''' </summary>
        Private _BuyPrice As Int64
        Private _SellPrice As Int64

        ''' <summary>
        ''' LastRate at 162 uses hundredths in this record, as do SPANMgn at 170, ExpMgn at 178, M2M
        ''' at 186 and BkdPL at 194.
        ''' </summary>
        Private _LastRate As Int64
        Private _SPANMgn As Int64
        Private _ExpMgn As Int64
        Private _M2M As Int64
        ''' <summary>
        ''' BkdPL is the last field, ending the row at 202. Its property uses hundredths, unlike the
        ''' raw BkdM2M at 122.
        ''' </summary>
        Private _BkdPL As Int64

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(value As String)
                ' ClientCode is padded or cut to 10 characters as in every other record.
                _ClientCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange)
            End Get
            Set(value As String)
                ' Exchange is padded or cut to 10 characters here, so a 5-character code gets five
                ' trailing spaces that other records do not carry.
                _Exchange = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(value As String)
                ' _BranchCode is public, so a direct assignment bypasses this pad-and-cut step and
                ' can leave the array at a length other than 10.
                _BranchCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property Category() As String
            Get
                Return Byte2String(_Category)
            End Get
            Set(value As String)
                _Category = System.Text.Encoding.ASCII.GetBytes((value.PadRight(5).Remove(4)))
            End Set
        End Property
        Public Property CommCode() As String
            Get
                Return Byte2String(_CommCode)
            End Get
            Set(value As String)
                ' CommCode is padded or cut to 10 characters.
                _CommCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property SymbolSeries() As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(value As String)
                _SymbolSeries = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property
        ''' <summary>
        ''' BuyPrice and SellPrice use ten-thousandths, while LastRate in this same record uses
        ''' hundredths. A raw 1234500 reads as 123.45 here, but the same raw value reads as 12345
        ''' through LastRate.
        ''' </summary>
        Public Property BuyPrice() As Single
            Get
                Return (_BuyPrice / 10000)
            End Get
            Set(value As Single)
                ' The Single times 10000 is rounded into Int64, so 123.45 is stored as about
                ' 1234500. A Single above about 9.2E14 overflows Int64 and throws.
                _BuyPrice = value * 10000
            End Set
        End Property
        Public Property SellPrice() As Single
            Get
                Return (_SellPrice / 10000)
            End Get
            Set(value As Single)
                _SellPrice = value * 10000
            End Set
        End Property
        Public Property LastRate() As Single
            Get
                Return (_LastRate / 100)
            End Get
            Set(value As Single)
                ' LastRate stores hundredths here, so 123.45 becomes 12345, not the 1234500 that
                ' BuyPrice would store for the same number.
                _LastRate = value * 100
            End Set
        End Property
        Public Property SPANMgn() As Single
            Get
                Return (_SPANMgn / 100)
            End Get
            Set(value As Single)
                _SPANMgn = value * 100
            End Set
        End Property
        Public Property ExpMgn() As Single
            Get
                Return (_ExpMgn / 100)
            End Get
            Set(value As Single)
                _ExpMgn = value * 100
            End Set
        End Property
        Public Property BkdPL() As Single
            Get
                Return (_BkdPL / 100)
            End Get
            Set(value As Single)
                ' BkdPL stores hundredths, so a booked loss of -10.25 becomes -1025.
                _BkdPL = value * 100
            End Set
        End Property
        Public Property M2M() As Single
            Get
                Return (_M2M / 100)
            End Get
            Set(value As Single)
                _M2M = value * 100
            End Set
        End Property


    End Structure
    ''' <summary>
    ''' The packet is 150 rows of 202 bytes, 30300 bytes, followed by a 4-byte Pktcount, 30304 bytes
    ''' in all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stCLCommIntradayCombined
        ''' <summary>
        ''' The SizeConst below is the literal 150, not cNoOfRecs, so changing the constant alone
        ''' does not resize the marshalled array.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 150
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=150)> _
        Public stClientPosnRespData() As stCLCommIntradayCombinedData
        ''' <summary>
        ''' Pktcount is declared with Dim and is therefore public. It sits at offset 30300, after
        ''' the last row.
        ''' </summary>
        Dim Pktcount As Int32
    End Structure
#End Region

#Region "View All Data - MCC "
    ''' <summary>
    ''' Currency position row. Its text fields total 99 bytes, so one filler byte puts TokenNo at
    ''' offset 100, and the row comes to 232 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stMCXCurrClPosnData


#Region "Not Sent In CDR All Data"
        'BOF Client Currency Positions CDR 6201

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        ''' <summary>
        ''' In the currency row BranchID takes bytes 0 to 9, ClientCode 10 to 19 and ScripName 20 to
        ''' 39.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ScripName() As Byte
        ''' <summary>
        ''' SymbolSeries takes 40 to 89, Exchange 90 to 94 and Category 95 to 98, ending the text at
        ''' the odd offset 99.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Private _Exchange() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Private _Category() As Byte
#End Region


        ''' <summary>
        ''' TokenNo starts at 100 after the filler byte, and the Int64 fields begin at 104.
        ''' </summary>
        Dim TokenNo As Int32
        ''' <summary>
        ''' BOD, BuyQty, SellQty, Expiry and MktLot sit at 104, 112, 120, 128 and 136. They are raw,
        ''' with no property.
        ''' </summary>
        Dim BOD As Int64
        Dim BuyQty As Int64
        Dim SellQty As Int64
        Dim Expiry As Int64
        Dim MktLot As Int64


        ''' <summary>
        ''' StrikePrice starts at 144 and BuyValue at 152. SellValue follows at 160.
        ''' </summary>
        Private _StrikePrice As Int64
        Private _BuyValue As Int64
        Private _SellValue As Int64
        ''' <summary>
        ''' _LiqValue sits at offset 168 between SellValue and Rate. Removing it would move Rate and
        ''' every later field 8 bytes earlier.
        ''' </summary>
        Private _LiqValue As Int64

        ''' <summary>
        ''' The four rate fields sit at 176, 184, 192 and 200, all in hundredths in this record.
        ''' </summary>
        Private _Rate As Int64
        Private _BuyAvgRate As Int64
        Private _SellAvgRate As Int64
        Private _LastRate As Int64
        Private _SPANMgn As Int64
        Private _BODValue As Int64
        ''' <summary>
        ''' NetValue at 224 is the last field and ends the row at 232.
        ''' </summary>
        Private _NetValue As Int64


        Public Property Category() As String
            Get
                Return Byte2String(_Category)
            End Get
            Set(value As String)
                ' Category is padded or cut to 4 characters.
                _Category = System.Text.Encoding.ASCII.GetBytes((value.PadRight(5).Remove(4)))
            End Set
        End Property

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(value As String)
                ' ScripName is 20 characters wide here, as in the commodity position row.
                _ScripName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(21).Remove(20)))
            End Set
        End Property
        Public Property SymbolSeries() As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(value As String)
                _SymbolSeries = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property

        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange)
            End Get
            Set(value As String)
                ' Exchange is padded or cut to 5 characters.
                _Exchange = System.Text.Encoding.ASCII.GetBytes((value.PadRight(6).Remove(5)))
            End Set
        End Property

        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(value As String)
                ' BranchID is padded or cut to 10 characters.
                _BranchID = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property

        ''' <summary>
        ''' Unlike the commodity position record, Rate here is in hundredths, so a raw 12345 reads
        ''' as 123.45.
        ''' </summary>
        Public Property Rate() As Single
            Get
                Return (_Rate / 100)
            End Get
            Set(value As Single)
                ' The Single times 100 is rounded into Int64, so 123.456 becomes 12345.6 and is
                ' stored as 12346.
                _Rate = value * 100
            End Set
        End Property
        Public Property BuyAvgRate() As Single
            Get
                Return (_BuyAvgRate / 100)
            End Get
            Set(value As Single)
                ' BuyAvgRate and SellAvgRate use hundredths here, a factor of 100 coarser than the
                ' same properties in the commodity position row.
                _BuyAvgRate = value * 100
            End Set
        End Property
        Public Property SellAvgRate() As Single
            Get
                Return (_SellAvgRate / 100)
            End Get
            Set(value As Single)
                _SellAvgRate = value * 100
            End Set
        End Property

        Public Property LastRate() As Single
            Get
                Return (_LastRate / 100)
            End Get
            Set(value As Single)
                _LastRate = value * 100
            End Set
        End Property

        Public Property SPANMgn() As Single
            Get
                Return (_SPANMgn / 100)
            End Get
            Set(value As Single)
                _SPANMgn = value * 100
            End Set
        End Property

        Public Property StrikePrice() As Single
            Get
                ' There are no parentheses here, but the result is the same Double-to-Single
                ' conversion as in the other getters.
                Return _StrikePrice / 100
            End Get
            Set(value As Single)
                _StrikePrice = value * 100
            End Set
        End Property

        Public Property BODValue() As Single
            Get
                Return (_BODValue / 100)
            End Get
            Set(value As Single)
                _BODValue = value * 100
            End Set
        End Property

        Public Property BuyValue() As Single
            Get
                Return (_BuyValue / 100)
            End Get
            Set(value As Single)
                ' BuyValue and SellValue store hundredths, so 1000.5 becomes 100050.
                _BuyValue = value * 100
            End Set
        End Property

        Public Property SellValue() As Single
            Get
                Return (_SellValue / 100)
            End Get
            Set(value As Single)
                _SellValue = value * 100
            End Set
        End Property

        Public Property NetValue() As Single
            Get
                Return (_NetValue / 100)
            End Get
            Set(value As Single)
                _NetValue = value * 100
            End Set
        End Property

    End Structure
    ''' <summary>
    ''' The packet is 150 rows of 232 bytes, 34800 bytes, plus a 4-byte Pktcount, 34804 bytes in
    ''' all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stMCXCurrClientPosnResponse
        ''' <summary>
        ''' This packet holds 150 currency rows, against 100 rows in the commodity position packet.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 150
        ''' <summary>
        ''' SizeConst names cNoOfRecs here, so changing the constant alone resizes the marshalled
        ''' array.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stMCXCurrBaseData() As stMCXCurrClPosnData
        Dim Pktcount As Int32
    End Structure

#End Region

#End Region


#Region "MCX Trade File"


#Region "Latest SPAN Master Data - MCM"

    ''' <summary>
    ''' The 15-byte ScripName leaves an odd offset, so one filler byte puts LotSize at offset 16.
    ''' MarketMovment is the only Int32 and sits between Int64 fields without padding. No numeric
    ''' field here has a scaling property.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stMCXCURRENCYLATESTSPANData
        ''' <summary>
        ''' ScripName takes bytes 0 to 14. The filler at 15 is placed by the marshaller and has no
        ''' field.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _ScripName() As Byte
        ''' <summary>
        ''' LotSize at 16 and the three SPAN fields at 24, 32 and 40 are raw Int64 values.
        ''' </summary>
        Dim LotSize As Int64
        Dim SPANMgnPerc As Int64
        Dim SPANMgnByShare As Int64
        Dim SPANMgnByLot As Int64
        ''' <summary>
        ''' MarketMovment is a 4-byte Int32 at 48, so TenderMgn starts at 52 rather than 56.
        ''' </summary>
        Dim MarketMovment As Int32
        Dim TenderMgn As Int64
        Dim DeliveryMgn As Int64
        ''' <summary>
        ''' Expiry at 68 is the last field and ends the row at 76.
        ''' </summary>
        Dim Expiry As Int64
        Public Property ScripName() As String
            Get
                ' Trimmed on read, so the space padding added by the setter never reaches the
                ' caller.
                Return Byte2String(_ScripName).Trim
            End Get
            Set(value As String)
                ' ScripName is padded or cut to 15 characters, so a 20-character name from the
                ' position row loses its last 5.
                _ScripName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(16).Remove(15)))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' The packet is 200 rows of 76 bytes, 15200 bytes, plus a 4-byte PktCount, 15204 bytes in all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stMCXCURRENCYLATESTSPANResponse
        Public Const cNoOfRecs As Int16 = 200
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stMCXCURRSPANdata() As stMCXCURRENCYLATESTSPANData
        ''' <summary>
        ''' PktCount sits at offset 15200, after the last row.
        ''' </summary>
        Dim PktCount As Int32
    End Structure


#End Region

#End Region

#Region "BOF Clients Commodity Existing Positions CDR 6201 & 6205"
    ''' <summary>
    ''' Commodity mark-to-market row. All numeric fields are raw public Int64 values with no scaling
    ''' property, so any decimal scale is left to the code that reads them.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stCommodityM2MData
        ''' <summary>
        ''' BranchID takes bytes 0 to 9, BranchName 10 to 19 and ClientCode 20 to 29.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        ''' <summary>
        ''' ClientName takes 30 to 79, ClientEmailid 80 to 129 and ProductType 130 to 179. The 180
        ''' text bytes are even, so no filler follows.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientEmailid() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ProductType() As Byte
        ''' <summary>
        ''' Deposit starts at offset 180, and the 30 raw Int64 fields that follow run to 419.
        ''' </summary>
        Public Deposit As Int64
        Public AddSubDeposit As Int64
        Public NetDeposit As Int64
        Public TotalM2M As Int64
        Public M2MPerC As Int64
        Public TotalMargin As Int64
        Public RealTimeLedBal As Int64
        Public MarginPerc As Int64
        Public ChequeRecd As Int64
        Public M2M As Int64
        Public BookedPL As Int64
        Public MgnToNetDepositPerc As Int64
        Public MbClient As Int64
        Public MbBranch As Int64
        Public NetFund As Int64
        Public EqNetFund As Int64
        Public CurNetFund As Int64
        Public TotMgnUtiMCX As Int64
        Public TotMgnUtiNCDEX As Int64
        Public Charges As Int64
        Public TotalTO As Int64
        Public Upto5 As Int64
        Public After5 As Int64
        Public TotSession As Int64
        Public Upto9 As Int64
        Public OptMTM As Int64
        Public TenderMgn As Int64
        Public ELMMgn As Int64
        Public AddMgn As Int64
        ''' <summary>
        ''' SpecialMgn takes bytes 412 to 419, making each row 420 bytes.
        ''' </summary>
        Public SpecialMgn As Int64
        ''' <summary>
        ''' Every getter in this record trims the decoded text, so callers get values without the
        ''' padding the setters add.
        ''' </summary>
        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID).Trim
            End Get
            Set(value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName).Trim
            End Get
            Set(value As String)
                ' BranchName holds only 10 bytes in this record, so longer names are cut to 10
                ' characters without error.
                _BranchName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode).Trim
            End Get
            Set(value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property ProductType() As String
            Get
                Return Byte2String(_ProductType).Trim
            End Get
            Set(value As String)
                ' ProductType is padded or cut to 50 characters.
                _ProductType = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property
        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName).Trim
            End Get
            Set(value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property
        Public Property ClientEmailid() As String
            Get
                Return Byte2String(_ClientEmailid).Trim
            End Get
            Set(value As String)
                ' ClientEmailid is cut to 50 characters, and a longer address loses its tail
                ' without error.
                _ClientEmailid = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' The packet is 150 rows of 420 bytes, 63000 bytes, plus a 4-byte Pktcount, 63004 bytes in
    ''' all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stCommodityM2MDataRepsonse
        Public Const cNoOfRecs As Int16 = 150
        ''' <summary>
        ''' SizeConst is the literal 150 rather than cNoOfRecs, so the two must be changed together.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=150)> _
        Public CommodityM2MData() As stCommodityM2MData
        ''' <summary>
        ''' Pktcount sits at offset 63000.
        ''' </summary>
        Dim Pktcount As Int32
    End Structure

#End Region

#Region "NBOM Combined Summary Report"
    ''' <summary>
    ''' Combined summary row. The text fields total 280 bytes, an even count, so the first Int64
    ''' follows with no filler. The 40 numeric fields are raw, making each row 600 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stElmeVexCombinedSummaryData
        ''' <summary>
        ''' _BranchID is public here, so code can assign it an array of any length directly. Only
        ''' the BranchID property holds it to 10 bytes. It takes bytes 0 to 9, and ClientCode takes
        ''' 10 to 19.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        ''' <summary>
        ''' ClientName takes 20 to 69, Remarks 70 to 179, BranchName 180 to 229 and FamilyCode 230
        ''' to 279.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=110)> Private _Remarks() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _BranchName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _FamilyCode() As Byte
        ''' <summary>
        ''' MCXDrCr starts at offset 280. All 40 numeric fields from here on are raw and public.
        ''' </summary>
        Public MCXDrCr As Int64
        Public NCDEXDrCr As Int64
        Public FinalDrCr As Int64
        Public UncLear As Int64
        Public Collateral As Int64
        Public SPANReq As Int64
        Public ExposureReq As Int64
        Public TotalMgnReq As Int64
        Public OverallDrCr As Int64
        Public ExpNoOfTimes As Int64
        Public M2M As Int64
        Public M2MPerC As Int64
        Public MarginPerC As Int64
        Public ShortMargin As Int64
        ''' <summary>
        ''' TenderMGN, ADDMGN and SpecialMGN are raw here. In the commodity position row the same
        ''' names go through hundredths properties, so the two records need different handling.
        ''' </summary>
        Public TenderMGN As Int64
        Public ADDMGN As Int64
        Public SpecialMGN As Int64
        Public ACEDrCr As Int64
        Public MCXMgn As Int64
        Public NCDEXMgn As Int64
        Public IncDecMgn As Int64
        Public MCXTotMgn As Int64
        Public NCDEXTotMgn As Int64

        ''' <summary>
        ''' The blank lines between these groups change nothing. The Int64 fields stay back to back
        ''' from 280 to 599.
        ''' </summary>
        Public ShorExcCollat As Int64
        Public ChqRecd As Int64
        Public MCXMTM As Int64
        Public NCDEXMTM As Int64

        Public FinalDrCrColl As Int64
        Public CollAHC As Int64
        Public OptLiqVal As Int64
        Public BKDPL As Int64
        Public BKDM2M As Int64
        Public BODOpeningBal As Int64
        Public OptBSPrem As Int64

        Public InitSpnMgn As Int64
        Public InitExpMgn As Int64
        Public InitTotMgn As Int64

        Public OptionLiqVal As Int64
        Public OptionBuyPrem As Int64
        ''' <summary>
        ''' OptionSellPrem takes bytes 592 to 599, the last of the row.
        ''' </summary>
        Public OptionSellPrem As Int64

        ''' <summary>
        ''' FamilyCode is the first property but the last text field, at 230 to 279. Its byte offset
        ''' comes from the field list.
        ''' </summary>
        Public Property FamilyCode() As String
            Get
                Return Byte2String(_FamilyCode)
            End Get
            Set(value As String)
                ' FamilyCode is padded or cut to 50 characters.
                _FamilyCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property

        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property

        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks)
            End Get
            Set(value As String)
                ' Remarks are cut to 110 characters, and anything longer is dropped without error.
                _Remarks = System.Text.Encoding.ASCII.GetBytes((value.PadRight(111).Remove(110)))

            End Set
        End Property

        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName)
            End Get
            Set(value As String)
                ' BranchName is 50 characters wide in this record and 10 in the mark-to-market
                ' row.
                _BranchName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))

            End Set
        End Property

    End Structure

    ''' <summary>
    ''' The packet is 80 rows of 600 bytes plus a 4-byte Pktcount, 48004 bytes in all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stElmeVexCombinedSummaryResponse
        ''' <summary>
        ''' Each 600-byte row makes this packet 48000 bytes of rows, which is why it carries 80 rows
        ''' instead of the 150 used elsewhere.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 80
        ''' <summary>
        ''' SizeConst names cNoOfRecs, so the constant and the array size change together.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stCombinedSummData() As stElmeVexCombinedSummaryData
        Dim Pktcount As Int32
    End Structure



    ''' <summary>
    ''' A second combined-summary layout with a different field set and 150 rows per packet. This
    ''' record and stElmeVexCombinedSummaryData cannot be read as each other.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stElmeVexCombinedSummaryDataII
        ''' <summary>
        ''' The text block is only 70 bytes: BranchID at 0, ClientCode at 10 and ClientName at 20.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        ''' <summary>
        ''' MCXDrCr starts at 70 here but at 280 in the first combined layout. The first 13 numeric
        ''' names match between the two layouts, but their offsets do not.
        ''' </summary>
        Public MCXDrCr As Int64
        Public NCDEXDrCr As Int64
        Public FinalDrCr As Int64
        Public UncLear As Int64
        Public Collateral As Int64
        Public SPANReq As Int64
        Public ExposureReq As Int64
        Public TotalMgnReq As Int64
        Public OverallDrCr As Int64
        Public ExpNoOfTimes As Int64
        Public M2M As Int64
        Public M2MPerC As Int64
        Public MarginPerC As Int64
        ''' <summary>
        ''' From NSELStock on, the fields differ from the first combined layout. These seven raw
        ''' Int64 values run from 174 to 229.
        ''' </summary>
        Public NSELStock As Int64
        Public netAvlb As Int64
        Public SpanMgn As Int64
        Public expMgn As Int64
        Public Shortage As Int64
        Public ExpAllowed As Int64
        ''' <summary>
        ''' TotalM2m ends the row at 230 bytes.
        ''' </summary>
        Public TotalM2m As Int64


        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' The packet is 150 rows of 230 bytes, 34500 bytes, plus a 4-byte Pktcount, 34504 bytes in
    ''' all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stElmeVexCombinedSummaryResponseII
        Public Const cNoOfRecs As Int16 = 150
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stCombinedSummData() As stElmeVexCombinedSummaryDataII
        Dim Pktcount As Int32
    End Structure
#End Region

#Region "MINEZO MCX Currency Summary Report"
    ''' <summary>
    ''' Text fields total 70 bytes. The numeric fields are raw, with no scaling property.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stSummaryData
        ''' <summary>
        ''' BranchID takes bytes 0 to 9, ClientCode 10 to 19 and ClientName 20 to 69.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        ''' <summary>
        ''' BuyValue starts at 70. The twelve raw Int64 fields run to offset 165.
        ''' </summary>
        Public BuyValue As Int64
        Public SellValue As Int64
        Public TotalClients As Int64
        Public NetTurnOver As Int64
        Public TotalTurnOver As Int64
        Public LedgerBal As Int64
        Public Holding As Int64
        Public ProfitLoss As Int64
        Public NetLedger As Int64
        Public AvailableBalPerc As Int64
        Public SPANMgn As Int64
        ''' <summary>
        ''' ExpNoOfTimes is the last field, so each row is 166 bytes.
        ''' </summary>
        Public ExpNoOfTimes As Int64

        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' The packet is 150 rows of 166 bytes, 24900 bytes, plus a 4-byte PktCount, 24904 bytes in
    ''' all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stKNAMCXSummaryResponse
        Public Const cNoOfRecs As Int16 = 150
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stSummaryData() As stSummaryData
        Dim PktCount As Int32
    End Structure
#End Region

#Region "MINEZO MCX Commodity Margin Report"
    ''' <summary>
    ''' Only two text fields, totalling 20 bytes. The numeric fields are raw.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stMINEZOCommodityMgnData
        ''' <summary>
        ''' BranchID takes bytes 0 to 9 and ClientCode 10 to 19.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        ''' <summary>
        ''' CommLedBal starts at 20. The eleven raw Int64 fields end the row at 108.
        ''' </summary>
        Public CommLedBal As Int64
        Public M2M As Int64
        Public NetDeposit As Int64
        Public M2MPerc As Int64
        Public ChequesRecd As Int64
        Public NetPending As Int64
        Public PendingM2MPerc As Int64
        Public SPANMgn As Int64
        Public MarginPerc As Int64
        Public ShortMargin As Int64
        Public MarginPercWOPending As Int64


        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property


    End Structure


    ''' <summary>
    ''' The packet is 150 rows of 108 bytes, 16200 bytes, plus a 4-byte PktCount, 16204 bytes in
    ''' all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stMINEZOCommodityMgnReportResponse
        Public Const cNoOfRecs As Int16 = 150
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stCommMgnData() As stMINEZOCommodityMgnData
        Dim PktCount As Int32
    End Structure
#End Region

#Region "Commodity Margin Summary"
    ''' <summary>
    ''' The two percentage fields are Single, 4 bytes each, not Int64. Changing either to Int64
    ''' would shift every later field by 4 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stCONCommodityMarginSummaryData
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        ''' <summary>
        ''' LedBal starts at 70, right after the 70 text bytes. The nine Int64 fields before MgnPerc
        ''' run to 141.
        ''' </summary>
        Private _LedBal As Int64
        Private _UpdatedLedBal As Int64
        Private _UnClearChq As Int64
        Private _MCXSPANMgn As Int64
        Private _NCDEXSPANMgn As Int64
        Private _MCXAddnlMgn As Int64
        Private _NCDEXAddnlMgn As Int64
        Private _TotalMgn As Int64
        Private _MgnShortFall As Int64
        ''' <summary>
        ''' This field is scaled by 100 but stored as Single, so the setter keeps fractions instead
        ''' of rounding. 12.345 is stored as about 1234.5 and reads back as about 12.345.
        ''' </summary>
        Private _MgnPerc As Single
        ''' <summary>
        ''' MgnPerc takes only 4 bytes at 142, so M2M starts at 146.
        ''' </summary>
        Private _M2M As Int64
        ''' <summary>
        ''' M2MPerc is the second Single, at 154. NetAvailable follows at 158.
        ''' </summary>
        Private _M2MPerc As Single
        Private _NetAvailable As Int64
        Private _NoofTimes As Int64
        ''' <summary>
        ''' Expense is the last field, at 174 to 181, so each row is 182 bytes. Its property is
        ''' declared much earlier, which does not affect the layout.
        ''' </summary>
        Private _Expense As Int64

        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property

        Public Property LedBal() As Single
            Get
                ' The sign is kept through scaling, so a raw -5050 reads as -50.5.
                Return (_LedBal / 100)
            End Get
            Set(value As Single)
                ' The Single times 100 is rounded into Int64, so -50.505 becomes about -5050.5 and
                ' is stored as -5050 or -5051, depending on how the Single rounds.
                _LedBal = value * 100
            End Set
        End Property

        Public Property UpdatedLedBal() As Single
            Get
                Return (_UpdatedLedBal / 100)
            End Get
            Set(value As Single)
                _UpdatedLedBal = value * 100
            End Set
        End Property

        Public Property UnClearChq() As Single
            Get
                Return (_UnClearChq / 100)
            End Get
            Set(value As Single)
                _UnClearChq = value * 100
            End Set
        End Property

        ''' <summary>
        ''' Expense reads and writes the field at offset 174, even though this property comes fourth
        ''' in the source.
        ''' </summary>
        Public Property Expense() As Single
            Get
                Return (_Expense / 100)
            End Get
            Set(value As Single)
                _Expense = value * 100
            End Set
        End Property

        Public Property MCXSPANMgn() As Single
            Get
                Return (_MCXSPANMgn / 100)
            End Get
            Set(value As Single)
                _MCXSPANMgn = value * 100
            End Set
        End Property

        Public Property NCDEXSPANMgn() As Single
            Get
                Return (_NCDEXSPANMgn / 100)
            End Get
            Set(value As Single)
                _NCDEXSPANMgn = value * 100
            End Set
        End Property

        Public Property MCXAddnlMgn() As Single
            Get
                Return (_MCXAddnlMgn / 100)
            End Get
            Set(value As Single)
                _MCXAddnlMgn = value * 100
            End Set
        End Property

        Public Property NCDEXAddnlMgn() As Single
            Get
                Return (_NCDEXAddnlMgn / 100)
            End Get
            Set(value As Single)
                _NCDEXAddnlMgn = value * 100
            End Set
        End Property

        Public Property TotalMgn() As Single
            Get
                Return (_TotalMgn / 100)
            End Get
            Set(value As Single)
                ' TotalMgn here is a stored field with its own setter. Nothing adds the SPAN and
                ' additional margins into it, unlike the computed TotalMgn of the position row.
                _TotalMgn = value * 100
            End Set
        End Property

        Public Property MgnShortFall() As Single
            Get
                Return (_MgnShortFall / 100)
            End Get
            Set(value As Single)
                _MgnShortFall = value * 100
            End Set
        End Property

        Public Property MgnPerc() As Single
            Get
                Return (_MgnPerc / 100)
            End Get
            Set(value As Single)
                ' The product stays a Single and is not rounded into Int64. A value too large for
                ' Single becomes Infinity instead of throwing OverflowException.
                _MgnPerc = value * 100
            End Set
        End Property

        Public Property M2M() As Single
            Get
                Return (_M2M / 100)
            End Get
            Set(value As Single)
                _M2M = value * 100
            End Set
        End Property

        Public Property M2MPerc() As Single
            Get
                Return (_M2MPerc / 100)
            End Get
            Set(value As Single)
                ' M2MPerc follows the same Single rule as MgnPerc, so 3.25 is stored as 325 with
                ' any fraction kept.
                _M2MPerc = value * 100
            End Set
        End Property

        Public Property NetAvailable() As Single
            Get
                Return (_NetAvailable / 100)
            End Get
            Set(value As Single)
                _NetAvailable = value * 100
            End Set
        End Property

        ''' <summary>
        ''' This count is also carried in hundredths, so a raw 250 reads as 2.5.
        ''' </summary>
        Public Property NoofTimes() As Single
            Get
                Return (_NoofTimes / 100)
            End Get
            Set(value As Single)
                ' A count of 3 is stored as 300, and a fractional value such as 2.5 is rounded
                ' into Int64 as 250.
                _NoofTimes = value * 100
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' The packet is 100 rows of 182 bytes, 18200 bytes, plus a 4-byte Pktcount, 18204 bytes in
    ''' all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stCONCommodityMarginSummaryResponse
        Public Const cNoOfRecs As Int16 = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stCommMgnSummData() As stCONCommodityMarginSummaryData
        Dim Pktcount As Int32
    End Structure
#End Region

#End Region

#Region "All Segment Combined Data"

    ''' <summary>
    ''' All-segment row. BranchCode, BranchName, FamilyName and SubBrkrcode are 30 bytes wide here,
    ''' while ClientCode and familyCode stay at 10. The text fields total 140 bytes, and with 62
    ''' Int64 fields the row comes to 636 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stAllSegmentCombinedData
        ''' <summary>
        ''' ClientCode takes bytes 0 to 9, BranchCode 10 to 39, BranchName 40 to 69, familyCode 70
        ''' to 79, FamilyName 80 to 109 and SubBrkrcode 110 to 139.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _BranchCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _BranchName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _familyCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _FamilyName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _SubBrkrcode() As Byte
        ''' <summary>
        ''' BOCash starts at 140. All 62 numeric fields are raw Int64 values declared with Dim, and
        ''' so are public, with no scaling property.
        ''' </summary>
        Dim BOCash As Int64
        Dim BOFNO As Int64
        Dim Collateral As Int64
        Dim BOCurrency As Int64
        Dim BOMCX As Int64
        Dim BONCDEX As Int64
        Dim CollateralCash As Int64
        Dim BOMCXCurr As Int64
        Dim BenStockBHC As Int64
        Dim BenStockAHC As Int64
        Dim DPStockBHC As Int64
        Dim DPStockAHC As Int64
        Dim CollateralStockBHC As Int64
        Dim CollateralStockAHC As Int64
        Dim TotalStockBHC As Int64
        Dim TotalStockAHC As Int64
        Dim DayBuyValueCash As Int64
        Dim DaySellValueCash As Int64
        Dim NetShortCash As Int64
        Dim InitialSpnMgnFNO As Int64
        Dim InitialExpMgnFNO As Int64
        ''' <summary>
        ''' The Total fields in each segment group are stored values. No member here adds the
        ''' Initial or Current SPAN and exposure fields together.
        ''' </summary>
        Dim TotalInitialSpnExpMgnFNO As Int64
        Dim CurrentSpnMgnFNO As Int64
        Dim CurrentExpMgnFNO As Int64
        Dim TotalCurrentSpnExpMgnFNO As Int64
        Dim OptionBuyPremiumFNO As Int64
        Dim OptionShortPremiumFNO As Int64
        Dim OptionMTMFNO As Int64
        Dim InitialSpnMgnMCX As Int64
        Dim InitialExpMgnMCX As Int64
        Dim TotalInitialSpnExpMgnMCX As Int64
        Dim CurrentSpnMgnMCX As Int64
        Dim CurrentExpMgnMCX As Int64
        Dim TotalCurrentSpnExpMgnMCX As Int64
        Dim InitialSpnMgnMCXCURR As Int64
        Dim InitialExpMgnMCXCURR As Int64
        Dim TotalInitialSpnExpMgnMCXCURR As Int64
        Dim CurrentSpnMgnMCXCURR As Int64
        Dim CurrentExpMgnMCXCURR As Int64
        Dim TotalCurrentSpnExpMgnMCXCURR As Int64
        Dim InitialSpnMgnNCDEX As Int64
        Dim InitialExpMgnNCDEX As Int64
        Dim TotalInitialSpnExpMgnNCDEX As Int64
        Dim CurrentSpnMgnNCDEX As Int64
        Dim CurrentExpMgnNCDEX As Int64
        Dim TotalCURRENTSpnExpMgnNCDEX As Int64
        Dim InitialSpnMgnNSECURR As Int64
        Dim InitialExpMgnNSECURR As Int64
        Dim TotalInitialSpnExpMgnNSECURR As Int64
        Dim CurrentSpnMgnNSECURR As Int64
        Dim CurrentExpMgnNSECURR As Int64
        Dim TotalCURRENTSpnExpMgnNSECURR As Int64
        Dim OptionBuyPremiumNSECURR As Int64
        Dim OptionShortPremiumNSECURR As Int64
        Dim OptionMTMNSECURR As Int64
        Dim NSECASHM2MBKD As Int64
        Dim NSEFNOM2MBKD As Int64
        Dim NSECURRM2MBKD As Int64
        Dim MCXM2MBKD As Int64
        Dim MCXCURRM2MBKD As Int64
        Dim NCDEXM2MBKD As Int64
        ''' <summary>
        ''' ChequeReceived takes bytes 628 to 635, the last of the row.
        ''' </summary>
        Dim ChequeReceived As Int64

        ''' <summary>
        ''' Every getter in this record trims, so the padding added by the setters does not reach
        ''' callers.
        ''' </summary>
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode).Trim
            End Get
            Set(value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property BranchCode() As String
            Get
                Return Byte2String(_BranchCode).Trim
            End Get
            Set(value As String)
                ' This field is 30 characters wide, so a 31st character is dropped.
                _BranchCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(31).Remove(30)))
            End Set
        End Property
        Public Property BranchName() As String
            Get
                Return Byte2String(_BranchName).Trim
            End Get
            Set(value As String)
                _BranchName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(31).Remove(30)))
            End Set
        End Property
        Public Property familyCode() As String
            Get
                Return Byte2String(_familyCode).Trim
            End Get
            Set(value As String)
                ' familyCode is only 10 characters wide, while FamilyName is 30.
                _familyCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property FamilyName() As String
            Get
                Return Byte2String(_FamilyName).Trim
            End Get
            Set(value As String)
                _FamilyName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(31).Remove(30)))
            End Set
        End Property
        Public Property SubBrkrcode() As String
            Get
                Return Byte2String(_SubBrkrcode).Trim
            End Get
            Set(value As String)
                ' SubBrkrcode is padded or cut to 30 characters.
                _SubBrkrcode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(31).Remove(30)))
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' The packet is 100 rows of 636 bytes, 63600 bytes, plus a 4-byte PktCount, 63604 bytes in
    ''' all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stAllSegmentCombinedResponse
        Public Const cNoOfRecs As Int16 = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public ostAllSegmentCombData() As stAllSegmentCombinedData
        ''' <summary>
        ''' PktCount is declared Public rather than with Dim, which gives the same access and the
        ''' same layout.
        ''' </summary>
        Public PktCount As Int32
    End Structure

#End Region


#Region "NCDEX Delivery List"

    ''' <summary>
    ''' Expiry and the intention start and end are raw Int64 values with no conversion property.
    ''' Text fields total 120 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stNCDEXDeliveryList
        ''' <summary>
        ''' ScripCode takes bytes 0 to 19, ScripName 20 to 69 and TypeOfContract 70 to 119.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ScripName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _TypeOfContract() As Byte
        ''' <summary>
        ''' Expiry starts at 120. With the two intention fields, the row ends at 144.
        ''' </summary>
        Public Expiry As Int64
        Public IntentionStartDt As Int64
        Public IntentionEndDt As Int64

        Public Property ScripCode() As String
            Get
                Return Byte2String(_ScripCode)
            End Get
            Set(value As String)
                ' ScripCode is 20 characters wide here, twice the 10 used for NSEScripCode
                ' elsewhere.
                _ScripCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(21).Remove(20)))
            End Set
        End Property

        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(value As String)
                _ScripName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property

        Public Property TypeOfContract() As String
            Get
                Return Byte2String(_TypeOfContract)
            End Get
            Set(value As String)
                _TypeOfContract = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' The packet is 150 rows of 144 bytes, 21600 bytes, plus a 4-byte Pktcount, 21604 bytes in
    ''' all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stNCDEXDeliveryListResponse
        Public Const cNoOfRecs As Int16 = 150
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stNCDEXDeliv() As stNCDEXDeliveryList
        Dim Pktcount As Int32
    End Structure

#End Region


#Region "NSE CURRENCY"
#Region "SRE Commodity Margin Summary - CDR &3046"

    ''' <summary>
    ''' Text fields total 130 bytes, and no numeric field here has a scaling property.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stSRECommodityMarginSummary
        ''' <summary>
        ''' _BranchID is public, and only its property holds it to 10 bytes. The text runs BranchID
        ''' 0 to 9, ClientCode 10 to 19 and ClientName 20 to 69.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _ClientName() As Byte
        ''' <summary>
        ''' NSEScripCode takes 70 to 79 and SymbolSeries 80 to 129.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _NSEScripCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries() As Byte
        ''' <summary>
        ''' MCXDrCr starts at 130. The thirteen raw Int64 fields end the row at 234.
        ''' </summary>
        Public MCXDrCr As Int64
        Public NCDEXDrCr As Int64
        Public FinalDrCr As Int64
        Public UncLear As Int64
        Public Collateral As Int64
        Public SPANReq As Int64
        Public OverallDrCr As Int64
        Public ExpNoOfTimes As Int64
        Public M2M As Int64
        Public M2MPerC As Int64
        Public SREMCXSPANMgn As Int64
        Public SRENCDEXSPANMgn As Int64
        ''' <summary>
        ''' SecuredUnSecured is stored as a full Int64 like the money fields. Nothing here limits
        ''' its range.
        ''' </summary>
        Public SecuredUnSecured As Int64

        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property

        Public Property ClientName() As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(value As String)
                _ClientName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property

        Public Property NSEScripCode() As String
            Get
                Return Byte2String(_NSEScripCode)
            End Get
            Set(value As String)
                _NSEScripCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property

        Public Property SymbolSeries() As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(value As String)
                _SymbolSeries = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' The packet is 100 rows of 234 bytes, 23400 bytes, plus a 4-byte Pktcount, 23404 bytes in
    ''' all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stSRECommodityMarginSummaryResponse
        Public Const cNoOfRecs As Int16 = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stSREMgnSummData() As stSRECommodityMarginSummary
        Dim Pktcount As Int32
    End Structure


    ''' <summary>
    ''' Text fields total 95 bytes, so one filler byte puts TokenNo at offset 96. Every scaled
    ''' property in this record uses hundredths, including the rates.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stSRECommodityMgnSummDetails

        ''' <summary>
        ''' BranchID takes bytes 0 to 9, ClientCode 10 to 19, ScripName 20 to 39, SymbolSeries 40 to
        ''' 89 and Exchange 90 to 94.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ScripName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Private _Exchange() As Byte

        ''' <summary>
        ''' TokenNo is the Int32 at 96, and BOD starts at 100.
        ''' </summary>
        Dim TokenNo As Int32
        Dim BOD As Int64
        Dim BuyQty As Int64
        Dim SellQty As Int64

        ''' <summary>
        ''' MktLot sits at 124, straight after SellQty. This record has no Expiry field, so its
        ''' offsets diverge from the currency row here.
        ''' </summary>
        Dim MktLot As Int64

        ''' <summary>
        ''' Rate starts at 132. The ten scaled fields run to 211, and the row is 212 bytes.
        ''' </summary>
        Private _Rate As Int64
        Private _BuyAvgRate As Int64
        Private _SellAvgRate As Int64
        Private _LastRate As Int64
        Private _SPANMgn As Int64
        Private _BODValue As Int64
        Private _Price_Numerator As Int64
        Private _Price_Denominator As Int64
        Private _General_Numerator As Int64
        Private _General_Denominator As Int64

        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(value As String)
                _BranchID = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property

        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(value As String)
                _ScripName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(21).Remove(20)))
            End Set
        End Property

        Public Property SymbolSeries() As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(value As String)
                _SymbolSeries = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property

        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange)
            End Get
            Set(value As String)
                _Exchange = System.Text.Encoding.ASCII.GetBytes((value.PadRight(6).Remove(5)))
            End Set
        End Property

        Public Property Rate() As Single
            Get
                Return (_Rate / 100)
            End Get
            Set(value As Single)
                ' Rate stores hundredths, so 99.99 becomes about 9999.
                _Rate = value * 100
            End Set
        End Property
        Public Property BuyAvgRate() As Single
            Get
                Return (_BuyAvgRate / 100)
            End Get
            Set(value As Single)
                _BuyAvgRate = value * 100
            End Set
        End Property
        Public Property SellAvgRate() As Single
            Get
                Return (_SellAvgRate / 100)
            End Get
            Set(value As Single)
                _SellAvgRate = value * 100
            End Set
        End Property

        Public Property LastRate() As Single
            Get
                Return (_LastRate / 100)
            End Get
            Set(value As Single)
                _LastRate = value * 100
            End Set
        End Property

        Public Property SPANMgn() As Single
            Get
                Return (_SPANMgn / 100)
            End Get
            Set(value As Single)
                _SPANMgn = value * 100
            End Set
        End Property

        Public Property BODValue() As Single
            Get
                Return (_BODValue / 100)
            End Get
            Set(value As Single)
                _BODValue = value * 100
            End Set
        End Property

        Public Property Price_Numerator() As Single
            Get
                Return (_Price_Numerator / 100)
            End Get
            Set(value As Single)
                _Price_Numerator = value * 100
            End Set
        End Property
        Public Property Price_Denominator() As Single
            Get
                Return (_Price_Denominator / 100)
            End Get
            Set(value As Single)
                _Price_Denominator = value * 100
            End Set
        End Property

        Public Property General_Numerator() As Single
            Get
                Return (_General_Numerator / 100)
            End Get
            Set(value As Single)
                _General_Numerator = value * 100
            End Set
        End Property
        Public Property General_Denominator() As Single
            Get
                Return (_General_Denominator / 100)
            End Get
            Set(value As Single)
                _General_Denominator = value * 100
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' The packet is 100 rows of 212 bytes, 21200 bytes, plus a 4-byte Pktcount, 21204 bytes in
    ''' all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stSRECommodityMgnSummDetailsResponse
        Public Const cNoOfRecs As Int16 = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stSRESummData() As stSRECommodityMgnSummDetails
        Dim Pktcount As Int32
    End Structure

#End Region
#End Region
    
#Region "MCX COMMODITY ARBITRAGE RERPORT "
    ''' <summary>
    ''' Text fields total 85 bytes, so one filler byte puts BuyQty at offset 86, and the row comes
    ''' to 246 bytes. All scaled properties here use hundredths, including LiqValue and the rates,
    ''' unlike the commodity position record.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stCommArbitrageRep1DetailsData
        ''' <summary>
        ''' ClientCode takes bytes 0 to 9, ScripName 10 to 29, SymbolSeries 30 to 79 and Exchange 80
        ''' to 84.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ScripName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Private _Exchange() As Byte
        ''' <summary>
        ''' BuyQty at 86, SellQty at 94, BOD at 102 and MKTLOT at 110 are raw public Int64 values.
        ''' </summary>
        Public BuyQty As Int64
        Public SellQty As Int64
        Public BOD As Int64
        Public MKTLOT As Int64

        Private _BuyValue As Int64
        Private _SellValue As Int64
        ''' <summary>
        ''' LiqValue sits at 134 and uses hundredths here, compared with ten-thousandths in the
        ''' commodity position row.
        ''' </summary>
        Private _LiqValue As Int64
        Private _Rate As Int64

        Private _BuyAvgRate As Int64
        Private _SellAvgRate As Int64
        Private _LastRate As Int64
        Private _SPANMgn As Int64
        Private _ExpMgn As Int64
        ''' <summary>
        ''' TotalMgn is a stored field at 190 with its own setter, not a sum of SPANMgn and ExpMgn.
        ''' </summary>
        Private _TotalMgn As Int64

        Private _NetValue As Int64

        Private _Booked As Int64
        Private _M2M As Int64
        Private _BkdM2M As Int64
        Private _GND As Int64
        ''' <summary>
        ''' PDE takes bytes 238 to 245, the last of the row.
        ''' </summary>
        Private _PDE As Int64

        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property

        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(value As String)
                _ScripName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(21).Remove(20)))
            End Set
        End Property

        Public Property SymbolSeries() As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(value As String)
                _SymbolSeries = System.Text.Encoding.ASCII.GetBytes((value.PadRight(51).Remove(50)))
            End Set
        End Property

        Public Property Exchange() As String
            Get
                Return Byte2String(_Exchange)
            End Get
            Set(value As String)
                _Exchange = System.Text.Encoding.ASCII.GetBytes((value.PadRight(6).Remove(5)))
            End Set
        End Property

        Public Property Rate() As Single
            Get
                Return (_Rate / 100)
            End Get
            Set(value As Single)
                ' Rate stores hundredths, so 123.45 becomes about 12345. The commodity position
                ' row would store about 1234500 for the same rate.
                _Rate = value * 100
            End Set
        End Property

        Public Property BuyAvgRate() As Single
            Get
                Return (_BuyAvgRate / 100)
            End Get
            Set(value As Single)
                _BuyAvgRate = value * 100
            End Set
        End Property

        Public Property SellAvgRate() As Single
            Get
                Return (_SellAvgRate / 100)
            End Get
            Set(value As Single)
                _SellAvgRate = value * 100
            End Set
        End Property

        Public Property LastRate() As Single
            Get
                Return (_LastRate / 100)
            End Get
            Set(value As Single)
                _LastRate = value * 100
            End Set
        End Property

        Public Property SPANMgn() As Single
            Get
                Return (_SPANMgn / 100)
            End Get
            Set(value As Single)
                _SPANMgn = value * 100
            End Set
        End Property

        Public Property ExpMgn() As Single
            Get
                Return (_ExpMgn / 100)
            End Get
            Set(value As Single)
                _ExpMgn = value * 100
            End Set
        End Property

        Public Property TotalMgn() As Single
            Get
                Return (_TotalMgn / 100)
            End Get
            Set(value As Single)
                ' Setting TotalMgn does not change SPANMgn or ExpMgn, and setting those does not
                ' change TotalMgn.
                _TotalMgn = value * 100
            End Set
        End Property

        Public Property BuyValue() As Single
            Get
                Return (_BuyValue / 100)
            End Get
            Set(value As Single)
                _BuyValue = value * 100
            End Set
        End Property

        Public Property SellValue() As Single
            Get
                Return (_SellValue / 100)
            End Get
            Set(value As Single)
                _SellValue = value * 100
            End Set
        End Property

        Public Property NetValue() As Single
            Get
                Return (_NetValue / 100)
            End Get
            Set(value As Single)
                _NetValue = value * 100
            End Set
        End Property

        Public Property LiqValue() As Single
            Get
                ' With hundredths, a raw 50000 reads as 500.
                Return (_LiqValue / 100)
            End Get
            Set(value As Single)
                _LiqValue = value * 100
            End Set
        End Property

        Public Property Booked() As Single
            Get
                Return (_Booked / 100)
            End Get
            Set(value As Single)
                _Booked = value * 100
            End Set
        End Property

        Public Property M2M() As Single
            Get
                Return (_M2M / 100)
            End Get
            Set(value As Single)
                _M2M = value * 100
            End Set
        End Property

        Public Property BkdM2M() As Single
            Get
                Return (_BkdM2M / 100)
            End Get
            Set(value As Single)
                _BkdM2M = value * 100
            End Set
        End Property

        Public Property GND() As Single
            Get
                Return (_GND / 100)
            End Get
            Set(value As Single)
                ' GND and PDE follow the same hundredths rule, so 1.5 is stored as 150.
                _GND = value * 100
            End Set
        End Property

        Public Property PDE() As Single
            Get
                Return (_PDE / 100)
            End Get
            Set(value As Single)
                _PDE = value * 100
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' The packet is 150 rows of 246 bytes, 36900 bytes, plus a 4-byte Pktcount, 36904 bytes in
    ''' all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stCommArbitrageReport1DetailsResponse
        Public Const cNoOfRecs As Int16 = 150
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stArbRep1BaseData() As stCommArbitrageRep1DetailsData
        Dim Pktcount As Int32
    End Structure


#End Region

#Region "MCX Commodity Position Limit"

    ''' <summary>
    ''' Text fields total 31 bytes, so one filler byte puts Expiry at offset 32. The numeric fields
    ''' are raw.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stCommodityPositionLimitData
        ''' <summary>
        ''' ClientCode takes bytes 0 to 9, ScripName 10 to 24 and Exch 25 to 30.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _ScripName() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Private _Exch() As Byte
        ''' <summary>
        ''' Expiry starts at 32, after the filler byte. The sixteen raw Int64 fields run to 159.
        ''' </summary>
        Public Expiry As Int64
        Public LongQty As Int64
        Public ShortQty As Int64
        Public LongQtyPerC As Int64
        Public OpenInterest As Int64
        Public ShortQtyPerC As Int64
        Public QtyAllowed As Int64
        Public OpenInterestPerc As Int64
        Public OIAllowed As Int64
        Public LongOI As Int64
        Public ShortOI As Int64
        Public LongAvail As Int64
        Public ShortAvail As Int64
        Public NetQty As Int64
        Public NetQtyPerc As Int64
        ''' <summary>
        ''' NetAvail ends the row at 160 bytes.
        ''' </summary>
        Public NetAvail As Int64


        Public Property ClientCode() As String
            Get
                ' All three getters here trim, so the padding added by the setters is dropped on
                ' read.
                Return Byte2String(_ClientCode).Trim
            End Get
            Set(value As String)
                _ClientCode = System.Text.Encoding.ASCII.GetBytes((value.PadRight(11).Remove(10)))
            End Set
        End Property
        Public Property Exch() As String
            Get
                Return Byte2String(_Exch).Trim
            End Get
            Set(value As String)
                ' Exch is 6 bytes wide here, one more than Exchange in the position rows.
                _Exch = System.Text.Encoding.ASCII.GetBytes((value.PadRight(7).Remove(6)))
            End Set
        End Property
        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName).Trim
            End Get
            Set(value As String)
                ' ScripName is padded or cut to 15 characters, the same width as in the SPAN rows.
                _ScripName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(16).Remove(15)))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' The packet is 100 rows of 160 bytes, 16000 bytes, plus a 4-byte Pktcount, 16004 bytes in
    ''' all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stCommodityPositionLimitDataResponse
        Public Const cNoOfRecs As Int16 = 100
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stPosnLimitData() As stCommodityPositionLimitData
        Dim Pktcount As Int32
    End Structure


#End Region

#Region "MCX_MCC Commodity Latest Span Report"
    ''' <summary>
    ''' The fields up to TenderMgn match the currency SPAN row, but from DeliveryMgn onward the
    ''' offsets differ, so one record cannot be read as the other. The 15-byte ScripName is followed
    ''' by one filler byte.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stCommodityLatestSPANData
        ''' <summary>
        ''' ScripName takes bytes 0 to 14, and LotSize starts at 16.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _ScripName() As Byte
        Dim LotSize As Int64
        Dim SPANMgnPerc As Int64
        Dim SPANMgnByShare As Int64
        Dim SPANMgnByLot As Int64
        ''' <summary>
        ''' MarketMovment is the 4-byte Int32 at 48, so TenderMgn starts at 52.
        ''' </summary>
        Dim MarketMovment As Int32
        Dim TenderMgn As Int64
        ''' <summary>
        ''' TenderMgnByShare at 60 takes the slot where the currency SPAN row has DeliveryMgn. From
        ''' here on the two layouts part.
        ''' </summary>
        Dim TenderMgnByShare As Int64
        Dim TenderMgnByLot As Int64
        Dim TotalMgnPerc As Int64
        Dim TotalMgnByShare As Int64
        ''' <summary>
        ''' DeliveryMgn sits at 92 here and Expiry at 100. In the currency SPAN row they sit at 60
        ''' and 68.
        ''' </summary>
        Dim DeliveryMgn As Int64
        Dim Expiry As Int64
        Dim AdditionalLongMgn As Int64
        Dim AdditionalShortMgn As Int64
        Dim SpecialLongMgn As Int64
        Dim SpecialShortMgn As Int64
        Dim AdditionalLongMgnByLot As Int64
        Dim AdditionalShortMgnByLot As Int64
        Dim SpecialLongMgnByLot As Int64
        Dim SpecialShortMgnByLot As Int64
        Dim TotalMgnByLot As Int64
        Dim TotalLongMgnByLot As Int64
        Dim TotalShortMgnByLot As Int64
        Dim ELMLongMgn As Int64
        Dim ELMShortMgn As Int64
        Dim ELMLongMgnPerc As Int64
        Dim ELMShortMgnPerc As Int64
        ''' <summary>
        ''' MktRate takes bytes 228 to 235, so each row is 236 bytes.
        ''' </summary>
        Dim MktRate As Int64
        Public Property ScripName() As String
            Get
                Return Byte2String(_ScripName).Trim
            End Get
            Set(value As String)
                ' ScripName is padded or cut to 15 characters before the bytes are stored.
                _ScripName = System.Text.Encoding.ASCII.GetBytes((value.PadRight(16).Remove(15)))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' The packet is 200 rows of 236 bytes, 47200 bytes, plus a 4-byte PktCount, 47204 bytes in
    ''' all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> _
    Structure stCommodityLatestSPANResponse
        ''' <summary>
        ''' This packet carries 200 rows, like the currency SPAN response.
        ''' </summary>
        Public Const cNoOfRecs As Int16 = 200
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> _
        Public stCommSPANdata() As stCommodityLatestSPANData
        ''' <summary>
        ''' PktCount sits at offset 47200, after the last row.
        ''' </summary>
        Dim PktCount As Int32
    End Structure

#End Region

End Module
