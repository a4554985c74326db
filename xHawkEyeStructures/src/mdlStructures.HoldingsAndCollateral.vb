' Defines the fixed-layout records that carry client positions, option positions, collateral
' holdings and position requests between client and server. Text is kept in fixed-length ASCII
' byte arrays: each string property pads or cuts its input to exactly the array's size on write
' and turns the bytes back into text through Byte2String on read. Amounts are held as Int64
' fixed-point numbers scaled by 100 or 10000 and exposed as Single properties that multiply on
' write and divide on read. In the structures marked Sequential, fields are laid out in
' declaration order under the stated packing, so field order, array sizes and scale factors form
' the byte format both sides must share. CollateralDataRepsonse sends up to 150 Collateral_Data
' records per packet with a record count, a completion flag and a packet counter.
Option Strict On

Imports System.Runtime.InteropServices

Partial Public Module mdlStructures

#Region "Holding Details Variables"

#Region "Real Time Position Structure"

    ''' <summary>
    ''' Holding Details Variables - used by Client and Server.
    ''' </summary>
    ''' <remarks>
    ''' Structure used for real time position updates 
    ''' </remarks>
    Partial Public Structure stClientPosnData

        ''' <summary>
        ''' Cash & Sqr is populated only from MSCORE
        ''' </summary>
        ''' <value>CSFO</value>
        ''' <returns>Category </returns>
        ''' <remarks></remarks>
        Public Property Category As String
            Get
                ' Reads back through Byte2String without Trim, unlike the MACode, MAName and
                ' ProductCode getters in this structure.
                Return Byte2String(_Category)
            End Get
            Set(value As String)
                ' PadRight(5) makes the text at least five characters long and Remove(4) drops
                ' everything from index 4 on, so exactly four characters remain: "FO" becomes "FO
                ' " and "CASHX" becomes "CASH". ASCII encoding gives one byte per character, so
                ' four bytes are stored. A Nothing value throws NullReferenceException at
                ' PadRight.
                _Category = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4)))
            End Set
        End Property

        ''' <summary>
        ''' Branch Code 
        ''' </summary>
        ''' <value>Text</value>
        ''' <returns>Branch Code</returns>
        ''' <remarks></remarks>
        Public Property BranchCode As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(value As String)
                ' Same pad-then-cut pattern at ten characters; a twelve-character branch code
                ' keeps only its first ten.
                _BranchCode = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10)))
            End Set
        End Property

        ''' <summary>
        ''' Branch Name
        ''' </summary>
        ''' <value>Text</value>
        ''' <returns>Branch Name</returns>
        ''' <remarks></remarks>
        Public Property BranchName As String
            Get
                Return Byte2String(_BranchName)
            End Get
            Set(value As String)
                ' Fixed at 50 bytes; Encoding.ASCII writes any non-ASCII character as '?'.
                _BranchName = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50)))
            End Set
        End Property

        ''' <summary>
        ''' Client's Name
        ''' </summary>
        ''' <value>Text</value>
        ''' <returns>Client Name</returns>
        ''' <remarks></remarks>
        Public Property ClientName As String
            Get
                Return Byte2String(_ClientName)
            End Get
            Set(value As String)
                ' Fixed at 50 bytes, the same width as BranchName.
                _ClientName = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50)))
            End Set
        End Property

        ''' <summary>
        ''' BSE Code to identify the scrip
        ''' </summary>
        ''' <value>CSCM</value>
        ''' <returns>BseCode</returns>
        ''' <remarks></remarks>
        Public Property BSEScripCode As String
            Get
                Return Byte2String(_BSEScripCode)
            End Get
            Set(value As String)
                ' Always ten characters, padded with spaces or cut at the tenth.
                _BSEScripCode = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10)))
            End Set
        End Property

        ''' <summary>
        ''' NSE Code to identify the scrip
        ''' </summary>
        ''' <value>CSCM</value>
        ''' <returns>NSE Symbol</returns>
        ''' <remarks></remarks>
        Public Property NSEScripCode As String
            Get
                Return Byte2String(_NSEScripCode)
            End Get
            Set(value As String)
                ' Always fifteen characters; a longer NSE code loses its tail.
                _NSEScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        ''' <summary>
        ''' Description about the scrip
        ''' </summary>
        ''' <value>CSCM</value>
        ''' <returns>ScripName</returns>
        ''' <remarks></remarks>
        Public Property ScripName As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(value As String)
                ' Always twenty characters, so a 25-character scrip name keeps only its first 20.
                _ScripName = System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20))
            End Set
        End Property

        ''' <summary>
        ''' Symbol of the Scrip
        ''' </summary>
        ''' <value>CRITERIA</value>
        ''' <returns>symbol </returns>
        ''' <remarks></remarks>
        Public Property SymbolSeries As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(value As String)
                ' Always fifty characters.
                _SymbolSeries = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        ''' <summary>
        ''' Shows the series of the trade
        ''' </summary>
        ''' <value></value>
        ''' <returns>Series</returns>
        ''' <remarks></remarks>
        Public Property Series As String
            Get
                Return Byte2String(_Series)
            End Get
            Set(value As String)
                ' Series holds exactly two characters: "EQ" is stored as is, a one-letter series
                ' gets a trailing space, and anything longer is cut to two.
                _Series = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(3).Remove(2)))
            End Set
        End Property

        ''' <summary>
        ''' Set First 3 bytes of ClientCode
        ''' </summary>
        ''' <value>CSCM</value>
        ''' <returns>ClientCode</returns>
        ''' <remarks></remarks>
        Public Property CCode As String
            Get
                Return Byte2String(_CCode)
            End Get
            Set(value As String)
                ' The setter keeps the first ten characters of the value, padded with spaces when
                ' shorter.
                _CCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' Firm Name of the Surveillance
        ''' </summary>
        ''' <value></value>
        ''' <returns>DealerId</returns>
        ''' <remarks></remarks>
        Public Property DealerId As String
            Get
                Return Byte2String(_DealerId)
            End Get
            Set(value As String)
                ' Always ten characters.
                _DealerId = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10)))
            End Set
        End Property

        ''' <summary>
        ''' Family Code to which the client belongs to
        ''' </summary>
        ''' <value>CSCM</value>
        ''' <returns>MA code</returns>
        ''' <remarks></remarks>
        Public Property MACode As String
            Get
                ' Trims the decoded text, so the padding spaces added by the setter do not reach
                ' callers. In this structure only MACode, MAName and ProductCode trim on read.
                Return Byte2String(_MACode).Trim
            End Get
            Set(value As String)
                _MACode = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10)))
            End Set
        End Property

        ''' <summary>
        ''' Name of the Family code
        ''' </summary>
        ''' <value>CSCM</value>
        ''' <returns>MA Name</returns>
        ''' <remarks></remarks>
        Public Property MAName As String
            Get
                ' Stored at fifty characters and returned trimmed.
                Return Byte2String(_MAName).Trim
            End Get
            Set(value As String)
                _MAName = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50)))
            End Set
        End Property

        ''' <summary>
        ''' ProductCode
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ProductCode As String
            Get
                ' Trimmed on read like MACode.
                Return Byte2String(_ProductCOde).Trim
            End Get
            Set(value As String)
                ' Ten characters, padded or cut.
                _ProductCOde = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10)))
            End Set
        End Property

        ''' <summary>
        ''' Instrument 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Instrument As String
            Get
                Return Byte2String(_Instrument)
            End Get
            Set(value As String)
                ' Fifteen characters, padded or cut.
                _Instrument = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15)))
            End Set
        End Property

        ''' <summary>
        ''' Determines the category of the scrip
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AZCat() As String
            Get
                Return Byte2String(_AZCat)
            End Get
            Set(value As String)
                ' PadRight(2).Remove(1) keeps a single character; an empty string is stored as one
                ' space.
                _AZCat = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(2).Remove(1)))
            End Set
        End Property

        ''' <summary>
        ''' Last Rate quoted in the market
        ''' </summary>
        ''' <value>Last Rate</value>
        ''' <returns>Last Rate</returns>
        ''' <remarks></remarks>
        Public Property Rate() As Single
            Get
                ' Fixed point with four decimals: the field holds the rate times 10000, so a
                ' stored 1234500 reads back as 123.45. Dividing by a Single literal keeps the
                ' arithmetic in Single.
                Return CSng((_Rate / 10000.0F))
            End Get
            Set(value As Single)
                ' Multiplies by 10000 and rounds with CLng, which rounds exact halves to the even
                ' neighbour; 123.45 is stored as 1234500. A scaled value beyond the Int64 range
                ' throws OverflowException.
                _Rate = CLng((value) * 10000)
            End Set
        End Property

        ''' <summary>
        ''' Average Buy Rate of the scrip for a client
        ''' </summary>
        ''' <value>BuyAverageRate</value>
        ''' <returns>Buy Average Rate</returns>
        ''' <remarks></remarks>
        Public Property BuyAvgRate() As Single
            Get
                ' Same four-decimal scale as Rate, so a buy average of 98.7654 is stored as
                ' 987654.
                Return CSng((_BuyAvgRate / 10000.0F))
            End Get
            Set(value As Single)
                _BuyAvgRate = CLng((value) * 10000)
            End Set
        End Property

        ''' <summary>
        ''' Liquid Value of the scrip.
        ''' </summary>
        ''' <value>BuyAverageRate</value>
        ''' <returns>Buy Average Rate</returns>
        ''' <remarks></remarks>
        Public Property LiqVal() As Single
            Get
                ' Liquid value also uses the four-decimal scale, unlike the margin and value
                ' amounts further down, which use two.
                Return CSng((_LiqVal / 10000.0F))
            End Get
            Set(value As Single)
                _LiqVal = CLng((value) * 10000)
            End Set
        End Property

#Region "Client HoldingDetails"

        ''' <summary>
        ''' Market to Market of the scrip
        ''' </summary>
        ''' <value>Liquid Value</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property M2M() As Single
            Get
                ' M2M keeps four decimals; -152.5 is stored as -1525000.
                Return CSng((_M2M / 10000.0F))
            End Get
            Set(value As Single)
                _M2M = CLng((value) * 10000)
            End Set
        End Property

        ''' <summary>
        ''' Profit / Loss Booked from trading scrip.
        ''' </summary>
        ''' <value>Book Profit / Loss from the scrip</value>
        ''' <returns>Book Profit / Loss from trade</returns>
        ''' <remarks></remarks>
        Public Property Bkd() As Single
            Get
                ' Booked profit or loss uses the same four-decimal scale, and negative values
                ' round-trip with their sign.
                Return CSng((_Bkd / 10000.0F))
            End Get
            Set(value As Single)
                _Bkd = CLng((value) * 10000)
            End Set
        End Property

        ''' <summary>
        ''' Market to Market of the booked tarde.
        ''' </summary>
        ''' <value>MTM of blocked trade</value>
        ''' <returns>MTM of Book Profit / Loss</returns>
        ''' <remarks></remarks>
        Public Property BkdM2M() As Single
            Get
                ' Four-decimal scale, matching Bkd.
                Return CSng((_BkdM2M / 10000.0F))
            End Get
            Set(value As Single)
                _BkdM2M = CLng((value) * 10000)
            End Set
        End Property


#End Region

        ''' <summary>
        ''' Average Sell Rate of the scrip for a client
        ''' </summary>
        ''' <value>Sell Average Rate for a scrip</value>
        ''' <returns>Sell Average Rate for a scrip</returns>
        ''' <remarks></remarks>
        Public Property SellAvgRate() As Single
            Get
                ' Same four-decimal scale as BuyAvgRate.
                Return CSng((_SellAvgRate / 10000.0F))
            End Get
            Set(value As Single)
                _SellAvgRate = CLng((value) * 10000)
            End Set
        End Property

        ''' <summary>
        ''' Last Quoted Price of the scrip from the Market
        ''' </summary>
        ''' <value>Last Quoted rate of scrip</value>
        ''' <returns>Last QUoted Price of scrip</returns>
        ''' <remarks></remarks>
        Public Property LastRate() As Single
            Get
                ' LastRate here keeps four decimals (scale 10000), while the LastRate of
                ' stAllClientPositionData, stOptionData and Collateral_Data uses scale 100. Raw
                ' values therefore cannot be copied between these structures without rescaling.
                Return CSng((_LastRate / 10000.0F))
            End Get
            Set(value As Single)
                _LastRate = CLng((value) * 10000)
            End Set
        End Property

#Region "FO Holding Details"

        ''' <summary>
        ''' SPAN Margin applicable on FO positions.
        ''' </summary>
        ''' <value>SPAN Margin value</value>
        ''' <returns>Span Margin Value</returns>
        ''' <remarks></remarks>
        Public Property SPANMgn() As Single
            Get
                ' Margins use two-decimal fixed point: 2500.75 is stored as 250075 and divided
                ' back by 100 on read.
                Return CSng((_SPANMgn / 100.0F))
            End Get
            Set(value As Single)
                ' CLng rounding drops anything beyond the second decimal.
                _SPANMgn = CLng((value) * 100)
            End Set
        End Property

        ''' <summary>
        ''' Price Denominator used to determine price value
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Price_Denominator() As Single
            Get
                ' Two-decimal scale, so a denominator of 1 is stored as 100.
                Return CSng((_Price_Denominator / 100.0F))
            End Get
            Set(value As Single)
                _Price_Denominator = CLng((value) * 100)
            End Set
        End Property

        ''' <summary>
        ''' Denominators and numerators share the two-decimal scale; 0.5 round-trips as a stored 50.
        ''' </summary>
        Public Property General_Denominator() As Single
            Get
                Return CSng((_General_Denominator / 100.0F))
            End Get
            Set(value As Single)
                _General_Denominator = CLng((value) * 100)
            End Set
        End Property

        ''' <summary>
        ''' Two-decimal scale, like General_Denominator.
        ''' </summary>
        Public Property General_Numerator() As Single
            Get
                Return CSng((_General_Numerator / 100.0F))
            End Get
            Set(value As Single)
                _General_Numerator = CLng((value) * 100)
            End Set
        End Property

        ''' <summary>
        ''' Two-decimal scale, like Price_Denominator.
        ''' </summary>
        Public Property Price_Numerator() As Single
            Get
                Return CSng((_Price_Numerator / 100.0F))
            End Get
            Set(value As Single)
                _Price_Numerator = CLng((value) * 100)
            End Set
        End Property

        ''' <summary>
        ''' Exposure Margin applicable on FO positions.
        ''' </summary>
        ''' <value>Exposure Margin Value</value>
        ''' <returns>Exposure Margin Value</returns>
        ''' <remarks></remarks>
        Public Property ExpMgn() As Single
            Get
                ' Same two-decimal scale as SPANMgn.
                Return CSng((_ExpMgn / 100.0F))
            End Get
            Set(value As Single)
                _ExpMgn = CLng((value) * 100)
            End Set
        End Property

        ''' <summary>
        ''' Strike Price of the FO contract
        ''' </summary>
        ''' <value>Strike Price</value>
        ''' <returns>Strike Price</returns>
        ''' <remarks></remarks>
        Public Property StrikePrice() As Single
            Get
                ' Strike price uses the four-decimal scale here but two decimals in
                ' stAllClientPositionData, so 1500 is stored as 15000000 in this structure.
                Return CSng((_StrikePrice / 10000))
            End Get
            Set(value As Single)
                _StrikePrice = ((value) * 10000)
            End Set
        End Property

        ''' <summary>
        ''' Spot Price of the FO contract / Scrip
        ''' </summary>
        ''' <value>Spot Price</value>
        ''' <returns>Spot Price of Scrip</returns>
        ''' <remarks></remarks>
        Public Property SpotPrice() As Single
            Get
                ' Spot price keeps two decimals here, unlike Rate and LastRate in this structure.
                Return CSng((_SpotPrice / 100.0F))
            End Get
            Set(value As Single)
                _SpotPrice = CLng((value) * 100)
            End Set
        End Property

#End Region

#Region "Client Holding Details"

        ''' <summary>
        ''' Value of Buy Quantity prior to marketing opening.
        ''' </summary>
        ''' <value>BODQuantity * LastRate</value>
        ''' <returns>BODQty * LastRate</returns>
        ''' <remarks>BODQty * LastRate</remarks>
        Public Property BODValue As Single
            Get
                ' Two-decimal fixed point: 31575.5 is stored as 3157550. The value is whatever the
                ' caller sets; nothing here multiplies a quantity by LastRate.
                Return CSng((_BODValue / 100.0F))
            End Get
            Set(value As Single)
                _BODValue = CLng((value) * 100)
            End Set
        End Property

        ''' <summary>
        ''' This will store the value of the Buy Qty
        ''' </summary>
        ''' <value>BuyQty * LastRate</value>
        ''' <returns>BuyQty * LastRate</returns>
        ''' <remarks>BuyQty * LastRate</remarks>
        Public Property BuyValue As Single
            Get
                ' Two decimals, set by the caller rather than derived from a quantity and rate.
                Return CSng((_BuyValue / 100.0F))
            End Get
            Set(value As Single)
                _BuyValue = CLng((value) * 100)
            End Set
        End Property


        ''' <summary>
        ''' This will store the value of the Sell Qty
        ''' </summary>
        ''' <value>SellQty * LastRate</value>
        ''' <returns>SellQty * LastRate</returns>
        ''' <remarks>SellQty * LastRate</remarks>
        Public Property SellValue As Single
            Get
                ' Two decimals, set by the caller like BuyValue.
                Return CSng((_SellValue / 100.0F))
            End Get
            Set(value As Single)
                _SellValue = CLng((value) * 100)
            End Set
        End Property

        ''' <summary>
        ''' Net Value = (SellQty - Buy Qty) * LastRate
        ''' </summary>
        ''' <value>NetQty * LastRate</value>
        ''' <returns>SellQty * LastRate</returns>
        ''' <remarks>NetQty * LastRate</remarks>
        Public Property NetValue As Single
            Get
                ' Two decimals; the stored net value is whatever the caller supplies, and a
                ' negative figure round-trips with its sign.
                Return CSng((_NetValue / 100.0F))
            End Get
            Set(value As Single)
                _NetValue = CLng((value) * 100)
            End Set
        End Property

        ''' <summary>
        ''' Ledger Balance for a particular Branch.
        ''' </summary>
        ''' <value>Ledger for the Branch</value>
        ''' <returns>Returns Ledger Balance</returns>
        ''' <remarks>Ledger Balance of a particular Branch used to calculate Additional and Special Margin</remarks>
        Public Property Ledger As Single
            Get
                ' Two-decimal scale, so a ledger of -12345.67 is stored as -1234567.
                Return CSng((_Ledger / 100.0F))
            End Get
            Set(value As Single)
                _Ledger = CLng((value) * 100)
            End Set
        End Property

        ''' <summary>
        ''' Modified Ledger Balance for Clients.
        ''' </summary>
        ''' <value>Ledger for Clients</value>
        ''' <returns>Returns Modified Ledger Balance</returns>
        ''' <remarks>Modified Ledger Balance of Clients used to calculate Additional and Special Margin</remarks>
        Public Property LedBal As Single
            Get
                ' Two-decimal scale, the same as Ledger.
                Return CSng((_LedBal / 100.0F))
            End Get
            Set(value As Single)
                _LedBal = CLng((value) * 100)
            End Set
        End Property

        ''' <summary>
        ''' Haircut value to be deducted from collateral.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>Value to be deducted from collateral</remarks>
        Public Property Haircut As Single
            Get
                ' Two-decimal scale, so a haircut of 750.25 is stored as 75025.
                Return CSng((_HairCut / 100.0F))
            End Get
            Set(value As Single)
                _HairCut = CLng((value) * 100)
            End Set
        End Property

        ''' <summary>
        ''' Total Liquid Value for Float calculation.
        ''' </summary>
        ''' <value>Liquid Value for Client for Float Calculation</value>
        ''' <returns>Liquid Value for Float Calculation</returns>
        ''' <remarks>Liquid Value of Client(liquid holding + block deal collateral) used in Float calculation.</remarks>
        Public Property TotValAHC As Single
            Get
                ' Two-decimal scale like the other client holding amounts.
                Return CSng((_TotValAHC / 100.0F))
            End Get
            Set(value As Single)
                _TotValAHC = CLng((value) * 100)
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Additional Margin charged for a client.
        ''' </summary>
        ''' <value>Additional Margin charged for a Branch</value>
        ''' <returns>Additional Margin charged for the client</returns>
        ''' <remarks></remarks>
        Public Property AdditionalMgn As Single
            Get
                ' Two-decimal scale.
                Return CSng((_AdditionalMgn / 100.0F))
            End Get
            Set(value As Single)
                _AdditionalMgn = CLng((value) * 100)
            End Set
        End Property

        ''' <summary>
        ''' Special Margin to be charged for a Client.
        ''' </summary>
        ''' <value>Special Margin charged for a Branch</value>
        ''' <returns>Special Margin charged to Client</returns>
        ''' <remarks></remarks>
        Public Property SpecialMgn As Single
            Get
                ' Two-decimal scale.
                Return CSng((_SpecialMgn / 100.0F))
            End Get
            Set(value As Single)
                _SpecialMgn = CLng((value) * 100)
            End Set
        End Property

        ''' <summary>
        ''' Tender Margin to be charged for a Client.
        ''' </summary>
        ''' <value>Tender Margin charged for a Branch</value>
        ''' <returns>Tender Margin charged to Client</returns>
        ''' <remarks></remarks>
        Public Property TenderMgn As Single
            Get
                ' Two-decimal scale.
                Return CSng((_TenderMgn / 100.0F))
            End Get
            Set(value As Single)
                _TenderMgn = CLng((value) * 100)
            End Set
        End Property

        ''' <summary>
        ''' Total Margin Value.
        ''' </summary>
        ''' <value>Total Margin Value</value>
        ''' <returns>Total Margin Value</returns>
        ''' <remarks>Total Margin Value = Additional Margin + Special Margin + Tender Margin</remarks>
        Public Property TotalMgn As Single
            Get
                ' Stored on its own: nothing in this structure adds Additional, Special and Tender
                ' margins, so the caller must set the total.
                Return CSng((_TotalMgn / 100.0F))
            End Get
            Set(value As Single)
                _TotalMgn = CLng((value) * 100)
            End Set
        End Property

        ''' <summary>
        ''' A quantity kept with two decimals, so 100 shares are stored as 10000.
        ''' </summary>
        Public Property NBFCQty As Single
            Get
                Return CSng((_NBFCQty / 100.0F))
            End Get
            Set(value As Single)
                _NBFCQty = CLng((value) * 100)
            End Set
        End Property

#Region "MarginHoldingDetails"
        ''' <summary>
        ''' Same two-decimal quantity scale as NBFCQty.
        ''' </summary>
        Public Property IntraQty As Single
            Get
                Return CSng((_IntraQty / 100.0F))
            End Get
            Set(value As Single)
                _IntraQty = CLng((value) * 100)
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Family Name used for Consolidated Report
        ''' </summary>
        ''' <value>Family Name used for Consolidated Report.</value>
        ''' <returns>Family Name used for Consolidated Report.</returns>
        ''' <remarks></remarks>
        Public Property FamilyName As String
            Get
                Return Byte2String(_FamilyName)
            End Get
            Set(value As String)
                ' The widest text value here: padded or cut to exactly 100 characters.
                _FamilyName = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(101).Remove(100)))
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Holding Details Variables - used by Client and Server.
    ''' </summary>
    ''' <remarks>
    ''' Structure used for real time Position query
    ''' </remarks>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stAllClientPositionData
        '' Structure For Reports Data

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public _BranchCode As Byte()
        ''' <summary>
        ''' The setter keeps the array length at ten bytes, equal to SizeConst:=10 on _BranchCode,
        ''' which the ByValArray marshalling of that field relies on; change both sizes together.
        ''' </summary>
        Public Property BranchCode As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(value As String)
                _BranchCode = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10)))
            End Set
        End Property

        ''' <summary>
        ''' In a Sequential structure only fields occupy bytes, in declaration order, so _ClientCode
        ''' comes directly after _BranchCode; the properties placed between fields do not affect the
        ''' layout.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode As Byte()
        Public Property ClientCode As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(value As String)
                _ClientCode = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10)))
            End Set
        End Property

        ''' <summary>
        ''' The scrip fields follow in this order at 10, 15, 20 and 50 bytes, and each setter below
        ''' writes the matching length.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BSEScripCode As Byte()

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _NSEScripCode As Byte()

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Private _ScripName As Byte()

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries As Byte()
        ''' <summary>
        ''' The properties are declared in a different order from the fields; only the field order
        ''' above decides where the bytes go.
        ''' </summary>
        Public Property NSEScripCode As String
            Get
                Return Byte2String(_NSEScripCode)
            End Get
            Set(value As String)
                _NSEScripCode = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15)))
            End Set
        End Property

        Public Property BSEScripCode As String
            Get
                Return Byte2String(_BSEScripCode)
            End Get
            Set(value As String)
                _BSEScripCode = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10)))
            End Set
        End Property

        Public Property ScripName As String
            Get
                Return Byte2String(_ScripName)
            End Get
            Set(value As String)
                _ScripName = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(21).Remove(20)))
            End Set
        End Property
        Public Property SymbolSeries As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(value As String)
                _SymbolSeries = System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50))
            End Set
        End Property

        ''' <summary>
        ''' Three bytes, placed after the 50-byte symbol.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Private _Exchange As Byte()
        Public Property Exchange As String
            Get
                Return Byte2String(_Exchange)
            End Get
            Set(value As String)
                ' Keeps three characters: "NSE" stays as is and "NSEFO" is cut to "NSE".
                _Exchange = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(4).Remove(3)))
            End Set
        End Property

        ''' <summary>
        ''' With _Category the text fields total 122 bytes (10+10+10+15+20+50+3+4). That offset is
        ''' even, so under Pack:=2 the Int64 fields that follow start at byte 122 with no padding.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Private _Category As Byte()

        Public Property Category As String
            Get
                Return Byte2String(_Category)
            End Get
            Set(value As String)
                _Category = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4)))
            End Set
        End Property

#Region "Holding Details Variables"
        ''' <summary>
        ''' Quantities and Expiry are raw Int64 fields; this structure applies no scaling to them.
        ''' </summary>
        Public BOD As Int64
        Public BuyQty As Int64
        Public SellQty As Int64
        Public Expiry As Int64

        ''' <summary>
        ''' These are raw Int64s, unlike the scaled Single properties of the same names in
        ''' stClientPosnData, so the code that fills them decides their scale.
        ''' </summary>
        Public BuyValue As Int64
        Public SellValue As Int64
        Public NetValue As Int64

        Private _Rate As Int64
        ''' <summary>
        ''' Four-decimal scale, matching Rate in stClientPosnData.
        ''' </summary>
        Public Property Rate() As Single
            Get
                Return CSng((_Rate / 10000))
            End Get
            Set(value As Single)
                _Rate = CLng((value) * 10000)
            End Set
        End Property
        Private _BuyPrice As Int64

        ''' <summary>
        ''' Four-decimal scale: 245.1234 is stored as 2451234.
        ''' </summary>
        Public Property BuyPrice() As Single
            Get
                Return CSng((_BuyPrice / 10000))
            End Get
            Set(value As Single)
                _BuyPrice = CLng((value) * 10000)
            End Set
        End Property
        Private _SellPrice As Int64



#Region "Client HoldingDetails"
        ''' <summary>
        ''' Four-decimal scale, the same as BuyPrice.
        ''' </summary>
        Public Property SellPrice() As Single
            Get
                Return CSng((_SellPrice / 10000))
            End Get
            Set(value As Single)
                _SellPrice = CLng((value) * 10000)
            End Set
        End Property
#End Region

        Private _LastRate As Int64
        ''' <summary>
        ''' Last Rate quoted in the market
        ''' </summary>
        ''' <value>Last Rate</value>
        ''' <returns>Last Rate</returns>
        ''' <remarks></remarks>
        Public Property LastRate() As Single
            Get
                ' Two decimals here: 245.3 is stored as 24530, a hundredth of what
                ' stClientPosnData stores for the same price.
                Return CSng((_LastRate / 100))
            End Get
            Set(value As Single)
                _LastRate = CLng((value) * 100)
            End Set
        End Property

        Private _SPANMgn As Int64
        ''' <summary>
        ''' Two-decimal margin scale, matching stClientPosnData.
        ''' </summary>
        Public Property SPANMgn() As Single
            Get
                Return CSng((_SPANMgn / 100))
            End Get
            Set(value As Single)
                _SPANMgn = CLng((value) * 100)
            End Set
        End Property
        Private _ExpMgn As Int64

#Region "FO Holding Details"
        ''' <summary>
        ''' Two-decimal scale, the same as SPANMgn.
        ''' </summary>
        Public Property ExpMgn() As Single
            Get
                Return CSng((_ExpMgn / 100))
            End Get
            Set(value As Single)
                _ExpMgn = CLng((value) * 100)
            End Set
        End Property
        ''' <summary>
        ''' _SpotPrice is declared before _StrikePrice, which fixes their byte order whatever the
        ''' order of the properties below.
        ''' </summary>
        Private _SpotPrice As Int64
        Private _StrikePrice As Int64
        ''' <summary>
        ''' Two decimals here, while stClientPosnData stores strike price with four.
        ''' </summary>
        Public Property StrikePrice() As Single
            Get
                Return CSng((_StrikePrice / 100))
            End Get
            Set(value As Single)
                _StrikePrice = CLng((value) * 100)
            End Set
        End Property
        ''' <summary>
        ''' Two-decimal scale.
        ''' </summary>
        Public Property SpotPrice() As Single
            Get
                Return CSng((_SpotPrice / 100))
            End Get
            Set(value As Single)
                _SpotPrice = CLng((value) * 100)
            End Set
        End Property
#End Region

#End Region
    End Structure

    ''' <summary>
    ''' Holding Details Variables - used by Client and Server.
    ''' </summary>
    ''' <remarks>
    ''' Structure used for real time Position query
    ''' </remarks>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stOptionData

        ''' <summary>
        ''' The layout begins with 15 bytes of NSE code, then 50 bytes of symbol and 15 bytes of
        ''' expiry text, 80 bytes in all before the first Int64.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _NSEScripCode As Byte()
        ''' <summary>
        ''' NSE Code to identify the scrip
        ''' </summary>
        ''' <value>CSCM</value>
        ''' <returns>NSE Symbol</returns>
        ''' <remarks></remarks>
        Public Property NSEScripCode As String
            Get
                Return Byte2String(_NSEScripCode)
            End Get
            Set(value As String)
                ' Always fifteen characters, padded or cut.
                _NSEScripCode = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15)))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Private _SymbolSeries As Byte()
        ''' <summary>
        ''' Symbol of the Scrip
        ''' </summary>
        ''' <value>CRITERIA</value>
        ''' <returns>symbol </returns>
        ''' <remarks></remarks>
        Public Property SymbolSeries As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(value As String)
                ' Always fifty characters.
                _SymbolSeries = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(51).Remove(50)))
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _Expiry As Byte()
        ''' <summary>
        ''' Expiry is fifteen characters of text here, whereas stAllClientPositionData carries
        ''' Expiry as an Int64.
        ''' </summary>
        Public Property Expiry As String
            Get
                ' Trims on read, so the setter's padding spaces are not returned.
                Return Byte2String(_Expiry).Trim
            End Get
            Set(value As String)
                _Expiry = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15)))
            End Set
        End Property

#Region "Holding Details Variables"

        ''' <summary>
        ''' Raw quantities; NetQty is stored as given, not computed from BuyQty and SellQty.
        ''' </summary>
        Public BOD As Int64
        Public BuyQty As Int64
        Public SellQty As Int64
        Public NetQty As Int64

#End Region

        Private _Rate As Int64
        ''' <summary>
        ''' Four-decimal scale.
        ''' </summary>
        Public Property Rate() As Single
            Get
                Return CSng((_Rate / 10000))
            End Get
            Set(value As Single)
                _Rate = CLng(value * 10000)
            End Set
        End Property

        Private _LastRate As Int64
        ''' <summary>
        ''' LastRate and SpotPrice use two decimals, while the price, value and M2M fields below use
        ''' four.
        ''' </summary>
        Public Property LastRate() As Single
            Get
                Return CSng((_LastRate / 100))
            End Get
            Set(value As Single)
                _LastRate = CLng((value) * 100)
            End Set
        End Property

        Private _SpotPrice As Int64
        Public Property SpotPrice() As Single
            Get
                Return CSng((_SpotPrice / 100))
            End Get
            Set(value As Single)
                ' Two-decimal scale, matching LastRate.
                _SpotPrice = CLng((value) * 100)
            End Set
        End Property

        Private _BuyPrice As Int64
        ''' <summary>
        ''' Four-decimal scale: 12.35 is stored as 123500.
        ''' </summary>
        Public Property BuyPrice() As Single
            Get
                Return CSng((_BuyPrice / 10000))
            End Get
            Set(value As Single)
                _BuyPrice = CLng((value) * 10000)
            End Set
        End Property

        Private _SellPrice As Int64
        ''' <summary>
        ''' Four-decimal scale, like BuyPrice.
        ''' </summary>
        Public Property SellPrice() As Single
            Get
                Return CSng((_SellPrice / 10000))
            End Get
            Set(value As Single)
                _SellPrice = CLng((value) * 10000)
            End Set
        End Property

        Private _BuyValue As Int64
        ''' <summary>
        ''' BuyValue and SellValue here use four decimals, whereas stClientPosnData stores amounts
        ''' of the same names with two.
        ''' </summary>
        Public Property BuyValue() As Single
            Get
                Return CSng((_BuyValue / 10000))
            End Get
            Set(value As Single)
                _BuyValue = CLng((value) * 10000)
            End Set
        End Property

        Private _SellValue As Int64
        Public Property SellValue() As Single
            Get
                Return CSng((_SellValue / 10000))
            End Get
            Set(value As Single)
                _SellValue = CLng((value) * 10000)
            End Set
        End Property

        Private _TotalValue As Int64
        ''' <summary>
        ''' Four-decimal scale like the other value fields in this structure.
        ''' </summary>
        Public Property TotalValue() As Single
            Get
                Return CSng((_TotalValue / 10000))
            End Get
            Set(value As Single)
                _TotalValue = CLng((value) * 10000)
            End Set
        End Property

        Private _OptBuySell As Int64
        ''' <summary>
        ''' Scaled by 10000 like the other amounts around it.
        ''' </summary>
        Public Property OptBuySell() As Single
            Get
                Return CSng((_OptBuySell / 10000))
            End Get
            Set(value As Single)
                _OptBuySell = CLng((value) * 10000)
            End Set
        End Property

        Private _OptionM2M As Int64
        ''' <summary>
        ''' Option M2M
        ''' </summary>
        ''' <value>Option M2M</value>
        ''' <returns>Option M2M</returns>
        ''' <remarks></remarks>
        Public Property OptionM2M() As Single
            Get
                Return CSng((_OptionM2M / 10000))
            End Get
            Set(value As Single)
                _OptionM2M = CLng((value) * 10000)
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Used for maintaining Holding Details and Margin Details.
    ''' </summary>
    ''' <remarks></remarks>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure CollateralDataRepsonse
        ''' <summary>
        ''' Each packet reserves room for exactly 150 records because this constant is the SizeConst
        ''' of Data; Recs tells the receiver how many of them hold data.
        ''' </summary>
        Public Const cNoOfRecs As Integer = 150
        ''' <summary>
        ''' Nothing here checks Recs against cNoOfRecs; readers should use only the first Recs
        ''' entries of Data.
        ''' </summary>
        Public Recs As Short

        ''' <summary>
        ''' The array is marshalled inline at a fixed length of cNoOfRecs, so it should be allocated
        ''' with exactly that many elements before the structure is marshalled.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cNoOfRecs)> Public Data() As Collateral_Data

        ''' <summary>
        ''' The flag is kept as one byte so its size in the layout does not depend on how Boolean is
        ''' marshalled.
        ''' </summary>
        Private _SendComp As Byte

        Public Property SendComp() As Boolean
            Get
                ' Only a stored 1 reads as True; any other byte, including the 0 of a default
                ' structure, reads as False.
                Return _SendComp = 1
            End Get
            Set(value As Boolean)
                ' Writes only 1 or 0, the values the getter tests for.
                If (value) Then
                    _SendComp = 1
                Else
                    _SendComp = 0
                End If
            End Set
        End Property

        ''' <summary>
        ''' Follows the one-byte flag; Pack:=2 places one pad byte before it so it starts at an even
        ''' offset.
        ''' </summary>
        Public Pktcount As Integer
    End Structure

    ''' <summary>
    ''' Pack:=1 leaves no padding, unlike the Pack:=2 structures around it. The six text arrays take
    ''' 10+10+10+15+30+30 = 105 bytes and the thirty Int64 fields follow from byte 105, which makes
    ''' each record 345 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)>
    Public Structure Collateral_Data
        ''' <summary>
        ''' Client code is the first field of each record.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode As Byte()
        Public Property ClientCode As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(value As String)
                ' Always ten characters, padded or cut.
                _ClientCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' Declared Public, unlike the other text arrays here, so callers can write it directly
        ''' without going through the padding setter.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Public _BranchCode As Byte()
        Public Property BranchCode As String
            Get
                Return Byte2String(_BranchCode)
            End Get
            Set(value As String)
                _BranchCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        ''' <summary>
        ''' BSE code precedes the NSE code in the byte layout even though the properties appear in
        ''' the opposite order.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BSEScripCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _NSEScripCode As Byte()

        Public Property NSEScripCode As String
            Get
                Return Byte2String(_NSEScripCode)
            End Get
            Set(value As String)
                ' Always fifteen characters.
                _NSEScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        ''' <summary>
        ''' The symbol is 30 bytes here, shorter than the 50-byte symbol in the position structures,
        ''' so the setter cuts longer symbols at 30 characters.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _SymbolSeries As Byte()
        Public Property BSEScripCode As String
            Get
                Return Byte2String(_BSEScripCode)
            End Get
            Set(value As String)

                ' Always ten characters, padded or cut.
                _BSEScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property SymbolSeries As String
            Get
                Return Byte2String(_SymbolSeries)
            End Get
            Set(value As String)
                ' Thirty characters, matching SizeConst:=30 on _SymbolSeries.
                _SymbolSeries = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        ''' <summary>
        ''' The last text field; the Int64 fields start right after it.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Private _Approved As Byte()

        ''' <summary>
        ''' First Int64 in the layout; exposed through the two-decimal LastRate property.
        ''' </summary>
        Private _LastRate As Int64
        ''' <summary>
        ''' These public quantity and value fields are raw Int64s with no conversion in this
        ''' structure.
        ''' </summary>
        Public BENQty As Int64
        Public IntraDayQty As Int64
        Public TotalQty As Int64
        Public DPQty As Int64
        Public LiqValue As Int64
        Public HairCutVal As Int64
        Public AHCVal As Int64
        Public Colletral As Int64
        Public MTM As Int64

        ''' <summary>
        ''' These private fields are reached only through the two-decimal Single properties in the
        ''' Clientcollateraldetails region.
        ''' </summary>
        Private _NetBenQty As Int64
        Private _CollatQty As Int64

        Private _LiqValueCollat As Int64
        Private _AHCCollat As Int64
        Private _NBFCAHCCollat As Int64
        Private _TotalHolding As Int64
        Private _TotalHoldingAHC As Int64
        Private _MTFHolding As Int64
        Private _MTFHoldingAHC As Int64

        ''' <summary>
        ''' Raw public Int64 values with no scaling property.
        ''' </summary>
        Public LiqValueNBFC As Int64
        Public NetFund As Int64
        Public NBFCLedger As Int64
        Public NBFCValue As Int64
        Public NBFCAferAHC As Int64

        Public NBFCQty As Int64
        Public MTFQty As Int64

        ''' <summary>
        ''' These four are Public and also wrapped by scaled properties below; writing a raw field
        ''' directly skips the multiply by 100, so 12.5 must be written as 1250.
        ''' </summary>
        Public _ExchVar As Int64
        Public _ExchElm As Int64
        Public _VarNet As Int64
        Public _VarElm As Int64

#Region "ExchangeCollateralDetails"
        Public Property ExchVar As Single
            Get
                ' Two-decimal scale: a stored 1250 reads as 12.5.
                Return CSng((_ExchVar / 100))
            End Get
            Set(value As Single)
                _ExchVar = CLng((value) * 100)
            End Set
        End Property
        Public Property ExchElm As Single
            Get
                Return CSng((_ExchElm / 100))
            End Get
            Set(value As Single)
                _ExchElm = CLng((value) * 100)
            End Set
        End Property
        Public Property VarNet As Single
            Get
                Return CSng((_VarNet / 100))
            End Get
            Set(value As Single)
                _VarNet = CLng((value) * 100)
            End Set
        End Property
        Public Property VarElm As Single
            Get
                Return CSng((_VarElm / 100))
            End Get
            Set(value As Single)
                _VarElm = CLng((value) * 100)
            End Set
        End Property
#End Region

        Public Property Approved As String
            Get
                ' Returned without Trim, so the setter's padding comes back through Byte2String.
                Return Byte2String(_Approved)
            End Get
            Set(value As String)
                ' Approved is stored in a 30-byte array, and the setter writes exactly 30 bytes
                ' to match SizeConst.
                _Approved = System.Text.Encoding.ASCII.GetBytes(value.PadRight(31).Remove(30))
            End Set
        End Property

        Public Property LastRate As Single
            Get
                ' Two-decimal scale: 245.35 is stored as 24535.
                Return CSng((_LastRate / 100))
            End Get
            Set(value As Single)
                _LastRate = CLng((value) * 100)
            End Set
        End Property

#Region "Clientcollateraldetails"
        ''' <summary>
        ''' Quantities in this region also use two decimals, so a net BEN quantity of 40 shares is
        ''' stored as 4000.
        ''' </summary>
        Public Property NetBenQty As Single
            Get
                Return CSng((_NetBenQty / 100))
            End Get
            Set(value As Single)
                _NetBenQty = CLng((value) * 100)
            End Set
        End Property
        ''' <summary>
        ''' Two-decimal quantity scale.
        ''' </summary>
        Public Property CollatQty As Single
            Get
                Return CSng((_CollatQty / 100))
            End Get
            Set(value As Single)
                _CollatQty = CLng((value) * 100)
            End Set
        End Property
        ''' <summary>
        ''' Two-decimal value scale.
        ''' </summary>
        Public Property LiqValueCollat As Single
            Get
                Return CSng((_LiqValueCollat / 100))
            End Get
            Set(value As Single)
                _LiqValueCollat = CLng((value) * 100)
            End Set
        End Property
        ''' <summary>
        ''' Two-decimal value scale, like LiqValueCollat.
        ''' </summary>
        Public Property AHCCollat As Single
            Get
                Return CSng((_AHCCollat / 100))
            End Get
            Set(value As Single)
                _AHCCollat = CLng((value) * 100)
            End Set
        End Property
        ''' <summary>
        ''' Two-decimal value scale.
        ''' </summary>
        Public Property NBFCAHCCollat As Single
            Get
                Return CSng((_NBFCAHCCollat / 100))
            End Get
            Set(value As Single)
                _NBFCAHCCollat = CLng((value) * 100)
            End Set
        End Property
        ''' <summary>
        ''' Two-decimal value scale.
        ''' </summary>
        Public Property TotalHolding As Single
            Get
                Return CSng((_TotalHolding / 100))
            End Get
            Set(value As Single)
                _TotalHolding = CLng((value) * 100)
            End Set
        End Property
        ''' <summary>
        ''' Two-decimal value scale.
        ''' </summary>
        Public Property TotalHoldingAHC As Single
            Get
                Return CSng((_TotalHoldingAHC / 100))
            End Get
            Set(value As Single)
                _TotalHoldingAHC = CLng((value) * 100)
            End Set
        End Property
        Public Property MTFHolding As Single
            Get
                ' Same two-decimal scale as the neighbouring holding properties.
                Return CSng(_MTFHolding / 100)
            End Get
            Set(value As Single)
                _MTFHolding = CLng(value * 100)
            End Set
        End Property
        Public Property MTFHoldingAHC As Single
            Get
                ' Two-decimal value scale.
                Return CSng((_MTFHoldingAHC / 100))
            End Get
            Set(value As Single)
                _MTFHoldingAHC = CLng((value) * 100)
            End Set
        End Property
#End Region

    End Structure

    ''' <summary>
    ''' Used for maintaining Holding Details and Margin Details.
    ''' </summary>
    ''' <remarks></remarks>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stCashHoldingDetailData

        ''' <summary>
        ''' The two code arrays take 25 bytes, an odd offset, so Pack:=2 inserts one pad byte and
        ''' BENQty starts at byte 26.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _BSEScripCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Private _NSESymbol As Byte()

        ''' <summary>
        ''' Every numeric member of this structure is a raw Int64 with no scaling property; LastRate
        ''' in particular is an unconverted Int64 here, unlike the Single LastRate properties
        ''' elsewhere.
        ''' </summary>
        Public BENQty As Int64
        Public CollateralQty As Int64
        Public DPQTY As Int64
        Public OBNQty As Int64
        Public NBFCQty As Int64
        Public IntraDayQty As Int64

        ''' <summary>
        ''' The net quantities are stored alongside the gross ones; nothing here derives one from
        ''' the other.
        ''' </summary>
        Public NetQty As Int64
        Public NetBenQty As Int64
        Public NetCollateralQty As Int64
        Public NetDPQty As Int64
        Public NetOBNQty As Int64
        Public NetNBFCQty As Int64
        Public LastRate As Int64

        Public Property BSEScripCode As String
            Get
                Return Byte2String(_BSEScripCode)
            End Get
            Set(value As String)
                ' Always ten characters, padded or cut.
                _BSEScripCode = System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10))
            End Set
        End Property

        Public Property NSESymbol As String
            Get
                Return Byte2String(_NSESymbol)
            End Get
            Set(value As String)
                ' Always fifteen characters.
                _NSESymbol = System.Text.Encoding.ASCII.GetBytes(value.PadRight(16).Remove(15))
            End Set
        End Property

        ''' <summary>
        ''' _Category follows the thirteen Int64s and starts at byte 130 (26 + 13 × 8). Its 4 bytes
        ''' bring the next offset to 134, which is even, so HairCutVal needs no padding.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Private _Category As Byte()
        Public Property Category As String
            Get
                Return Byte2String(_Category)
            End Get
            Set(value As String)
                ' Exactly four characters, the same pattern as Category in the other structures.
                _Category = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(5).Remove(4)))
            End Set
        End Property

        Public HairCutVal As Int64

        ''' <summary>
        ''' Liquid value and after-haircut value are kept as separate pairs for each holding source:
        ''' BEN, collateral, DP, OBN and NBFC.
        ''' </summary>
        Public LiqValueBEN As Int64
        Public AHCBEN As Int64
        Public LiqValueCollateral As Int64
        Public AHCCollateral As Int64
        Public LiqValueDP As Int64
        Public AHCDP As Int64
        Public LiqValueOBN As Int64
        Public AHCOBN As Int64
        Public LiqValNBFC As Int64
        Public AHCNBFC As Int64
        Public EPIQty As Int64
        Public NetEPIQty As Int64

        ''' <summary>
        ''' The Exch-prefixed fields hold exchange-side haircut figures beside the firm-side AHC
        ''' values above, again as raw Int64s.
        ''' </summary>
        Public ExchHairCut As Int64
        Public ExchAHCBEN As Int64
        Public ExchAHCDP As Int64
        Public ExchAHCOBN As Int64
        Public ExchAHCNBFC As Int64

        ''' <summary>
        ''' EPI values follow the same liquid value and AHC pattern as the other sources.
        ''' </summary>
        Public LiqValEPI As Int64
        Public AHCEPI As Int64
        Public ExchAHCEPI As Int64
        Public ExchAHCColl As Int64
        ''' <summary>
        ''' Last field of the layout.
        ''' </summary>
        Public DeliveryStock As Int64
    End Structure

    ''' <summary>
    ''' Request layout: 10-byte login, 10-byte client code and 7-byte segment (27 bytes), then one
    ''' pad byte from Pack:=2 before the Short, 30 bytes in all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)>
    Public Structure stAllSegClientPosnDataRequest
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _LoginID As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Private _Segment As Byte()

        Public Property LoginID As String
            Get
                ' A default structure has no login array yet; this check returns an empty string
                ' in that case instead of passing Nothing to Byte2String.
                If Not IsNothing(_LoginID) Then
                    Return Byte2String(_LoginID).Trim
                End If
                Return ""
            End Get
            Set(value As String)
                ' Ten characters, padded or cut.
                _LoginID = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10)))
            End Set
        End Property

        Public Property ClientCode As String
            Get
                ' Unlike LoginID there is no Nothing check here; the array goes straight to
                ' Byte2String and the result is trimmed.
                Return Byte2String(_ClientCode).Trim
            End Get
            Set(value As String)
                _ClientCode = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(11).Remove(10)))
            End Set
        End Property

        Public Property Segment As String
            Get
                Return Byte2String(_Segment).Trim
            End Get
            Set(value As String)
                ' Segment keeps seven characters: PadRight(8).Remove(7) cuts a longer name at the
                ' seventh character.
                _Segment = (System.Text.Encoding.ASCII.GetBytes(value.PadRight(8).Remove(7)))
            End Set
        End Property

        ''' <summary>
        ''' Two-byte integer at offset 28, after the pad byte that follows the 27 bytes of text.
        ''' </summary>
        Public iOnLineOffLine As Short
    End Structure

#End Region

#End Region

End Module
