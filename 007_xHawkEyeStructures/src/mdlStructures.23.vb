Imports System.ComponentModel

Partial Public Module mdlStructures

    ''' <summary>
    ''' Every code the client and server exchange is one member of this enum, held as a UInt16,
    ''' so each value must lie between 0 and 65535. The highest value used is 50035, which
    ''' leaves 65535 − 50035 = 15500 numbers above it. Members are not declared in numeric
    ''' order, and several names share a number. Before taking a number for a new code, search
    ''' the whole list, not just the neighbouring lines. Two members with the same value are one
    ''' and the same enum value: a Select Case runs only the first Case that matches both, and
    ''' ToString on that value returns only one of the names. Many members carry
    ''' Description(""), and one carries no Description at all, so code that shows the caption
    ''' has to handle both an empty string and a missing attribute.
    ''' </summary>
    Public Enum MessageCodes As UInt16
        ''' <summary>
        ''' ScripDetailRequest and LogOffRequest are both 3. A message carrying code 3 cannot
        ''' say by its code which of the two was meant. Reading the name or caption back from
        ''' the value gives only one of them.
        ''' </summary>
        <Description("")> ScripDetailRequest = 3
        <Description("")> RemoveScripFromBcast = 92
        ''' <summary>
        ''' Request and reply codes mostly sit next to each other, request first. Odd or even
        ''' does not mark the direction: LoginRequest is odd (1), while ClientDetailsReq is even
        ''' (600) with its reply at 601.
        ''' </summary>
        <Description("")> LoginRequest = 1
        <Description("")> LoginResponse = 2
        ''' <summary>
        ''' Shares 3 with ScripDetailRequest, so a handler keyed on the code receives both.
        ''' </summary>
        <Description("")> LogOffRequest = 3
        <Description("")> LogOffResponse = 4
        ''' <summary>
        ''' LogoutRequest and LogoutResponse (5 and 6) are codes of their own, separate from
        ''' LogOffRequest and LogOffResponse (3 and 4).
        ''' </summary>
        <Description("")> LogoutRequest = 5
        <Description("")> LogoutResponse = 6
        <Description("Change Password")> PwdChangeRequest = 7
        <Description("")> PwdChangeResponse = 8
        <Description("")> PLMRequest = 9
        <Description("")> PLMResponse = 10
        <Description("")> UsrRightsRes = 11
        ''' <summary>
        ''' EmailDetails is 11001, far outside the 1–13 run around it. A numeric range test over
        ''' that run does not include it.
        ''' </summary>
        <Description("")> EmailDetails = 11001
        <Description("")> VerNo = 12
        <Description("")> PerformShutdown = 13
        ''' <summary>
        ''' Codes 21–27 are the client position requests. Their "New" counterparts are 750–756,
        ''' and the FamRep… codes 40–45 carry "All Position" captions. Each is a distinct
        ''' number, so a handler for one of these sets is not reached by the others.
        ''' </summary>
        <Description("Client BOD Position")> ClientPositionWithBOD = 21
        <Description("Client BOD Cash Position")> ClientPositionCash = 22
        <Description("Client BOD FNO Position")> ClientPositionFNO = 23
        ''' <summary>
        ''' ClientPositionIntraCombined is 24, the same value as MW_F. A caption looked up from
        ''' the value alone may come back as "Client Position With BOD" or as the empty text of
        ''' MW_F.
        ''' </summary>
        <Description("Client Position With BOD")> ClientPositionIntraCombined = 24
        ''' <summary>
        ''' ClientPositionIntraCash is 25, the same value as IndicesBCast. A caption looked up
        ''' from the value alone may come back as "Client Position Cash" or as an empty string.
        ''' </summary>
        <Description("Client Position Cash")> ClientPositionIntraCash = 25
        <Description("Client Position FNO")> ClientPositionIntraFNO = 26
        <Description("Client Position Cash Segment Wise")> ClientPositionIntraCashSegWise = 27
        <Description("Option Premium")> OptionPrmium = 30
        <Description("Arbitrage Cash FNO Position")> ArbitrageCashFNOPosn = 31
        ''' <summary>
        ''' ArbitrageReport11 is 35000 and ArbitrageReport1 is 35. Despite the near-identical
        ''' names they are separate codes and do not collide.
        ''' </summary>
        <Description("Arbitrage Report I using dealer id")> ArbitrageReport11 = 35000
        ''' <summary>
        ''' ArbitrageReport1 is 35, the same value as ExchGenMsg. A Select Case on 35 cannot
        ''' route these two apart.
        ''' </summary>
        <Description("Arbitrage Report I")> ArbitrageReport1 = 35
        <Description("Arbitrage Report I Detail")> ArbitrageReport1Details = 49
        <Description("Arbitrage All Segment Position")> ArbitrageAllSegmentPosn = 36
        <Description("Arbitrage Report II")> ArbitrageReport2 = 50
        <Description("Dealer Wise Net Position")> DealerWiseNetPosnReport = 51
        ''' <summary>
        ''' Codes 32–34 fall between 31 and 35 numerically but are declared after 50 and 51.
        ''' Declaration order tells nothing about value order.
        ''' </summary>
        <Description("Client Position Intraday Cash")> ClIntraCashDealer = 32
        <Description("Client Position Intraday FNO")> ClIntraFNODealer = 33
        <Description("Client Position Intraday Combined")> ClIntraCombinedDealer = 34
        <Description("Cash Collateral Report")> CashCollateralReport = 37
        <Description("FNO Collateral Report")> FNOCollateralReport = 38
        ''' <summary>
        ''' Codes 40–45 are the FamRep… position requests. Code 39 has no member.
        ''' </summary>
        <Description("ALL Position with BOD")> FamRepClPosnWithBOD = 40
        <Description("All Position Cash")> FamRepClPosnCash = 41
        <Description("All Position FNO")> FamRepClPosnFNO = 42
        <Description("All Position Intraday Combined")> FamRepIntraClPosnCombined = 43
        <Description("All Position Intraday Cash")> FamRepIntraClPosnCash = 44
        <Description("All Position Intraday FNO")> FamRepIntraClPosnFNO = 45
        <Description("Cash Summary Terminal")> TerminalWiseCashSummary = 46
        <Description("FNO Summary Terminal")> TerminalWiseFNOSummary = 47
        <Description("Cash Summary Terminal")> TerminalWiseCombinedSummary = 48
        ''' <summary>
        ''' MW_F (24) and IndicesBCast (25) reuse the numbers of ClientPositionIntraCombined and
        ''' ClientPositionIntraCash. On receipt, the code alone cannot tell an index or
        ''' market-watch message from those position requests.
        ''' </summary>
        <Description("")> MW_F = 24
        <Description("")> IndicesBCast = 25
        ''' <summary>
        ''' Indicesnew and IndicesRequest are both 382, so they are one value under two names.
        ''' </summary>
        <Description("")> Indicesnew = 382
        <Description("")> IndicesRequest = 382
        <Description("")> Index = 383
        <Description("")> ADS = 98
        ''' <summary>
        ''' ExchGenMsg shares 35 with ArbitrageReport1.
        ''' </summary>
        <Description("")> ExchGenMsg = 35
        <Description("")> ExchMessage = 388
        <Description("")> TradeFileBroadCastReq = 110
        <Description("")> TradeFileBroadCastResp = 111
        <Description("")> CurrentRateReq = 120
        <Description("")> CurrentRateResp = 121
        ''' <summary>
        ''' The caption "Trades" is shared by codes 122, 127–130 and 133–136. The caption alone
        ''' does not identify the exchange or the report; the member name does.
        ''' </summary>
        <Description("Trades")> TradeRequest = 122
        <Description("")> TradeResponse = 123
        <Description("")> SingleTradeResponse = 124
        <Description("")> AZCatRequest = 125
        <Description("")> AZCatResponse = 126
        <Description("Trades")> MCXTradeRequest = 127
        <Description("Trades")> NCDEXTradeRequest = 128
        <Description("Trades")> NSECurrTradeRequest = 129
        <Description("Trades")> MCXCurrTradeRequest = 130
        ''' <summary>
        ''' MaalFodoReq and MaalFodoRes (131 and 132) are separate from the VelveFenPhodo… codes
        ''' 529–532, the NewMaalPhodo… codes from 19291 up, and the MaalPhodo… codes at 19320,
        ''' 19329, 20001 and 20002.
        ''' </summary>
        <Description("Maal Phodo")> MaalFodoReq = 131
        <Description("")> MaalFodoRes = 132
        <Description("Trades")> ClientPosnHisdetails = 133
        <Description("Trades")> EVNOBEXTradesData = 134
        <Description("Trades")> MCXClientPosnHisdetails = 135
        <Description("Trades")> NCDEXClientPosnHisdetails = 136
        ''' <summary>
        ''' Codes 174–198 hold the margin, SPAN and M2M summary requests. The per-exchange
        ''' margin calculations for commodity and currency sit at 18016–18021 and 19071–19072,
        ''' far from this run.
        ''' </summary>
        <Description("Margin New Calc Client")> MarginCalcNew = 174
        <Description("Actual Margin Calc")> MarginActualCalcNew = 175
        <Description("")> AllClientsMargin = 176
        <Description("Actual Margin Calc")> MarginActualCalc = 177
        <Description("Strike Price Data")> MarginCalcStPrice = 178
        <Description("")> MarginCalcExpiry = 179
        <Description("Margin Calc Scrip Data")> MarginCalcScripData = 180
        <Description("Margin Calc Client")> MarginCalc = 181
        <Description("Latest SPAN")> LatestSPAN = 182
        <Description("Scrip Wise Client Margin")> ScripWiseClientMargin = 183
        <Description("Scrip Wise Margin")> ScripWiseMargin = 184
        <Description("M2M FNO Summary III")> FNOM2MSummaryIII = 185
        <Description("M2M FNO Summary III Detail")> M2MFNOSummaryVenDet = 186
        <Description("M2M FNO Summary II")> M2MFNOSummaryII = 187
        <Description("M2M FNO Summary II Detail")> M2MFNOSummaryAntDet = 188
        <Description("M2M FNO Summary Detail")> M2MFNOSummaryDet = 189
        <Description("M2M FNO Summary")> M2MFNOSummaryI = 190
        <Description("Summary")> SummaryReport = 191
        <Description("Summary Per")> SummaryReportPer = 192
        <Description("Clients Margin History")> MgnHistory = 193
        <Description("Clients Margin History Details")> MgnHistoryDetails = 194
        ''' <summary>
        ''' FNOM2MSummaryVDetail is 195 and FNOM2MSummaryV is 197. No member has 196.
        ''' </summary>
        <Description("Client Details")> FNOM2MSummaryVDetail = 195
        <Description("M2M FNO Summary V")> FNOM2MSummaryV = 197
        <Description("Client Wise Scrip Summary")> ClientWiseScripMargin = 198
        ''' <summary>
        ''' RiskyClientReq and RiskyClientReqRemove are both 200, so the code alone cannot say
        ''' whether a client is being added or removed. The commodity versions,
        ''' RiskyClientReqComm (18009) and RiskyClientReqRemoveComm (18008), are distinct
        ''' numbers.
        ''' </summary>
        <Description("")> RiskyClientReq = 200
        <Description("")> RiskyClientReqRemove = 200
        ''' <summary>
        ''' The high and low risky-client replies are 201 and 203, with
        ''' ClientRealTimeRiskResponseFlag at 202 between them.
        ''' </summary>
        <Description("")> RiskyHGClientRes = 201
        <Description("")> ClientRealTimeRiskResponseFlag = 202
        <Description("")> RiskyLWClientRes = 203
        ''' <summary>
        ''' NetMarginBranchWise is 204 and NetMarginAllBranchWise is 206. No member has 205.
        ''' </summary>
        <Description("Branch Wise Net Margin")> NetMarginBranchWise = 204
        <Description("Net Margin All Branch")> NetMarginAllBranchWise = 206
        <Description("M2M Report")> XM2MReport = 207
        <Description("Branch Obligation")> BrObligationUni = 208
        <Description("Branch Obligation")> BranchObligation = 209
        ''' <summary>
        ''' Codes 210–244 hold the trade and turnover requests for the cash and FNO segments.
        ''' The BSE FNO trade codes were placed much later, at 914 and 915.
        ''' </summary>
        <Description("Trades BSE")> TradesBSECash = 210
        <Description("Trades NSE")> TradesNSECash = 211
        <Description("Trades NSE FNO")> TradesNSEFno = 212
        <Description("Illiquid BSE Trades")> TradesBSECashIlliquidscrips = 214
        <Description("Overall Cash TurnOver")> OverallCashTO = 216
        <Description("Total Trades")> TotalTrades = 217
        <Description("Total Trades TurnOver")> TotalTurnover = 218
        <Description("Overall Cash TurnOver")> ScripWiseCombinedTO = 220
        ''' <summary>
        ''' DayEndMgnReport is 2251, declared inside the 216–244 turnover run but numerically
        ''' far outside it. A range test over that run does not include it.
        ''' </summary>
        <Description("")> DayEndMgnReport = 2251
        <Description("BSE Cash TurnOver")> TotalBSECashTO = 221
        <Description("NSE Cash TurnOver")> TotalNSECashTO = 222
        <Description("Modified Cash Trades")> ModCashTrades = 223
        <Description("Cancelled Cash Trades")> CanCashTrades = 224
        <Description("Rejected Cash Trades")> RejCashTrades = 225
        <Description("Modified FNO Trades")> ModFNOTrades = 226
        <Description("Cancelled FNO Trades")> CanFNOTrades = 227
        <Description("Rejected FNO Trades")> RejFNOTrades = 228
        <Description("Give Up Approved Trades")> GiveUpApp = 229
        <Description("Give Up Rejected Trades")> GiveUpRej = 230
        <Description("BSE Cash Trades")> CustBCTrades = 231
        <Description("NSE Cash Trades")> CustNCTrades = 232
        <Description("NSE FNO Trades")> CustNDTrades = 233
        <Description("Overall Cash TurnOver")> CLwiseTOverCash = 234
        <Description("NSE FNO TurnOver")> CLwiseTOverFNO = 235
        <Description("Combined (Cash+FNO) TurnOver")> CLwiseTOverCombined = 236
        <Description("NSE FNO TurnOver")> TotalNSEFNOTO = 237
        <Description("BSE Cash TurnOver")> CLwiseTOverBCash = 238
        <Description("NSE Cash TurnOver")> CLwiseTOverNCash = 239
        <Description("Group Wise BSE Cash TurnOver")> GrpwiseTOverBCash = 240
        <Description("Group Wise NSE Cash TurnOver")> GrpwiseTOverNCash = 241
        <Description("Group Wise NSE FNO TurnOver")> GrpwiseTOverNFNO = 242
        <Description("Group Wise Overall Cash TurnOver")> GrpwiseTOverOCash = 243
        <Description("Group Wise Combined (Cash+FNO) TurnOver")> GrpwiseTOverCombined = 244
        ''' <summary>
        ''' Codes 250–271 hold the summary, terminal and profit-loss requests. 256 and 257 are
        ''' declared after 262, so the listing does not show the numeric order.
        ''' </summary>
        <Description("Bse Cash Summary")> BseCashClientSummary = 250
        <Description("Nse Cash Summary")> NseCashClientSummary = 251
        <Description("Overall Cash Summary")> NBCashClientSummary = 252
        <Description("BSE Cash Terminal")> BseCashTerminal = 253
        <Description("NSE Cash Terminal")> NseCashTerminal = 254
        <Description("Nse-BSE Cash Terminal")> NBCashTerminal = 255
        <Description("Nse FNO Terminal")> NseFNOTerminal = 258
        <Description("Client Wise BSE Cash Terminal")> ClWiseBCashTerminal = 259
        <Description("Client Wise NSE Cash Terminal")> ClWiseNCashTerminal = 260
        <Description("Client Wise NSE FNO Terminal")> ClWiseNFNOTerminal = 261
        <Description("Nse FNO Summary")> NseFNOClientSummary = 262
        ''' <summary>
        ''' Declared after NseFNOClientSummary (262), but numerically 256 and 257 fall between
        ''' NBCashTerminal (255) and NseFNOTerminal (258).
        ''' </summary>
        <Description("Trades Without PAN No")> TradesWTPANNo = 256
        <Description("New Clients")> NewClient = 257
        <Description("Cash Profit-Loss")> ClWiseCashPL = 263
        <Description("FNO Profit-Loss")> ClWiseFNOPL = 264
        <Description("Market Wide Position Limit")> MarketWidePosnLimit = 265
        <Description("Combined (Cash+FNO) Summary")> CombinedClientSummary = 266
        <Description("Combined (Cash+FNO) Terminal")> CombinedTerminal = 267
        <Description("Combined (Cash+FNO) Profit-Loss")> CLWiseCFPL = 268
        <Description("Trading Member Position Limit")> TradingMemberPosnLimit = 269
        <Description("Client Wise Position Limit")> ClientWisePosnLimit = 270
        <Description("Combined (Cash+FNO) Summary New")> CombinedClientSummaryNew = 271
        ''' <summary>
        ''' Codes 276–290 are the all-position requests. Their Uni… counterparts are 2000–2010
        ''' and reuse the same captions.
        ''' </summary>
        <Description("ALL Position")> AllPosn = 276
        <Description("All Position Cash")> AllCash = 277
        <Description("All Position Cash II")> AllCashII = 278
        <Description("All Position FNO")> AllFno = 279
        <Description("All Position Intra")> AllIntra = 280
        <Description("All Position Intra Cash")> AllIntraCash = 281
        <Description("All Position Intra Cash BSE")> AllIntraBse = 282
        <Description("All Position Intra Cash NSE")> AllIntraNse = 283
        <Description("All Position Intra FNO")> AllIntraFno = 284
        <Description("All Position FNO Qty")> AllFNOQty = 285
        <Description("All Position Intra Cash")> AllCLIntraQtyCash = 286
        <Description("All Position Intra FNO")> AllCLIntraQtyFNO = 287
        <Description("All Position Cash Qty")> AllCashQty = 288
        <Description("")> ClientwiseFNOQty = 289
        <Description("")> ClientWiseCashQty = 290
        <Description("")> OurMktPositionMCX = 291
        <Description("")> OurMktPositionNCDEX = 292
        <Description("")> OpenInterest = 293
        ''' <summary>
        ''' AllSegClientPosn (294) is the only member between 293 and 295 that has a caption in
        ''' this part of the list.
        ''' </summary>
        <Description("All Segment Client Position Report")> AllSegClientPosn = 294
        <Description("")> FNOScripWiseMktPosn = 295
        <Description("")> FNOScripWiseMktPosnDetails = 296
        <Description("")> AlvomexFNOM2MSummaryIII = 297
        <Description("")> BulkDeal = 301
        <Description("")> CrossTrades = 302
        <Description("")> SelfTrades = 303
        <Description("Scrip Wise Open Interest")> ScripWiseOpenInterest = 304
        <Description("Scrip Wise Open Interest Details")> ScripWiseOpenInterestDetails = 305
        ''' <summary>
        ''' The 400 run starts here. Numbers 306–399 have no member.
        ''' </summary>
        <Description("Long Short Scrip")> LongShortScrip = 400
        <Description("")> LongShortReport = 401
        <Description("")> OurMktPositionCash = 402
        <Description("")> OurMktPositionFNO = 403
        <Description("")> StakeReport = 404
        <Description("")> ClientData = 405
        <Description("")> FirstTrade = 406
        <Description("")> FileDetails = 407
        <Description("")> BanScrips = 408
        <Description("")> TradedBanScrips = 409
        <Description("")> BanScripsTrades = 410
        <Description("")> BanScripsummary = 411
        <Description("")> IlliquidScrips = 412
        <Description("")> TradesDifference = 413
        <Description("")> TradedBSEIlliquidScrips = 414
        <Description("")> IlliquidScripsBSETrades = 415
        <Description("")> ALLNSEIlliquidScrips = 416
        <Description("")> TradedNSEIlliquidScrips = 417
        <Description("")> IlliquidScripsNSETrades = 418
        <Description("")> IlliquidScripsummary = 419
        <Description("")> IlliquidScripsummaryDetails = 420
        ''' <summary>
        ''' Codes 421–449 are report requests whose names carry a prefix. The prefix, not the
        ''' caption, separates reports with the same caption, such as the several "M2M Report"
        ''' codes at 207, 422 and 432.
        ''' </summary>
        <Description("FNO Report")> LanviraFNOReport = 421
        <Description("M2M Report")> LanviraM2MReport = 422
        <Description("BOD Margin Report")> LanviraBODMarginReport = 423
        <Description("Cash FNO Report")> LanviraCashFNOReport = 424
        <Description("Consolidate Report")> LanviraConsolidateReport = 426
        <Description("FNO Shortage Report")> LanviraFNOShortage = 427
        <Description("Combined Consolidate Report")> MINEZOCombConsolidateReport = 428
        <Description("Summary Report")> SHISummaryReport = 430
        <Description("M2M Report")> GlobeM2MReport = 432
        <Description("Combined Summary")> GlobeCombinedSummary = 433
        <Description("Dorlalix Summary")> DorlalixSummary = 434
        <Description("Detail Report")> ConsortiumDetailReport = 435
        <Description("Exchange Debit Check")> GlobeExchDebtChkReport = 436
        <Description("Consolidate Report")> ConsortiumConsolidateReport = 437
        <Description("Margin Report")> ConsortiumMarginReport = 438
        <Description("Client Wise Obligation Details")> GlobeClWiseObligationDetails = 439
        <Description("Client Ledger Summary")> GlobeClLedgerSummary = 440
        <Description("M2M Summary Report")> KNAM2MSummaryReport = 441
        <Description("Over All Cash Summary Report")> ConsortiumOverAllCashSummary = 442
        <Description("Stock Payout Report")> GlobeStockPayoutReport = 443
        <Description("Currency M2M Summary Report")> GlobeCurrencyM2MSummary = 444
        <Description("")> UpdateRemarks = 446
        ''' <summary>
        ''' ElmeVexMarginData is 448. Code 447 has no member, and neither do 445, 429 or 431 in
        ''' this run.
        ''' </summary>
        <Description("Margin Data Report")> ElmeVexMarginData = 448
        <Description("Dorlalix FNO M2M Summary")> DorlalixFNOM2MSummary = 449
        <Description("")> CombinedClPositionBOD = 450
        <Description("")> CombinedClPositionBODCash = 451
        <Description("")> CombinedClPositionBODFNO = 452
        <Description("")> CombinedFNOQty = 453
        <Description("")> CombinedFNOQtyDetails = 454
        <Description("")> CombinedCashQty = 455
        <Description("Combined Scrip Wise Cash Qty")> CombinedCashQtyDetails = 456
        ''' <summary>
        ''' ArbitrageReport3 and its details are 458 and 459. Code 457 has no member.
        ''' </summary>
        <Description("")> ArbitrageReport3 = 458
        <Description("")> ArbitrageReport3Details = 459
        <Description("Branch Wise Cash Summary")> BranchWiseCashSummary = 462
        <Description("Branch Wise Cash Details")> BranchWiseCashSummaryDetails = 463
        <Description("Arbitrage Report IV")> ArbitrageReport4 = 464
        <Description("Arbitrage Report V")> ArbitrageReport5 = 465
        <Description("Arbitrage Report VI")> ArbitrageReport6 = 466
        <Description("")> ArbitrageTradesData = 467
        <Description("")> ArbitrageTradesSummary = 468
        <Description("Branch Wise FNO Summary")> BranchWiseFNOSummary = 469
        <Description("Branch Wise FNO Details")> BranchWiseFNOSummaryDetails = 470
        <Description("Branch Wise FNO M2M Summary")> BrWiseFNOM2MSummary = 471
        <Description("Branch Wise FNO M2M Summary Details")> BrWiseFNOM2MSummaryDetails = 472
        <Description("Opening Balancy Summary Report")> OpeningBalSummary = 473
        <Description("")> GetBSEGroupNames = 474
        <Description("BSE Group Wise Cash Qty Summary")> BSEGroupWiseCashQty = 475
        <Description("BSE Group Wise Cash Qty Details")> BSEGroupWiseCashQtyDetails = 476
        <Description("Client Ledger Balance History")> ClientledBalHistory = 477
        <Description("Circuit Observation II")> CircuitObservationII = 478
        <Description("Circuit Observation II Details")> CircuitObservationIIDetails = 479
        <Description("")> ClientBackOfficeDetails = 480
        <Description("")> GetClientBOSegment = 481
        <Description("Client Exchange Summary")> ClientExchSummary = 483
        <Description("Client Exchange Summary Details")> ClientExchSummaryDetails = 484
        <Description("Day End SMS Summary Report")> DayEndSMSSummary = 485
        <Description("Combined Report")> VENCombinedReport = 486
        <Description("Combined Margin Monitor")> CombMgnMonitorDetails = 487
        <Description("")> GetClPosnHistoryDates = 488
        <Description("Client Position History")> ClientPosnHistory = 489
        <Description("")> GetLedBalHistoryDates = 490
        <Description("Branch Wise Ledger Balance History")> BrWiseLedBalHistory = 491
        <Description("Branch Wise Ledger Balance History Details")> BrWiseLedBalHistoryDetails = 492
        <Description("")> CombinedScripWiseCommQty = 493
        <Description("")> CombinedScripWiseCommQtyDetails = 494
        <Description("Circuit Observation")> CircuitObservation = 495
        <Description("Circuit Observation Details")> CircuitObservationDetails = 496
        <Description("Commodity Margin Report")> MINEZOCommodityMarginReport = 497
        <Description("")> CrossTradesDetails = 498
        <Description("")> SelfTradesDetails = 499
        ''' <summary>
        ''' Codes 500–528 are the first set of limit, approval and search codes. The larger
        ''' limit, withdrawal, payout and kit set lies at 15000–15438.
        ''' </summary>
        <Description("")> AddLimitRequest = 500
        <Description("")> AddLimitResponse = 501
        ''' <summary>
        ''' Code 502 has no member. EDITLIMITREQUEST (504) follows AddChequeImageReq (503), so
        ''' the number after a request is not always its reply here.
        ''' </summary>
        <Description("")> AddChequeImageReq = 503
        <Description("")> EDITLIMITREQUEST = 504
        <Description("")> GETLIMITREQUEST = 505
        <Description("")> GETLIMITRESPONSE = 506
        <Description("")> BranchRequest = 507
        <Description("")> BranchResponse = 508
        <Description("")> CustResponse = 509
        <Description("")> ProductResponse = 510
        <Description("")> LIMITSUMMARYREQ = 511
        <Description("")> COLUMNLENGTHREQUEST = 512
        <Description("")> GETENTITYCODEREQUEST = 514
        <Description("")> GETBRANCHDETAILSREQ = 515
        <Description("")> GETDATAREQ = 516
        <Description("")> GETSEARCHRESULTREQUEST = 517
        <Description("")> GETALLSTATUSREQ = 518
        <Description("")> ACCEPTREQUESTREQ = 519
        <Description("")> GETCHEQUEIMAGEREQUEST = 520
        <Description("")> RefreshDataRequest = 521
        <Description("")> RefreshDataResponse = 522
        <Description("")> ApprovalRequest = 523
        <Description("")> ApprovalResponse = 524
        <Description("")> StatusResponse = 525
        <Description("")> ProductAppResponse = 526
        <Description("")> AppSearchRequest = 527
        <Description("")> AppSearchResponse = 528
        ''' <summary>
        ''' The VelveFenPhodo… codes 529–532 are requests for branch and client details and for
        ''' file details. The T-30 and T-7 variants are separate codes.
        ''' </summary>
        <Description("Maal Phodo  Get BrachName and ClientCode Details")> VelveFenPhodoBrClDetails = 529
        <Description("Maal Phodo File Details")> VelveFenPhodoClCdList = 530
        <Description("Maal Phodo  Get BrachName and ClientCode Details Request T-30")> VelveFenPhodoBrCl_T30_Details = 531
        <Description("Maal Phodo  Get BrachName and ClientCode Details Request T-7")> VelveFenPhodoBrCl_T7_Details = 532
        ''' <summary>
        ''' Codes 533–581 are report requests with prefixed names. Several have "New"
        ''' counterparts at 834–845, which reuse the same captions, for example EnrichM2MReport
        ''' (533) and EnrichM2MReportNew (838), both "M2M Report II".
        ''' </summary>
        <Description("M2M Report II")> EnrichM2MReport = 533
        <Description("Cash FNO Margin Cover Report")> ElmeVexCashFNOMarginCoverReport = 534
        <Description("In The Money / Out The Money I")> IntheMoneyOuttheMoneyI = 535
        <Description("In The Money / Out The Money II")> IntheMoneyOuttheMoneyII = 536
        <Description("Turnover")> DeliveryIntradayTurnOver = 537
        <Description("Day End M2M Report")> EnrichDayEndM2MReport = 538
        <Description("Dealer Wise Turnover")> DealerWiseTurnover = 539
        <Description("Option FNO M2M Report")> RaldavelOptionFNOM2M = 540
        <Description("Combined M2M Report")> AlvomexCombinedM2MReport = 541
        <Description("ClientWise ScripWise Port Folio")> GlobeClWiseScripWisePortFolio = 542
        <Description("M2M Report III")> AlvomexM2MReportIII = 543
        <Description("Modified MCX Trades")> CommModifiedMCXTrades = 544
        <Description("Modified NCDEX Trades")> CommModifiedNCDEXTrades = 545
        <Description("MCX Margin Shortfall")> MCXMarginShortfall = 546
        <Description("NCDEX Margin Shortfall")> NCDEXMarginShortfall = 547
        <Description("Client ScripWise Equity")> JMClScripWiseEqtReport = 549
        <Description("FNO M2M Summary")> KYNFNOM2MSummary = 550
        <Description("NSE-SX Client Position Report")> CUClientPosnWithBOD = 551
        <Description("NSE-SX All Client Position Report")> CUAllClientBODPosn = 552
        <Description("")> CUAllClTrades = 553
        <Description("")> CUTerminalWiseSummary = 554
        <Description("")> CUClWiseTerminalWiseSummary = 555
        <Description("")> CUNSECurrencySummary = 556
        <Description("")> CUClWiseNSECurrTrades = 557
        <Description("")> CUNSECurrencyM2MSummary = 558
        <Description("NSE-SX LATEST SPAN")> NSECurrencyLatestSpan = 559
        <Description("")> NSECurrFileDetails = 560
        <Description("")> MCXCurrFileDetails = 561
        <Description("")> CommCrossTrades = 562
        <Description("")> CommSelfTrades = 563
        <Description("")> CommCrossTradesDetails = 564
        <Description("")> CommSelfTradesDetails = 565
        <Description("Trading Member I")> TradingMemberI = 571
        <Description("Trading Member II")> TradingMemberII = 572
        <Description("Trading Member III")> TradingMemberIII = 573
        <Description("Combined ReportII")> DorlalixCombinedReportII = 574
        <Description("")> AgeingReport = 575
        <Description("")> JMMarginReportI = 576
        <Description("Cash Report")> JMCashReport = 577
        <Description("MINEZO Short Margin Report")> MINEZOShortMarginReport = 578
        <Description("")> GetBranchID = 579
        <Description("")> BranchSummaryEntityWise = 580
        <Description("")> BranchSummaryEntityWiseDetails = 581
        ''' <summary>
        ''' Codes 750–760 are the "New" counterparts of the position, collateral and option
        ''' premium requests at 21–38. Both sets are live numbers in their own right.
        ''' </summary>
        <Description("New Client BOD Position")> ClientPositionWithBODNew = 750
        <Description("New Client BOD Cash Position")> ClientPositionCashNew = 751
        <Description("New Client BOD FNO Position")> ClientPositionFNONew = 752
        <Description("New Client Position Intraday Combined")> ClPositionIntraCombinedNew = 753
        <Description("New Client Position Cash")> ClientPositionIntraCashNew = 754
        <Description("Client Position Cash Segment Wise")> ClPositionIntraCashSegWiseNew = 755
        <Description("New Client Position FNO")> ClientPositionIntraFNONew = 756
        <Description("Cash Collateral Report")> CashCollateralReportNew = 757
        <Description("Option Premium New")> OptionPremiumNew = 758
        <Description("FNO Collateral Report")> FNOCollateralReportNew = 759
        <Description("Currency ClientWise Position Limit")> CurrClientWisePosnLimit = 760
        ''' <summary>
        ''' AllPosnNew is 770. AllPosnNew1 is a separate code at 19229, with the same caption
        ''' "ALL Position New".
        ''' </summary>
        <Description("ALL Position New")> AllPosnNew = 770
        <Description("")> GetCommClPosnHistoryDates = 771
        <Description("")> MCXClientPosnHistoryData = 772
        <Description("")> GetNCDEXClPosnHistoryDates = 773
        <Description("")> NCDEXClientPosnHistoryData = 774
        <Description("Total Securities New")> TotalSecuritiesNewreport = 775
        <Description("ArbitrageReportVI")> ArbitrageReportVI = 776
        <Description("Combined Commodity")> EVNOBEXCombinedCommodity = 777
        <Description("MCX TurnOver")> CLwiseTOverMcx = 778
        ''' <summary>
        ''' CLwiseTOverSPOT is 7778, outside the 778–783 run of client-wise turnover codes
        ''' declared around it. A range test over that run does not include it.
        ''' </summary>
        <Description("SPOT TurnOver")> CLwiseTOverSPOT = 7778
        <Description("NCDEX TurnOver")> CLwiseTOverNcdex = 779
        <Description("MCX-SX TurnOver")> CLwiseTOverMcxCurr = 780
        <Description("NSE-SX  TurnOver")> CLwiseTOvernseCurr = 781
        <Description("Combined Commodity TurnOver")> CLwiseCombinedCommTOver = 782
        <Description("Combined Curr TurnOver")> CLwiseTOverCombinedCurr = 783
        ''' <summary>
        ''' Codes 784–800 have no member. The CTCL codes 801–805 fill part of the gap after
        ''' that, though they are declared much further down.
        ''' </summary>
        <Description("Market Bulk Deals")> MarketBulkDeals = 810
        <Description("Market Block Deals")> MarketBlockDeals = 811
        ''' <summary>
        ''' Codes 830–861 hold the "New" report variants. They are declared before the 600 run,
        ''' which sits numerically lower.
        ''' </summary>
        <Description("NSE FNO Report New")> BPTNSEFNOReportNew = 830
        <Description("NSE Cash Report New")> BPTNSECashReportNew = 831
        <Description("Combined Report")> BPTNSECombinedReportNew = 832
        <Description("MCX Report")> BPTMCXNew = 833
        <Description("Opening Balancy Summary Report")> OpeningBalSummaryNew = 834
        <Description("Margin Report NEW")> JMMarginReportNEW = 835
        <Description("Cash Report")> JMCashReportNew = 836
        <Description("Client ScripWise Equity")> JMClScripWiseEqtReportNew = 837
        <Description("M2M Report II")> EnrichM2MReportNew = 838
        <Description("Day End M2M Report")> EnrichDayEndM2MReportNew = 839
        <Description("Combined M2M Report")> AlvomexCombinedM2MReportNew = 840
        <Description("M2M Report III ")> AlvomexM2MReportIIINew = 841
        <Description("Option FNO M2M Report")> RaldavelOptionFNOM2MNew = 842
        <Description("Combined Consolidate Report")> MINEZOCombConsolidatedReportNew = 843
        <Description("RMS Snap Shot")> KNARMSSnapShotNew = 844
        <Description("M2M Summary Report")> KNAM2MSummaryReportNew = 845
        <Description("Combined Summary")> GlobeCombinedSummaryNew = 846
        <Description("Client Ledger Summary")> GlobeClLedgerSummaryNew = 847
        <Description("Client Wise Obligation Details")> GlobeClWiseObligationDetailsNew = 848
        <Description("Exchange Debit Check")> GlobeExchDebtChkReportNew = 849
        <Description("Currency M2M Summary New Report")> GlobeCurrencyM2MSummaryNew = 850
        <Description("Consolidate Report New")> ConsoritumConsolidatedReportNEW = 851
        <Description("Cash Report")> JMAllSegmentSummaryReport = 852
        <Description("NCDEX Report")> BPTNCDEX = 853
        <Description("Combined Summary")> GlobeExchangeWiseMargin = 854
        <Description("Commodity Combined M2M")> CommodityCombinedM2M = 855
        <Description("Naked Short Request")> CombinedCommodityShort = 856
        <Description("Combined Curreny Short")> CombinedCurrenyShort = 857
        <Description("Currency Market Wide Position Limit")> CurrMktWidePosnLimit = 858
        <Description("Client Wise Currency Market Wide Position Limit")> ClWiseCurrMktWidePosnLimit = 859
        ''' <summary>
        ''' grWiseArbitrageReportIII and its details are 860 and 861. The next run, 862–891, is
        ''' declared only after the 600 and 700 runs.
        ''' </summary>
        <Description("")> grWiseArbitrageReportIII = 860
        <Description("")> grWiseArbitrageReportIIIDetails = 861
        ''' <summary>
        ''' The 600 run is declared after codes in the 800s. Values are explicit, so declaration
        ''' order has no effect on the numbers, but it does mean a new code cannot be placed by
        ''' scanning neighbours.
        ''' </summary>
        <Description("")> ClientDetailsReq = 600
        <Description("")> ClientDetailsRes = 601
        <Description("")> StockDetailsRes = 602
        <Description("")> ClientDBBODRes = 603
        <Description("")> ClientIntraSummaryRes = 604
        <Description("")> ClientRTData = 605
        <Description("")> MCXClPosnwithBOD = 606
        <Description("")> MCXAllClBODPosn = 607
        <Description("")> MCXAllClTrades = 608
        <Description("")> MCXTerminalWiseSummary = 609
        <Description("")> MCXClWiseTerminalWiseSummary = 610
        <Description("")> MCXSummary = 611
        <Description("")> MCXClWiseTrades = 612
        <Description("")> NCDEXClientPosnWithBOD = 613
        <Description("")> NCDEXAllClientBODPosn = 614
        <Description("")> NCDEXAllClTrades = 615
        <Description("")> NCDEXTerminalWiseSummary = 616
        <Description("")> NCDEXClWiseTerminalWiseSummary = 617
        <Description("")> NCDEXSummary = 618
        <Description("")> NCDEXClWiseTrades = 619
        <Description("")> FNOExpiryDate = 620
        <Description("")> MCXCurrencyClPosnWithBOD = 621
        <Description("MCX-SX All Client Position BOD")> MCXCurrencyAllClBODPosn = 622
        <Description("MCX-SX Trades")> MCXCurrencyAllTrades = 623
        <Description("")> MCXCurrencyClWiseTrades = 624
        <Description("")> MCXCurrencyTerminalSummary = 625
        <Description("")> MCXCurrencyClWiseTerminalSummary = 626
        <Description("")> MCXCurrencySummary = 627
        ''' <summary>
        ''' MCXCurrencyLatestSpan is 669, declared between 627 and 628. Numerically it belongs
        ''' between GetBillDetails (668) and ClientDetailRequest (670).
        ''' </summary>
        <Description("MCX-SX LATEST SPAN")> MCXCurrencyLatestSpan = 669
        <Description("")> CommDealerWiseIntradayCombined = 628
        <Description("")> CommArbritageIII = 629
        <Description("")> CommArbitrageReport3Details = 630
        <Description("")> NCDEXDeliveryIntentionList = 631
        <Description("")> CommArbitrageReportI = 632
        <Description("")> CommArbitrageReportIDetails = 633
        <Description("")> CurrArbitrageReportI = 634
        <Description("")> CurrArbitrageReportIDetails = 635
        <Description("Combined Currency Client Position Report")> CurrCombinedClPosition = 636
        <Description("Commodity Margin Summary II Request")> SRECommodityMarginSummaryII = 637
        <Description("Commodity Margin Summary II Details")> SRECommodityMarginSummaryIIDetails = 638
        <Description("")> ElmeVexCommoditySummary = 640
        ''' <summary>
        ''' ElmeVexCommoditySummaryII is 6640, not a number near ElmeVexCommoditySummary
        ''' (640). A range test over the 600 run does not include it.
        ''' </summary>
        <Description("")> ElmeVexCommoditySummaryII = 6640
        <Description("")> KNAMCXSummary = 641
        <Description("")> CombinedClientPosition = 642
        <Description("")> MCXNCDEXSummary = 643
        <Description("")> MCXNCDEXSummaryDetails = 644
        <Description("Commodity M2M Report")> GlobeCommodityM2MReport = 645
        <Description("Currency M2M Report")> CurrencyM2MReport = 646
        <Description("Combined Margin Monitor")> CombMgnMonitor = 647
        <Description("Margin Shortfall")> MarginShortfall = 648
        <Description("Naked Short Cash")> NakedShortCash = 649
        <Description("")> MarketTurnOver = 650
        <Description("")> DerivativesTrends = 651
        <Description("")> UnusualVolumeStocks = 652
        <Description("")> StockTrends = 653
        <Description("")> StockHighLow = 654
        <Description("Position Limit Client Wise")> CommClientWisePosnLimit = 655
        <Description("Position Limit Contract Wise")> CommContractWisePosnLimit = 656
        <Description("MCX LATEST SPAN")> MCXLatestSPAN = 657
        <Description("NCDEX LATEST SPAN")> NCDEXLatestSPAN = 658
        <Description("")> MCXFileDetails = 659
        <Description("")> NCDEXFileDetails = 660
        <Description("Position Limit Member Wise")> CommTMemberWisePosnLimit = 661
        ''' <summary>
        ''' CurrencyLatestSPAN (662) and CommTMemberWisePosnLimit (661) show the same caption.
        ''' Only the member name tells them apart.
        ''' </summary>
        <Description("Position Limit Member Wise")> CurrencyLatestSPAN = 662
        <Description("Currency Margin Report")> CONCurrencyMarginReport = 663
        <Description("Commodity Margin Summary")> CONCommodityMarginSummary = 664
        <Description("Equity Summary")> GetCommodityClientBOSegment = 665
        <Description("Commodity Summary")> CommodityClientBackOffDetails = 666
        <Description("Naked Short FNO")> NakedShortFNO = 667
        <Description("")> GetBillDetails = 668
        <Description("")> ClientDetailRequest = 670
        <Description("")> ClientDetailResponse = 671
        <Description("")> MornmgnRequest = 672
        <Description("")> MornmgnResponse = 673
        <Description("")> ClientDataCollateralReq = 674
        <Description("")> ClientDataCollateralRes = 675
        <Description("Commodity Branch Wise  Summary")> CommBrWiseSummary = 676
        <Description("Commodity Branch Wise  Details")> CommBrWiseSummaryDetails = 677
        <Description("Circuit Filter Summary Report")> CircuitFilterSummary = 678
        <Description("Market GainersLosers")> MarketGainersLosers = 679
        <Description("Investor Categorywise Turnover")> InvestorCategorywiseTurnover = 680
        <Description("Trading  Highlights")> TradingHighlights = 681
        <Description("Naked Short Sell")> VenNakedShortSell = 682
        <Description("Naked Short Sell")> VenShortSellSMSReport = 683
        <Description("MTMFNOSUMMARY")> MTMFNOSUMMARY = 684
        ''' <summary>
        ''' After MTMFNOSUMMARY (684) the numbers resume at 701. Codes 685–700 and 702–705 have
        ''' no member.
        ''' </summary>
        <Description("")> BCast4FNOMgn = 701
        <Description("")> IncrMgn = 706
        <Description("")> IncrM2M = 707
        <Description("Debit Details Report")> DebitDetails = 708
        <Description("Debit Details Report")> DebitDetailsDt = 709
        ''' <summary>
        ''' Codes 710–718 are the ICEX set and 726–734 the SPOT set. The later ACE set at
        ''' 916–924 follows the same layout of position, trades, terminal summary, summary,
        ''' latest SPAN and file details.
        ''' </summary>
        <Description("ICEX Client Position With BOD")> ICEXClientPositionwithBODReport = 710
        <Description("ICEX All Client Position With BOD")> ICEXAllClientPositionwithBODReport = 711
        <Description("ICEX Client Wise Trades")> ICEXClWiseTrades = 712
        <Description("ICEX All Client Wise Trades")> ICEXAllTrades = 713
        <Description("ICEX Client Wise Terminal Summary")> ICEXClWiseTerminalSummary = 714
        <Description("ICEX Terminal Summary")> ICEXTerminalSummary = 715
        <Description("ICEX Summary")> ICEXSummary = 716
        <Description("ICEX LATEST SPAN")> ICEXLatestSPAN = 717
        <Description("")> ICEXFileDetails = 718
        <Description("DT Display Report")> DTDisplay = 719
        <Description("Report")> DTReport1 = 720
        <Description("")> GetClientBOSegmentNDFC = 721
        <Description("")> ClientBackOfficeDetailsNDFCResp = 722
        <Description("")> DorlalixCombineReportIINew = 723
        <Description("Real Time Risk Report")> VellemexRealTimeRiskReport = 724
        <Description("M2M Report New")> XM2MReportNew = 725
        <Description("SPOT Client Position With BOD")> SPOTClPositionWithBOD = 726
        <Description("SPOT All Client Position With BOD")> SPOTAllClPositionWithBOD = 727
        <Description("")> SPOTClWiseTrades = 728
        <Description("SPOT All Client Wise Trades")> SPOTAllTrades = 729
        <Description("SPOT Client Wise Terminal Summary")> SPOTClWiseTerminalSummary = 730
        <Description("SPOT Terminal Summary")> SPOTTerminalSummary = 731
        <Description("SPOT Summary")> SPOTSummary = 732
        <Description("SPOT LATEST SPAN")> SPOTLatestSPAN = 733
        <Description("")> SPOTSpanDetails = 734
        <Description("")> NCMBCLPositionWithBOD = 735
        <Description("")> NCMBAllCLPositionWithBOD = 736
        <Description("SMS Report")> GlobeSMSReport = 737
        <Description("All Segment Gross Margin")> AlvomexGrossMargin = 738
        <Description("ScripWise Data")> MarketWidePosnLimit1 = 739
        <Description("Position Limit Member Wise")> CurrMemberWisePosnLimit = 740
        <Description("Position Limit Contract Wise")> CurrContractWisePosnLimit = 741
        <Description("Arbitrage Report I SectorWise Detail")> ArbitrageReportISectorWiseDetails = 742
        <Description("Arbitrage Report I SectorWise")> ArbitrageReportISectorWise = 743
        <Description("ALL Position")> NBFCAllPosn = 744
        <Description("")> Corpus = 745
        <Description("Mapped Entity Report")> MappedClients = 746
        ''' <summary>
        ''' Codes 862–891 hold the position history and ledger balance history requests for the
        ''' currency and commodity exchanges, each with a Get…Dates companion that has its own
        ''' number.
        ''' </summary>
        <Description("NSE-SX Client Position History")> NseCurrClientPosnHistory = 862
        <Description("")> GetNseCurrPosnHistoryDates = 863
        <Description("")> NseCurrGetClPosnHistoryDates = 864
        <Description("")> GetMCXCurrPosnHistoryDates = 865
        <Description("MCX-SX Client Position History")> MCXCurrClientPosnHistory = 866
        <Description("MCX Client Position History")> MCXClientPosnHistory = 867
        <Description("")> GetMCXPosnHistoryDates = 868
        <Description("NCDEX Client Position History")> NCDEXClientPosnHistory = 869
        <Description("")> GetNCDEXPosnHistoryDates = 870
        <Description("NSE-SX Client Ledger Balance History")> CurrClientledBalHistory = 871
        <Description("MCX-SX Client Ledger Balance History")> MCXCurrClientledBalHistory = 872
        <Description("MCX Client Ledger Balance History")> MCXClientledBalHistory = 873
        <Description("NCDEX Client Ledger Balance History")> NCDEXClientledBalHistory = 874
        <Description("NSE-SX Branch Wise Ledger Balance History Details")> CurrBrWiseLedBalHistoryDetails = 875
        <Description("Currency Branch Wise Ledger Balance History")> CurrBrWiseLedBalHistory = 876
        <Description("")> CurrGetLedBalHistoryDates = 877
        <Description("MCX-SX Branch Wise Ledger Balance History Details")> MCXCurrBrWiseLedBalHistoryDetails = 878
        <Description("MCX-SX Branch Wise Ledger Balance History")> MCXCurrBrWiseLedBalHistory = 879
        <Description("")> MCXCurrGetLedBalHistoryDates = 880
        <Description("MCX Branch Wise Ledger Balance History Details")> MCXBrWiseLedBalHistoryDetails = 881
        <Description("MCX Branch Wise Ledger Balance History")> MCXBrWiseLedBalHistory = 882
        <Description("")> MCXGetLedBalHistoryDates = 883
        <Description("NCDEX Branch Wise Ledger Balance History Details")> NCDEXBrWiseLedBalHistoryDetails = 884
        <Description("")> NCDEXGetLedBalHistoryDates = 885
        <Description("NCDEX Branch Wise Ledger Balance History")> NCDEXBrWiseLedBalHistory = 886
        <Description("")> CombinedScripWiseCurrQtyDetails = 887
        <Description("")> CombinedScripWiseCurrQty = 888
        <Description("")> CUMCXCurrencyM2MSummary = 889
        <Description("ALL MCX Position New")> MCXAllPosnNew = 890
        <Description("ALL NCDEX Position New")> NCDEXAllPosnNew = 891
        ''' <summary>
        ''' Codes 900–975 are declared in rising order. Numbers 963–965 have no member.
        ''' </summary>
        <Description("ALL Segment Combined Report")> AllSegCombinedReport = 900
        <Description("Margin ShortfallNew")> MarginShortfallNew = 901
        <Description("")> margin_comm = 902
        <Description("Margin shortfall Report")> VenMarginShortfall = 903
        <Description("")> MarginShortFallCurrFO = 904
        <Description("Risk Monitoring")> RiskMonitoring = 905
        <Description("")> LastTradeTime = 906
        <Description("")> Percentage = 907
        <Description("Comm MCX M2M Summary")> CommMcxM2MSummary = 908
        <Description("Comm NCDEX M2M Summary")> CommNcdexM2MSummary = 909
        <Description("ArbitrageReportVII")> ArbitrageReportVII = 910
        <Description("Cash Collateral Detail Report")> CashCollateralDetail = 911
        <Description("Family Wise Margin Shortfall")> FamilyWiseMarginShortfall = 912
        <Description("Capital Management")> CapitalManagement = 913
        ''' <summary>
        ''' TradesBSEFno and CustBDTrades (914 and 915) are the BSE FNO trade codes. They sit
        ''' far from the NSE ones at 212 and 233.
        ''' </summary>
        <Description("Trades BSE FNO")> TradesBSEFno = 914
        <Description("BSE FNO Trades")> CustBDTrades = 915
        <Description("ACE Client Position With BOD")> ACEClientPositionwithBODReport = 916
        <Description("ACE All Client Position With BOD")> ACEAllClientPositionwithBODReport = 917
        <Description("ACE Client Wise Trades")> ACEClWiseTrades = 918
        <Description("ACE All Client Wise Trades")> ACEAllTrades = 919
        <Description("ACE Client Wise Terminal Summary")> ACEClWiseTerminalSummary = 920
        <Description("ACE Terminal Summary")> ACETerminalSummary = 921
        <Description("ACE Summary")> ACESummary = 922
        <Description("ACE LATEST SPAN")> ACELatestSPAN = 923
        <Description("")> ACEFileDetails = 924
        <Description("Client BOD Position All Segments")> ClientPositionWithBODAllSegments = 925
        <Description("Modified NSE-SX Trades")> CurrModifiedNSESXTrades = 926
        <Description("Modified MCX-SX Trades")> CurrModifiedMCXSXTrades = 927
        <Description("Live Market Bulk Deals")> LiveMarketBulkDeals = 928
        <Description("TM Report")> TMReport = 929
        <Description("Currency TM Report")> CurrencyTMReport = 930
        <Description("Commodity TM Report")> CommodityTMReport = 931
        <Description("Client BOD Position")> ClientPositionWithBODTM = 932
        <Description("Currency Client Position TM Report")> CurrClPosnBODTM = 933
        <Description("Commodity Client Position TM Report")> CommClPosnBODTM = 934
        <Description("ClientWise ScripWise Port Folio")> ClWiseScripWisePortFolio = 935
        <Description("Risk Monitoring Comparison")> RiskMonitoringComparison = 936
        <Description("Risk Report")> RiskReport = 937
        <Description("GalroFen FNO M2M Summary New")> FNOM2MSummaryNew = 938
        <Description("Risk Monitoring Commodity")> RiskMonitoringCommodity = 939
        <Description("Commodity Risk Report")> CommodityRiskReport = 940
        <Description("M2M Report New")> M2MReportNew = 941
        <Description("Currency M2M Report New")> CurrencyM2MReportNew = 942
        <Description("Commodity M2M Report New")> CommodityM2MReportNew = 943
        <Description("")> NSEMCXSummaryDetails = 944
        <Description("")> NSEMCXSummary = 945
        <Description("")> CUMCXCurrencyM2MSummaryDetails = 946
        <Description("")> CUNSECurrencyM2MSummaryDetails = 947
        <Description("ArbitrageReportVIII")> ArbitrageReportVIII = 948
        <Description("")> NetPositionSymbolWise = 949
        <Description("Exchange Wise PayIn Payout Cash Segment")> ExchangeWisePayCashSegment = 950
        <Description("Exchange Wise PayIn Payout DerivativeSegment")> ExchangeWisePayDerivativeSegment = 951
        <Description("Branch Wise MCX TurnOver")> BranchWiseMCXCommodityTurnOver = 952
        <Description("Branch Wise NCDEX TurnOver")> BranchWiseNCDEXCommodityTurnOver = 953
        <Description("Branch Wise MCX NCDEX Combined  TurnOver")> BranchWiseMCXNCDEXCommodityTurnOver = 954
        <Description("")> MappedData = 955
        <Description("")> ClientReport = 956
        <Description("")> Ticker = 957
        <Description("Risk Monitoring Summary")> RiskMonitoringSummary = 958
        <Description("All Segment M2M Report")> AllSegmentM2MReport = 959
        <Description("FO Summary Report")> FOSummary = 960
        <Description("Cash Holding Detail Report")> CashHoldingDetail = 961
        <Description("Currency Combined Report")> CurrencyCombinedReport = 962
        ''' <summary>
        ''' ZoneRemarks (966) and GetZoneRemarksDetails (967) are set and get codes. The
        ''' validate request and response follow at 968 and 969.
        ''' </summary>
        <Description("Set Zone Remarks")> ZoneRemarks = 966
        <Description("Zone Remarks Details")> GetZoneRemarksDetails = 967
        <Description("")> ZoneRemarksValidateRequest = 968
        <Description("")> ZoneRemarksValidateResponse = 969
        <Description("Client Wise Uncovered Report")> ClientWiseUncoveredReport = 970
        <Description("")> GetRemarks = 971
        <Description("Branch Wise Or Zone Wise Uncovered Report")> BranchWiseOrZoneWiseUncoveredReport = 972
        <Description("Client Wise Scrip Wise VaR Mgn")> ClientWiseScripWiseVarMgn = 973
        <Description("Client Exposure Report")> ClientExposureReport = 974
        <Description("Branch Wise Scrip Concentration Report")> BranchWiseScripConcentrationReport = 975
        ''' <summary>
        ''' The general message codes sit at 9001–9002, 9998–9999 and 11111–11112, well away
        ''' from the report codes.
        ''' </summary>
        <Description("")> ErrorMsgResponse = 9001
        <Description("")> HeadingMsg = 9002
        <Description("")> USERMSG = 9998
        <Description("")> MSGALL = 9999
        <Description("")> SendAlertMsg = 11111
        <Description("")> GeneralError = 11112
        ''' <summary>
        ''' The master download codes run from 10042 to 10065 but are declared out of order:
        ''' 10057–10059, then 10063–10065, then 10060–10062, then 10050–10056. Check the whole
        ''' run before adding a number here.
        ''' </summary>
        <Description("")> ContextMenu = 10042
        ''' <summary>
        ''' ScripMaster (10043) and MasterDownloadRequest (10044) share the caption "Initial
        ''' Data Download For File" but are separate codes.
        ''' </summary>
        <Description("Initial Data Download For File")> ScripMaster = 10043
        <Description("Initial Data Download For File")> MasterDownloadRequest = 10044
        <Description("")> CashMasterDwnldResp = 10045
        <Description("")> FNOMasterDwnldRespSumm = 10046
        <Description("")> FNOMasterDwnldRespDet = 10047
        <Description("")> FNOMasterDwnldComplete = 10048
        <Description("")> CurrMasterDwnldResp = 10049
        <Description("")> CurrMasterDwnldRespSumm = 10057
        <Description("")> CurrMasterDwnldRespDet = 10058
        <Description("")> CurrMasterDwnldComplete = 10059
        <Description("")> MCXCurrMasterDwnldRespSumm = 10063
        <Description("")> MCXCurrMasterDwnldRespDet = 10064
        <Description("")> MCXCurrMasterDwnldComplete = 10065
        <Description("")> BSEFOMasterDwnldRespSumm = 10060
        <Description("")> BSEFOMasterDwnldRespDet = 10061
        <Description("")> BSEFOMasterDwnldComplete = 10062
        <Description("")> MCXCommMasterDwnldResp = 10050
        <Description("")> MCXCurrMasterDwnldResp = 10051
        <Description("")> NCDEXCommMasterDwnldResp = 10052
        <Description("")> ICEXMasterDwnldResp = 10053
        <Description("")> MasterDownloadResponseSize = 10054
        <Description("")> IncrMastDwnldComplete = 10055
        <Description("")> IncrMastDwnld = 10056
        ''' <summary>
        ''' The Uni… codes 2000–2010 reuse the captions of the matching codes at 276–287. For
        ''' example, AllPosnUni and AllPosn are both "ALL Position", so the caption does not
        ''' tell them apart.
        ''' </summary>
        <Description("ALL Position")> AllPosnUni = 2000
        <Description("All Position FNO Qty")> AllFNOQtyUni = 2001
        <Description("")> ClientwiseFNOQtyUni = 2002
        <Description("All Position Intra")> AllIntraUNi = 2003
        <Description("All Position Intra Cash")> AllIntraCashUni = 2004
        <Description("All Position Intra Cash NSE")> AllIntraNseUni = 2005
        <Description("All Position Intra Cash BSE")> AllIntraBseUni = 2006
        <Description("All Position Intra FNO")> AllIntraFnoUni = 2007
        <Description("All Position Cash")> AllCashUni = 2008
        <Description("All Position Intra Cash")> AllCLIntraQtyCashUni = 2009
        <Description("All Posn Intra FNO")> AllCLIntraQtyFNOUni = 2010
        ''' <summary>
        ''' LoadBrokerBankDetails is 16008, declared ahead of the 15000 run. It sits next to the
        ''' 15995–16007 run numerically.
        ''' </summary>
        <Description("")> LoadBrokerBankDetails = 16008
        ''' <summary>
        ''' Codes 15000–15438 are the limit, withdrawal, payout, cheque, bank and kit codes.
        ''' They are declared mostly in rising order, but GetLastProcessTime (15427) appears
        ''' before 15209, and 15428–15430 come after 15436. Code 15437 has no member.
        ''' </summary>
        <Description("")> ApprovalLimit = 15000
        <Description("")> LoadDataAppFrmReq = 15001
        <Description("")> ApprovalLimitRMS = 15002
        <Description("")> ApprovalLimitACC = 15003
        <Description("")> FetchBankNamesLimit = 15004
        <Description("")> FetchBankNamesLimitRMS = 15005
        <Description("")> FetchBankNamesLimitACC = 15006
        <Description("")> ProductLimit = 15007
        <Description("")> ProductLimitRMS = 15008
        <Description("")> ProductLimitACC = 15009
        <Description("")> StatusLimitACC = 15010
        <Description("")> LimitSearchApp = 15011
        <Description("")> LimitSearchRMS = 15012
        <Description("")> LimitSearchACC = 15013
        <Description("")> Req_LimitReqPreFillData = 15014
        <Description("")> BankMasterResponse = 15015
        <Description("")> CompanyBankMasterResponse = 15016
        <Description("")> ReqClients4Branch = 15017
        <Description("")> ResClients4Branch = 15018
        <Description("")> FileInfoReq = 15019
        <Description("")> BULimitStatusReq = 15020
        <Description("")> SaveLimitRequestReq = 15021
        <Description("")> SaveLimitRequestResp = 15022
        <Description("")> ViewLimitRequestReq = 15023
        <Description("")> ViewLimitRequestResp = 15024
        <Description("")> LimitApprovalReq = 15025
        <Description("")> LimitApprovalRes = 15026
        <Description("")> ReqforClientBankDetails = 15027
        <Description("")> ResforClientBankDetails = 15028
        <Description("")> LoadWithDrawalReq = 15029
        <Description("")> LoadWithDrawalResp = 15030
        <Description("")> LoadWithDrawalDataReq = 15031
        <Description("")> LoadWithDrawalDataResp = 15032
        <Description("")> LoadWithDrawalBranchesResp = 15033
        <Description("")> LoadWithDrawalBankResp = 15034
        <Description("")> LoadWithDrawalCustomerIdResp = 15035
        <Description("")> LoadProdTypeResp = 15036
        <Description("")> SaveWithDrawalReq = 15037
        <Description("")> SaveWithDrawalResp = 15038
        <Description("")> FillGridReq = 15039
        <Description("")> FillGridResp = 15040
        <Description("")> LoadClientbankDetailsReq = 15041
        <Description("")> LoadClientBankDetailsResp = 15042
        <Description("")> ReqLoadClients4Branch = 15043
        <Description("")> ResLoadClients4Branch = 15044
        <Description("")> LimitRejectionRequest = 15045
        <Description("")> LimitRejectionResponse = 15046
        ''' <summary>
        ''' GETCHEQUEIMGAGERESPONSE (15047) is the reply number used in this run.
        ''' GETCHEQUEIMAGEREQUEST is a separate, much lower code (520).
        ''' </summary>
        <Description("")> GETCHEQUEIMGAGERESPONSE = 15047
        <Description("")> GetCheques4UpdateRequest = 15048
        <Description("")> GetCheques4UpdateResponse = 15049
        <Description("")> LimitUpdateRMSReq = 15050
        <Description("")> LimitUpdateRMSResp = 15051
        <Description("")> ChequeSearchRequest = 15052
        <Description("")> ChequeSearchResponse = 15053
        <Description("")> ApproveWithDrawalRequest = 15054
        <Description("")> ApproveWithDrawalResponse = 15055
        <Description("")> ViewWithDrawalRequest = 15056
        <Description("")> ViewWithDrawalResponse = 15057
        <Description("")> RejectWithDrawalRequest = 15058
        <Description("")> RejectWithDrawalResponse = 15059
        <Description("")> UpdateWithDrawalRequest = 15060
        <Description("")> UpdateWithDrawalResponse = 15061
        <Description("")> WithDrawalSearchRequest = 15062
        <Description("")> WithDrawalSearchResponse = 15063
        <Description("")> LoadViewLimitsRequest = 15064
        <Description("")> LoadViewLimitsResponse = 15065
        <Description("")> ViewAppWithDrawalRequest = 15066
        <Description("")> ViewAppWithDrawalResponse = 15067
        <Description("")> UpdateAppWithDrawalRequest = 15068
        <Description("")> UpdateAppWithDrawalResponse = 15069
        <Description("")> ViewApprovalRequest = 15070
        <Description("")> ViewApprovalResponse = 15071
        <Description("")> ChequeViewApprovalRequest = 15072
        <Description("")> ChequeViewApprovalResponse = 15073
        <Description("")> WithDrawalApprovalRequest = 15074
        <Description("")> WithDrawalApprovalResponse = 15075
        <Description("")> ViewWithDrawalApprovalRequest = 15076
        <Description("")> ViewWithDrawalApprovalResponse = 15077
        <Description("")> ViewUpdateWithdrawalApprovalRequest = 15078
        <Description("")> ViewUpdateWithdrawalApprovalResponse = 15079
        <Description("")> VABranchApprovalResponse = 15080
        <Description("")> VAStatusResponse = 15081
        <Description("")> VAProductAppResponse = 15082
        <Description("")> CVAApprovalResponse = 15083
        <Description("")> CVAStatusResponse = 15084
        <Description("")> CVAProductAppResponse = 15085
        <Description("")> WAApprovalResponse = 15086
        <Description("")> WAStatusResponse = 15087
        <Description("")> WAProductAppResponse = 15088
        <Description("")> VWAApprovalResponse = 15089
        <Description("")> VWAStatusResponse = 15090
        <Description("")> VWAProductAppResponse = 15091
        <Description("")> VUWApprovalResponse = 15092
        <Description("")> VUWStatusResponse = 15093
        <Description("")> VUWProductAppResponse = 15094
        <Description("")> FetchBankMasterRequest = 15095
        <Description("")> FetchBankMasterResponse = 15096
        <Description("")> GetBankNamesRequest = 15097
        <Description("")> FetchVACmpBankNamesResponse = 15098
        <Description("")> FetchCACmpBankNamesResponse = 15099
        <Description("")> FetchWACmpBankNamesResponse = 15100
        <Description("")> FetchVWCmpBankNamesResponse = 15101
        <Description("")> FetchUWCmpBankNamesResponse = 15102
        <Description("")> VAppSearchRequest = 15103
        <Description("")> VAppSearchResponse = 15104
        <Description("")> UWithDrawalSearchRequest = 15105
        <Description("")> UWithDrawalSearchResponse = 15106
        <Description("")> VWithDrawalSearchRequest = 15107
        <Description("")> VWithDrawalSearchResponse = 15108
        <Description("")> SavePayoutRequest = 15109
        <Description("")> SavePayoutResponse = 15110
        <Description("")> LoadPayOutRequest = 15111
        <Description("")> LoadPayOutResponse = 15112
        <Description("")> LoadPayoutClbankDetailsReq = 15113
        <Description("")> LoadPayoutClbankDetailsResp = 15114
        <Description("")> ReqLoadPayoutCl4BrRequest = 15115
        <Description("")> ReqLoadPayoutCl4BrResponse = 15116
        <Description("")> UpdateWithDrawalReq = 15117
        <Description("")> UpdateWithDrawalResp = 15118
        <Description("")> LoadModWithDrawalRequest = 15119
        <Description("")> LoadModWithDrawalResponse = 15120
        <Description("")> LoadModWithDrawalBranchesResp = 15121
        <Description("")> LoadModProdTypeResp = 15122
        <Description("")> LoadModWithDrawalBankResp = 15123
        <Description("")> LoadModWithDrawalCustomerIdResp = 15124
        <Description("")> LoadModWithDrawalDataResp = 15125
        <Description("")> BranchReq = 15126
        <Description("")> BranchRes = 15127
        <Description("")> ReqClt4Branch = 15128
        <Description("")> ResClt4Branch = 15129
        <Description("")> ACKMSG = 15130
        <Description("")> GetLimitReq = 15131
        <Description("")> GetLimitResp = 15132
        <Description("")> ReqLDFileData = 15133
        <Description("")> ResLDFileData = 15134
        <Description("")> LimitUpdateAcc = 15135
        <Description("")> ReqLoadClients4BranchPayoutModify = 15136
        <Description("")> LoadClientbankDetailsReqPayoutModify = 15137
        ''' <summary>
        ''' The cheque image requests for BM, RMS, ACC and VIEW (15138–15141) are separate
        ''' codes. GETCHEQUEIMAGEREQUESTACCEXLD at 15202 is another.
        ''' </summary>
        <Description("")> GETCHEQUEIMAGEREQUESTBM = 15138
        <Description("")> GETCHEQUEIMAGEREQUESTRMS = 15139
        <Description("")> GETCHEQUEIMAGEREQUESTACC = 15140
        <Description("")> GETCHEQUEIMAGEREQUESTVIEW = 15141
        <Description("")> RMSUnChecked = 15142
        <Description("")> ACCReject = 15143
        <Description("")> EquityBanks = 15144
        <Description("")> CommodityBanks = 15145
        <Description("")> SETLIMIT = 15146
        <Description("")> FetchBankNames4rmMaster = 15147
        <Description("")> FetchBouncedCheques = 15148
        <Description("")> BUBouncedStatusReq = 15149
        <Description("")> FetchMgn = 15150
        <Description("")> SendServerDateTime = 15151
        <Description("")> PAYOUTREPORT = 15152
        <Description("")> LOADPAYOUT = 15153
        <Description("")> GETBANKNAMESAPP = 15154
        <Description("")> GETBANKNAMESRMS = 15155
        <Description("")> GETBANKNAMESACC = 15156
        <Description("")> GETBANKNAMESVW = 15157
        <Description("")> DPExChg = 15158
        <Description("")> BranchPOUTREQ = 15159
        <Description("")> BranchPOUTMOD = 15160
        <Description("")> GETSRVRTIME = 15161
        <Description("")> CMLED = 15162
        <Description("")> FetchMgnCM = 15163
        <Description("")> PAYOUTPROCESS = 15164
        <Description("")> PROCESSEDPAYOUTSHO = 15165
        <Description("")> PROCESSEDPAYOUTSBR = 15166
        <Description("")> BRIDSREQHO = 15167
        <Description("")> BRIDSREQBR = 15168
        <Description("")> EXPORT4POUTLD = 15169
        <Description("")> IMPORT4POUT2B = 15170
        <Description("")> PAYOUTREPORTSRCH = 15171
        <Description("")> LoadModWithDrawalREQHO = 15172
        <Description("")> LOADREQHOMOD = 15173
        <Description("")> MODPRODT = 15174
        <Description("")> POUTUPD = 15175
        <Description("")> POUTUPLD = 15176
        <Description("")> POUTCOURDLD = 15177
        <Description("")> POUTCOURUPLD = 15178
        <Description("")> GETREJBOUNREQ = 15179
        <Description("")> DELREJBOUNREQ = 15180
        <Description("")> GETSEGMENTLMT = 15181
        <Description("")> GETSEGMENTLMTAPPBM = 15182
        <Description("")> GETSEGMENTLMTAPPRM = 15183
        <Description("")> GETSEGMENTLMTAPPACC = 15184
        <Description("")> GETSEGMENTLMTRPT = 15185
        <Description("")> GETSEGMENTWDREQ = 15186
        <Description("")> GETSEGMENTWDMODREQ = 15187
        <Description("")> GETSEGMENTWDRPTHO = 15188
        <Description("")> GETSEGMENTWDRPTBR = 15189
        <Description("")> FetchWMODMgn = 15190
        <Description("")> FetchWMODMgnCM = 15191
        <Description("")> LIMITRELEASEDET = 15192
        <Description("")> LIMITRELEASEREQ = 15193
        <Description("")> RELEASELIMITDET = 15194
        <Description("")> RELEASELIMIT = 15195
        <Description("")> FETCHLIMITDETAILSDISP = 15196
        <Description("")> FETCHTOTLIMITDETAILSDISP = 15197
        <Description("")> ONLCL = 15198
        <Description("")> OFFLCL = 15199
        <Description("")> EXLD = 15200
        <Description("")> LimitSearchACCExLD = 15201
        <Description("")> GETCHEQUEIMAGEREQUESTACCEXLD = 15202
        <Description("")> ApprovalLimitACCEXLD = 15203
        <Description("")> GETSEGMENTLMTAPPACCEXLD = 15204
        <Description("")> GETBANKNAMESACCEXLD = 15205
        <Description("")> LimitUpdateAccEXLD = 15206
        <Description("")> ProductLimitACCEXLD = 15207
        <Description("")> CLEARDATA = 15208
        ''' <summary>
        ''' GetLastProcessTime is 15427, declared here but numerically placed between GetGENCLCD
        ''' (15426) and KITExceptionalreceived (15428).
        ''' </summary>
        <Description("")> GetLastProcessTime = 15427
        ''' <summary>
        ''' Codes 15209–15436 hold the kit requests and replies. Most come as a request and a
        ''' reply one number apart, but some have only one side in this list, such as
        ''' SendKitRequest (15390) and HODispatchKitsReq (15391).
        ''' </summary>
        <Description("")> DocumentDetailsRequest = 15209
        <Description("")> DocumentDetailsResponse = 15210
        <Description("")> DetailsRequest = 15211
        <Description("")> DetailsResponse = 15212
        <Description("")> AllDetailsReq = 15213
        <Description("")> AllDetailsResp = 15214
        <Description("")> updateReq = 15215
        <Description("")> updateResp = 15216
        <Description("")> DisplayDetailsRequest = 15217
        <Description("")> DisplayDetailsResponse = 15218
        <Description("")> UserIdRequest = 15219
        <Description("")> UserIdResponse = 15220
        <Description("")> ReportRequest = 15221
        <Description("")> ReportResponse = 15222
        <Description("")> NameRequest = 15223
        <Description("")> NameResponse = 15224
        <Description("")> HoRequest = 15225
        <Description("")> HoResponse = 15226
        <Description("")> AllUserRequest = 15227
        <Description("")> AllUserResponse = 15228
        <Description("")> AdimRejReq = 15229
        <Description("")> AdminRejResp = 15230
        <Description("")> SetKitStatusRequest = 15231
        <Description("")> SetKitStausResponse = 15232
        <Description("")> KitTransactionRequest = 15233
        <Description("")> KitTransactionResponse = 15234
        <Description("")> KitNumberRequest = 15235
        <Description("")> KitNumberResponse = 15236
        <Description("")> AdminKitNumberRequest = 15237
        <Description("")> AdminKitNumberResponse = 15238
        <Description("")> Searchreq = 15239
        <Description("")> searchresp = 15240
        <Description("")> KitDetailRequest = 15241
        <Description("")> KitDetailResponse = 15242
        <Description("")> BranchCodeRequest = 15243
        <Description("")> BranchCodeResponse = 15244
        <Description("")> DisplayKitDetailsReqest = 15245
        <Description("")> DisplayKitDetailsResponse = 15246
        <Description("")> KitIDsRequest = 15247
        <Description("")> KitIDResponse = 15248
        <Description("")> KitStatusRequest = 15249
        <Description("")> KitStatusResponse = 15250
        <Description("")> UpdateKitStatusRequest = 15251
        <Description("")> UpdateKitStatusResponse = 15252
        <Description("")> ShowKitDetailRequest = 15253
        <Description("")> ShowKitDetailResponse = 15254
        <Description("")> KitRecvdReq = 15255
        <Description("")> KitRecvdResp = 15256
        <Description("")> KitDetailsDispReq = 15257
        <Description("")> KitDetailsDispResp = 15258
        <Description("")> SetQuantityReq = 15259
        <Description("")> SetQuantityResp = 15260
        <Description("")> RejectReq = 15261
        <Description("")> RejectResp = 15262
        <Description("")> ApproveReq = 15263
        <Description("")> ApproveResp = 15264
        <Description("")> GetStatusReq = 15265
        <Description("")> GetStatusResp = 15266
        <Description("")> BranchKitRequest = 15267
        <Description("")> BranchKitResponse = 15268
        <Description("")> BranchCodeReq4kitReq = 15269
        <Description("")> BranchCodeResp4kitReq = 15270
        <Description("")> BranchNamerequest = 15271
        <Description("")> BranchNameresponse = 15272
        <Description("")> GetRejectionReason = 15273
        <Description("")> DisplayBranchKitReq = 15274
        <Description("")> DisplayBranchKitResp = 15275
        <Description("")> GetRequestRecReq = 15276
        <Description("")> GetRequestRecResp = 15277
        <Description("")> GenerateREFNOReq = 15278
        <Description("")> GenerateREFNOResp = 15279
        <Description("")> StatusDetailsReq = 15280
        <Description("")> StatusDetailsResp = 15281
        <Description("")> ViewAllStatusReq = 15282
        <Description("")> ViewAllStatusResp = 15283
        <Description("")> ViewHistoryReq = 15284
        <Description("")> ViewHistoryResp = 15285
        <Description("")> EditKitDetailsReq = 15286
        <Description("")> EditKitDetailsResp = 15287
        <Description("")> ClientActivationReq = 15288
        <Description("")> ClientActivationResp = 15289
        <Description("")> SaveClientCodereq = 15290
        <Description("")> SaveClientCoderesp = 15291
        <Description("")> VwActvtedClientsReq = 15292
        <Description("")> VwActvtedClientsResp = 15293
        <Description("")> CheckUniqueReq = 15294
        <Description("")> CheckUniqueResp = 15295
        <Description("")> GetStateMasterReq = 15296
        <Description("")> GetStateMasterResp = 15297
        <Description("")> GenerateFileReq = 15298
        <Description("")> GenerateFileResp = 15299
        <Description("")> GetTodayReceivedKitsReq = 15300
        <Description("")> GetTodayReceivedKitsResp = 15301
        <Description("")> GetOnlienOfflineReq = 15302
        <Description("")> GetOnlienOfflineResp = 15303
        <Description("")> GetTotalReceivedReq = 15304
        <Description("")> GetTotalReceivedResp = 15305
        <Description("")> GetRejectedDetailReq = 15306
        <Description("")> GetRejectedDetailResp = 15307
        <Description("")> GetSent4FrankingReq = 15308
        <Description("")> GetSent4FrankingResp = 15309
        <Description("")> GetActivatedReq = 15310
        <Description("")> GetActivatedResp = 15311
        <Description("")> GetOnlyOnlineReq = 15312
        <Description("")> GetOnlyOnlineResp = 15313
        <Description("")> GetOnlyOfflineReq = 15314
        <Description("")> GetOnlyOfflineResp = 15315
        <Description("")> GetAllMAReq = 15316
        <Description("")> GetAllMAResp = 15317
        <Description("")> CheckUniqueEmailReq = 15318
        <Description("")> CheckUniqueEmailResp = 15319
        <Description("")> CheckUniquePanNoReq = 15320
        <Description("")> CheckUniquePanNoResp = 15321
        <Description("")> CheckUniqueMobileNoReq = 15322
        <Description("")> CheckUniqueMobileNoResp = 15323
        <Description("")> Req_NewKits4Dispatch = 15324
        <Description("")> Res_NewKits4Dispatch = 15325
        <Description("")> Reqkits2Dispatch = 15326
        <Description("")> Reskits2Dispatch = 15327
        <Description("")> ReqRejectedkits2Dispatch = 15328
        <Description("")> Req_NewKitsRecdbyHo = 15329
        <Description("")> Res_NewKitsRecdbyHo = 15330
        <Description("")> ReqkitsRecdbyHo = 15331
        <Description("")> ReskitsRecdbyHo = 15332
        <Description("")> ReqRejectedkitsSentbyHo = 15333
        <Description("")> ResRejectedkitsSentbyHo = 15334
        <Description("")> KitSendforFrankingRequest = 15335
        <Description("")> KitSendforFrankingResponse = 15336
        <Description("")> ReqkitsSent4Franking = 15337
        <Description("")> ReskitsSent4Franking = 15338
        <Description("")> Req_NewKitsRecdFromFranking = 15339
        <Description("")> Res_NewKitsRecdFromFranking = 15340
        <Description("")> ReqkitsRecd4Franking = 15341
        <Description("")> ReskitsRecd4Franking = 15342
        <Description("")> Req_RejectedKit4Branch = 15343
        <Description("")> Res_RejectedKit4Branch = 15344
        <Description("")> Req_RejectedKit4HO = 15345
        <Description("")> Res_RejectedKit4HO = 15346
        <Description("")> Req_CreateLDFile = 15347
        <Description("")> Res_CreateLDFile = 15348
        <Description("")> KitHolderTransactionRequest = 15349
        <Description("")> ViewKitStatusSearchReq = 15350
        <Description("")> ViewKitStatusSearchResp = 15351
        <Description("")> GetRMCOdesReq = 15352
        <Description("")> GetRMCodesResp = 15353
        <Description("")> SendEquityRequest = 15354
        <Description("")> SendEquityResponse = 15355
        <Description("")> SendCommodityRequest = 15356
        <Description("")> SendCommodityResponse = 15357
        <Description("")> SendDpRequest = 15358
        <Description("")> SendDpResponse = 15359
        <Description("")> HODispatchEKitsReq = 15360
        <Description("")> HODispatchEKitsResp = 15361
        <Description("")> HODispatchCKitsReq = 15362
        <Description("")> HODispatchCKitsResp = 15363
        <Description("")> HODispatchDKitsReq = 15364
        <Description("")> HODispatchDKitsResp = 15365
        <Description("")> FamilyDataRequest = 15366
        <Description("")> FamilyDataResponse = 15367
        <Description("")> FamilyMobNoRequest = 15368
        <Description("")> FamilyMobNoResponse = 15369
        <Description("")> GetDateForBranchDispatchReq = 15370
        <Description("")> GetDateForBranchDispatchResp = 15371
        <Description("")> GetDateForHODispatchReq = 15372
        <Description("")> GetDateForHODispatchResp = 15373
        <Description("")> ReceiveKitReq = 15374
        <Description("")> ReceiveKitResp = 15375
        <Description("")> RefKeyPressReq = 15376
        <Description("")> RefKeyPressResp = 15377
        <Description("")> ActivatedCodeSearchReq = 15378
        <Description("")> ActivatedCodeSearchResp = 15379
        <Description("")> OnlineOfflineSearchReq = 15380
        <Description("")> OnlineOfflineSearchResp = 15381
        <Description("")> OnlyOnlineOfflineSearchReq = 15382
        <Description("")> OnlyOnlineOfflineSearchResp = 15383
        <Description("")> TodayReceiveSearchReq = 15384
        <Description("")> TodayReceiveSearchResp = 15385
        <Description("")> TotalDetailSearchReq = 15386
        <Description("")> TotalDetailSearchResp = 15387
        <Description("")> Sent4FrankingSearchReq = 15388
        <Description("")> Sent4FrankingSearchResp = 15389
        <Description("")> SendKitRequest = 15390
        <Description("")> HODispatchKitsReq = 15391
        <Description("")> DisplayKitRecdDetails = 15392
        <Description("")> SearchKitRecdDetails = 15393
        <Description("")> SearchKitAllRecdDetails = 15394
        <Description("")> ReqkitsRecdbyHoAppRej = 15395
        <Description("")> Received4rmFranking = 15396
        <Description("")> Recd4rmFrankingSearch = 15397
        <Description("")> GetRejectedDetailSearch = 15398
        <Description("")> SendReasons = 15399
        <Description("")> Req_RejectedKit4Branch2Send = 15400
        <Description("")> SendReasonsResend = 15401
        <Description("")> ReqRejectedkits2DispatchHO = 15402
        <Description("")> Res_NewKits4DispatchHO = 15403
        <Description("")> SendReasonsHO = 15404
        <Description("")> RejectedKitsSent = 15405
        <Description("")> RejectedKitsSentSearch = 15406
        <Description("")> SendReasons2HO = 15407
        <Description("")> Fetchbranches = 15408
        <Description("")> ActivateClients = 15409
        <Description("")> GETREASONS = 15410
        <Description("")> FetchClientData = 15411
        <Description("")> GetDateForBrDispatchReq = 15412
        <Description("")> SendBankMaster = 15413
        <Description("")> GetStateMasterRespVerify = 15414
        <Description("")> SendBankMasterVerify = 15415
        <Description("")> ViewAllStatusReqHO = 15416
        <Description("")> ViewKitStatusSearchReqHO = 15417
        <Description("")> GETREASONSHO = 15418
        <Description("")> GETREASONSRptRcv = 15419
        <Description("")> GETREASONSRptSent = 15420
        <Description("")> ALLOWKITENTRY = 15421
        <Description("")> SENDQTY = 15422
        <Description("")> GetRejectedSentReq = 15423
        <Description("")> RollbackClientCodes = 15424
        <Description("")> GENCLCD = 15425
        <Description("")> GetGENCLCD = 15426
        ''' <summary>
        ''' Codes 15431–15436 are declared before 15428–15430. Both runs belong to the same kit
        ''' block.
        ''' </summary>
        <Description("")> ViewAllinitChqStatusReq = 15431
        <Description("")> ViewAllinitChqStatusResp = 15432
        <Description("")> ViewAllinitChqStatusReqHO = 15433
        <Description("Intial Cheque Report")> ViewKitinitChqStatusSearchReqHO = 15434
        <Description("")> ViewKitinitChqStatusSearchResp = 15435
        <Description("Intial Cheque Report")> ViewKitinitChqStatusSearchReq = 15436
        <Description("")> KITExceptionalreceived = 15428
        <Description("")> KITExcepreceivedByHO = 15429
        <Description("")> KitRefNo = 15430
        <Description("")> UpdateChq = 15438
        ''' <summary>
        ''' Codes 4500–4548 are the dashboard codes, and their "New" counterparts are 4800–4821.
        ''' Numbers 4519–4520, 4525–4526 and 4532–4533 have no member.
        ''' </summary>
        <Description("")> DashBoardCEOLoadReq = 4500
        <Description("")> TurnoverCDBResp = 4501
        <Description("")> ActiveTradersCDBResp = 4502
        <Description("")> TopScripNCCDBResp = 4503
        <Description("")> TopScripBCCDBResp = 4504
        <Description("")> TopScripNFCDBResp = 4505
        <Description("")> TopM2MOverAllPft = 4506
        <Description("")> TopM2MNCPft = 4507
        <Description("")> TopM2MBCPft = 4508
        <Description("")> TopM2MNFPft = 4509
        <Description("")> TopM2MOverAllLs = 4510
        <Description("")> TopM2MNCLs = 4511
        <Description("")> TopM2MBCLs = 4512
        <Description("")> TopM2MNFLs = 4513
        <Description("")> TopMgnNF = 4514
        <Description("")> TopMgnCU = 4515
        <Description("")> TopMgnScripWise = 4516
        <Description("")> TopM2MBrWisePft = 4517
        <Description("")> TopM2MBrWiseLs = 4518
        ''' <summary>
        ''' The PosLots… codes split into runs 4522–4524, 4527–4531 and 4534–4535. The O…
        ''' variants continue at 4541–4548, after TotalMgn and the CDB_ codes.
        ''' </summary>
        <Description("")> MktPostn = 4521
        <Description("")> PosLots = 4522
        <Description("")> PosLotsFL = 4523
        <Description("")> PosLotsFS = 4524
        <Description("")> PosLotsNL = 4527
        <Description("")> PosLotsNS = 4528
        <Description("")> PosLotsCW = 4529
        <Description("")> PosLotsCWFL = 4530
        <Description("")> PosLotsCWFS = 4531
        <Description("")> PosLotsCWNL = 4534
        <Description("")> PosLotsCWNS = 4535
        <Description("")> TotalMgn = 4536
        <Description("")> InfoMsgResponse = 4537
        <Description("")> CDB_LSRatioResp = 4538
        <Description("")> CDB_TO_OtherSegResp = 4539
        <Description("")> CDB_M2M = 4540
        <Description("")> PosLotsOCL = 4541
        <Description("")> PosLotsOCS = 4542
        <Description("")> PosLotsOPL = 4543
        <Description("")> PosLotsOPS = 4544
        <Description("")> PosLotsCWOCL = 4545
        <Description("")> PosLotsCWOPL = 4546
        <Description("")> PosLotsCWOCS = 4547
        <Description("")> PosLotsCWOPS = 4548
        ''' <summary>
        ''' Codes 4650–4658 are declared before 4600–4612, although numerically they come after.
        ''' </summary>
        <Description("")> ClientDataReq = 4650
        <Description("")> ClientDataResp = 4651
        <Description("")> ClientTradesReq = 4652
        <Description("")> ClientTradesResp = 4653
        <Description("")> ClientMarginResp = 4654
        <Description("")> RMDB_DayPostnReq = 4655
        <Description("")> RMDB_DayPostnResp = 4656
        <Description("")> RMDB_MgnReq = 4657
        <Description("")> RMDB_MgnResp = 4658
        ''' <summary>
        ''' The RMDB_ codes at 4600–4611 and 4655–4658 sit alongside RMDB_RTCurr and
        ''' RMDB_RTComm, which are far higher at 19109 and 19110.
        ''' </summary>
        <Description("")> RMDB_AllReq = 4600
        <Description("")> RMDB_AllResp = 4601
        <Description("")> RMDB_CashPostnResp = 4602
        <Description("")> RMDB_FnoPostnResp = 4603
        <Description("")> RMDB_BaseCapitalReq = 4610
        <Description("")> RMDB_BaseCapitalResp = 4611
        <Description("")> RM_SendMSG = 4612
        ''' <summary>
        ''' Codes 4800–4821 mirror the dashboard codes at 4500–4548 under new numbers. For
        ''' example, DashBoardCEOLoadReq (4500) and DashBoardCEOLoadReqNew (4800) are different
        ''' codes.
        ''' </summary>
        <Description("")> DashBoardCEOLoadReqNew = 4800
        <Description("Turn Over Request")> TurnoverCDBRespNew = 4801
        <Description("")> CDB_TO_OtherSegRespNew = 4802
        <Description("")> TopScripNCCDBRespNew = 4803
        <Description("")> TopScripBCCDBRespNew = 4804
        <Description("")> TopScripNFCDBRespNew = 4805
        <Description("")> TopMgnNFNew = 4806
        <Description("")> TopMgnCUNew = 4807
        <Description("")> TopMgnScripWiseNew = 4808
        <Description("")> TopM2MBrWisePftNew = 4809
        <Description("")> TopM2MBrWiseLsNew = 4810
        <Description("")> TotalMgnNew = 4811
        <Description("")> MktPostnNew = 4812
        <Description("")> TopM2MOverAllPftNew = 4813
        <Description("")> TopM2MNCPftNew = 4814
        <Description("")> TopM2MBCPftNew = 4815
        <Description("")> TopM2MNFPftNew = 4816
        <Description("")> TopM2MOverAllLsNew = 4817
        <Description("")> TopM2MNCLsNew = 4818
        <Description("")> TopM2MBCLsNew = 4819
        <Description("")> TopM2MNFLsNew = 4820
        <Description("")> CDB_PrClRatioRespNew = 4821
        ''' <summary>
        ''' Codes 5000–5063 are the Util_ codes. Util_LoginIDDetailsReq is 5000, the same value
        ''' as UserID, so a handler for one also receives the other. Numbers 5027 and 5028 have
        ''' no member.
        ''' </summary>
        <Description("")> Util_LoginIDDetailsReq = 5000
        <Description("")> Util_LoginIDDetailsResp = 5001
        <Description("")> Util_SavePaymentReq = 5002
        <Description("")> Util_PendingReqBr = 5003
        <Description("")> Util_PendingReqHO = 5004
        <Description("")> Util_PendingRespHO = 5005
        <Description("")> Util_PendingRespBr = 5006
        <Description("")> Util_ClearPaymentReq = 5007
        <Description("")> Util_GetCirTypesReq = 5008
        <Description("")> Util_GetCirTypesResp = 5009
        <Description("")> Util_CirUploadReq = 5010
        <Description("")> Util_PendingJVReqBr = 5011
        <Description("")> Util_PendingJVRespBr = 5012
        <Description("")> Util_PendingJVReqHO = 5013
        <Description("")> Util_PendingJVRespHO = 5014
        <Description("")> Util_ReasonReq = 5015
        <Description("")> Util_ReasonResp = 5016
        <Description("")> Util_saveJVEntry = 5017
        <Description("")> Util_AccRejJV = 5018
        <Description("")> Util_PendingJoReqBr = 5019
        <Description("")> Util_PendingJoRespBr = 5020
        <Description("")> Util_PendingJoReqHO = 5021
        <Description("")> Util_PendingJoRespHO = 5022
        <Description("")> Util_saveJournal = 5023
        <Description("")> Util_AccRejJournal = 5024
        <Description("")> Util_PendingAssetReq = 5025
        <Description("")> Util_PendingAssetResp = 5026
        <Description("")> Util_GrpReq = 5029
        <Description("")> Util_SubgrpReq = 5030
        <Description("")> Util_CondReq = 5031
        <Description("")> Util_GrpResp = 5032
        <Description("")> Util_SubgrpResp = 5033
        <Description("")> Util_CondResp = 5034
        <Description("")> Util_SaveAsset = 5035
        <Description("")> Util_AccRejAsset = 5036
        <Description("")> Util_PaymentReq = 5037
        <Description("")> Util_SearchReqLoad = 5038
        <Description("")> Util_SearchPaymentResp = 5039
        <Description("")> Util_SearchCircResp = 5040
        <Description("")> Util_SearchJVResp = 5041
        <Description("")> Util_SearchJournalResp = 5042
        <Description("")> Util_SearchAssetResp = 5043
        <Description("")> Util_SearchStatusResp = 5044
        <Description("")> Util_SearchReq = 5045
        <Description("")> Util_ReqdFldsReq = 5046
        <Description("")> Util_ReqdFldsResp = 5047
        <Description("")> Util_ChqImgReq = 5048
        <Description("")> Util_ChqImgResp = 5049
        <Description("")> Util_CMSPendingReq = 5050
        <Description("")> Util_CMSPendingResp = 5051
        <Description("")> Util_CMSSaveReq = 5052
        <Description("")> Util_AccRejCMS = 5053
        <Description("")> Util_SearchCMSResp = 5054
        <Description("")> Util_FileUploadReq = 5055
        <Description("")> Util_VchrSaveReq = 5056
        <Description("")> Util_AddChequeImageReq = 5057
        <Description("")> Util_NextVchrReq = 5058
        <Description("")> Util_NextVchrResp = 5059
        <Description("")> Util_GetUnCheckedVchrsReq = 5060
        <Description("")> Util_GetUnCheckedVchrsResp = 5061
        <Description("")> Util_AccRejVchr = 5062
        <Description("")> Util_SearchUnCheckedVchrsResp = 5063
        ''' <summary>
        ''' The CTCL codes 801–805 are declared here among the 5000 and 4700 runs. Numerically
        ''' they fall between 783 and 810.
        ''' </summary>
        <Description("Data for UserID")> CTCLUserID = 801
        <Description("Data for TerminalID")> CTCLTerminaIDData = 802
        <Description("Data for CTCL Activation")> CTCLActivation = 803
        <Description("Display Data for CTCL")> CTCLRefreshData = 804
        <Description("Update CTCL Client Details")> CTCLUpdateClient = 805
        ''' <summary>
        ''' The CSS_ codes run from 4701 to 4739, with ClientRemarks at 4737 inside the run.
        ''' Code 4700 has no member.
        ''' </summary>
        <Description("")> CSS_ClientDataResp = 4701
        <Description("")> CSS_ClientTradesReq = 4702
        <Description("")> CSS_ClientTradesResp = 4703
        <Description("")> CSS_ClientMarginResp = 4704
        <Description("")> CSS_DayPostnReq = 4705
        <Description("")> CSS_DayPostnResp = 4706
        <Description("")> CSS_MgnReq = 4707
        <Description("")> CSS_MgnResp = 4708
        <Description("")> CSS_ClientRTFNOReq = 4709
        <Description("")> CSS_ClientRTResp = 4710
        <Description("")> CSS_CashPostnResp = 4711
        <Description("")> CSS_ClientRTFNOResp = 4712
        <Description("")> CSS_BaseCapitalReq = 4713
        <Description("")> CSS_BaseCapitalResp = 4714
        <Description("")> CSS_ClientsDataReq = 4715
        <Description("")> CSS_ClientsDataResp = 4716
        <Description("")> CSS_StockDetailsRes = 4717
        <Description("")> CSS_ClientDBBODRes = 4718
        <Description("")> CSS_LedgerBalanceResp = 4719
        <Description("")> CSS_ClientRTData = 4720
        <Description("")> CSS_ClientDetailResponse = 4721
        <Description("")> CSS_TradesCount = 4722
        <Description("")> CSS_ClientMgn = 4723
        <Description("")> CSS_TrdLimitReq = 4724
        <Description("")> CSS_NCDEXclPosnwithBOD = 4725
        <Description("")> CSS_MCXClPosnwithBOD = 4726
        <Description("")> CSS_SendMsg = 4727
        <Description("")> CSS_ClientDetailsReq = 4728
        <Description("")> CSS_ClientInfoResp = 4729
        <Description("")> CSS_ClientRTCashReq = 4730
        <Description("")> CSS_ClientRTCashResp = 4731
        <Description("")> CSS_ClPersonalDetReq = 4732
        <Description("")> CSS_ClPersonalDetResp = 4733
        <Description("")> CSS_HoldingPosn = 4734
        <Description("")> CSS_LimitDetails = 4735
        <Description("")> CSS_NakedSell = 4736
        <Description("")> ClientRemarks = 4737
        <Description("")> CSS_NSESX = 4738
        <Description("")> CSS_MCXSX = 4739
        ''' <summary>
        ''' WHATSNEW is 2999, alone between the 2000–2010 run and 4500.
        ''' </summary>
        <Description("")> WHATSNEW = 2999
        ''' <summary>
        ''' This member has no Description attribute. A lookup of the attribute finds none here,
        ''' whereas members with Description("") find one holding an empty string.
        ''' </summary>
        ClientDetailsData = 15995
        <Description("")> BranchDetailsData = 15996
        <Description("")> ClientFamilyData = 15997
        <Description("")> ClientLedBalData = 15998
        <Description("")> AllExpiryDates = 15999
        ''' <summary>
        ''' LoginRequestnew (16000) is a separate code from LoginRequest (1). A handler for one
        ''' does not receive the other.
        ''' </summary>
        <Description("")> LoginRequestnew = 16000
        <Description("")> ClientDetailsDataLength = 16001
        <Description("")> UserDetails = 16002
        <Description("")> Notification = 16003
        <Description("")> TickDataRequest = 16004
        <Description("")> TickDataResponse = 16005
        <Description("")> TickDataPktSizeResponse = 16006
        <Description("")> RequestForClientDetails = 16007
        ''' <summary>
        ''' Reconnect is 16108. Codes 16009–16107 have no member, and neither does 16115 in the
        ''' run that follows.
        ''' </summary>
        <Description("")> Reconnect = 16108
        <Description("Company Wise Position")> CompanyWisePosition = 16109
        <Description("")> ExchangeWisePayInPayout = 16110
        <Description("Control Statement")> ControlStatement = 16111
        <Description("Control Statement")> ControlStatementComm = 16112
        <Description("Dorlalix Summary")> DorlalixSummaryNew = 16113
        <Description("Dorlalix FNO M2M Summary")> DorlalixFNOM2MSummaryNew = 16114
        <Description("")> FamNseCUClientBODPosnNew = 16116
        <Description("")> FamMCXCurrencyClBODPosn = 16117
        <Description("")> FamMCXClPosnwithBOD = 16118
        <Description("")> UpdatePayoutRemarks = 17000
        ''' <summary>
        ''' UserID is 5000, the same value as Util_LoginIDDetailsReq. The two are one enum
        ''' value.
        ''' </summary>
        <Description("")> UserID = 5000
        ''' <summary>
        ''' Codes 18000–18048 cover the scan upload codes, the commodity risky-client codes, and
        ''' the MCX-SX position, margin and trade requests.
        ''' </summary>
        <Description("")> ScanData = 18000
        <Description("")> AllScanDataTrsfed = 18001
        <Description("")> ScanUploadDetails = 18002
        <Description("")> ScanImgReq = 18003
        <Description("")> UpdScanUploadDetails = 18004
        <Description("")> getScanUploadDetails = 18005
        <Description("")> RiskyHGClientCommRes = 18006
        <Description("")> RiskyLWClientCommRes = 18007
        <Description("")> RiskyClientReqRemoveComm = 18008
        <Description("")> RiskyClientReqComm = 18009
        ''' <summary>
        ''' ScanUploadDetailsResp (18011) is declared before ScanStatus (18010). Only the number
        ''' matters.
        ''' </summary>
        <Description("")> ScanUploadDetailsResp = 18011
        <Description("")> ScanStatus = 18010
        <Description("Equity RMS Report New")> EquityRMSReport = 18012
        <Description("M2M BSE FNO Summary V")> FNOM2MBSEFnoSummaryV = 18013
        <Description("Client Details")> FNOM2MBSESummaryVDetail = 18014
        <Description("M2M BSE FNO Summary III")> FNOBSEM2MSummaryIII = 18015
        <Description("MCX Commodity Margin Calc")> MarginActualCalcNewComm = 18016
        <Description("Margin New MCX Commodity Calc Client")> MarginCalcMCXCommNew = 18017
        <Description("NSE Currency Margin Calc")> MarginActualCalcNewNSEECurr = 18018
        <Description("Margin New NSE Currency Calc Client")> MarginCalcNSECurrNew = 18019
        <Description("NCDEX Commodity Margin Calc")> MarginActualCalcNewNCDEXComm = 18020
        <Description("Margin New NCDEX Commodity Calc Client")> MarginCalcNCDEXCommNew = 18021
        <Description("RM DashBoard")> RMDashBoard = 18022
        <Description("")> RMHoldingPosn = 18023
        <Description("")> TopScripRMDBRespNew = 18024
        <Description("")> RMDashBoardLoadReqNew = 18027
        <Description("")> RMTopMgnCUNew = 18028
        <Description("")> RMTopMgnNFNew = 18029
        <Description("Client BOD MCX-SX FNO Position")> ClientPositionMCXSXFNO = 18030
        <Description("Client Position MCX-SX FNO")> ClientPositionIntraMCXSXFNO = 18031
        <Description("All Position MCX-SX FNO")> AllMCXSXFno = 18032
        <Description("All Position MCX-SX FNO Qty")> ClientwiseMCXSXFNOQtyUni = 18033
        <Description("All Position MCX-SX FNO Qty")> ClientwiseMCXSXFNOQty = 18034
        <Description("All Position Intra FNO")> AllIntraMCXSXFnoUni = 18035
        <Description("All Position Intra MCX-SX FNO")> AllIntraMCXSXFno = 18036
        <Description("Naked Short MCX-SX FNO")> NakedShortMCXSXFNO = 18037
        <Description("MCX-SX M2M FNO Summary III")> MCXSXFNOM2MSummaryIII = 18038
        <Description("Client Details")> MCXSXFNOM2MSummaryVDetail = 18039
        <Description("MCX-SX M2M FNO Summary V")> MCXSXFNOM2MSummaryV = 18040
        <Description("MCX-SX FNO Scrip Wise Margin")> MCXSXFNOScripWiseMargin = 18041
        <Description("MCX-SX FNO Scrip Wise Client Margin")> MCXSXFNOScripWiseClientMargin = 18042
        <Description("MCX-SX FNO Latest SPAN")> MCXSXFNOLatestSPAN = 18043
        <Description("Trades BSE FNO")> TradesMCXSXFno = 18044
        <Description("Trades MCX-SX")> TradesMCXSXCash = 18045
        <Description("MCX-SX FNO TurnOver")> TotalMCXSXFNOTO = 18046
        <Description("MCX-SX Cash TurnOver")> TotalMCXSXCashTO = 18047
        <Description("")> CombinedMCXSXFNOQtyDetails = 18048
        ''' <summary>
        ''' CombinedMCXSXFNOQty is 19049, while its details code just above is 18048. The
        ''' numbers then continue upward from 19049, so 18049–19048 has no member at all.
        ''' </summary>
        <Description("")> CombinedMCXSXFNOQty = 19049
        <Description("Combined Scrip Wise MCX-SX Cash Qty")> CombinedMCXSXCashQtyDetails = 19050
        <Description("")> CombinedMCXSXCashQty = 19051
        <Description("All Posn Intra MCX-SX FNO")> AllCLIntraQtyMCXSXFNOUni = 19052
        <Description("All Position Intra FNO")> AllCLIntraQtyMCXSXFNO = 19053
        <Description("")> MCXSXFNOExpiryDate = 19054
        <Description("All Position Intra MCX-SX Cash")> AllCLIntraQtyMCXSXCashUni = 19055
        <Description("All Position Intra MCX-SX Cash")> AllCLIntraQtyMCXSXCash = 19056
        <Description("MCX-SX FNO Trades")> MCXSXFNOTrades = 19057
        <Description("MCX-SX Cash Trades")> MCXSXCashTrades = 19058
        <Description("MCX-SX FNO TurnOver")> CLwiseTOverMCXSXFNO = 19059
        <Description("MCX-SX Cash TurnOver")> CLwiseTOverMCXSXCash = 19060
        <Description("MCX-SX FNO Terminal")> MCXSXFNOTerminal = 19061
        <Description("MCX-SX Cash Terminal")> MCXSXCashTerminal = 19062
        <Description("Client Wise NSE FNO Terminal")> ClWiseMCXSXFNOTerminal = 19063
        <Description("Client Wise NSE Cash Terminal")> ClWiseMCXSXCashTerminal = 19064
        <Description("Group Wise NSE FNO TurnOver")> GrpwiseTOverMCXSXFNO = 19065
        <Description("Group Wise NSE Cash TurnOver")> GrpwiseTOverMCXSXCash = 19066
        <Description("Branch Wise MCX-SX FNO Details")> BranchWiseMCXSXFNOSummaryDetails = 19067
        <Description("Branch Wise MCX-SX FNO Summary")> BranchWiseMCXSXFNOSummary = 19068
        <Description("")> MCXSXLongShortReport = 19069
        <Description("MCX-SX Long Short Scrip")> MCXSXLongShortScrip = 19070
        <Description("Margin New MCX Currency Calc Client")> MarginCalcMCXCurrNew = 19071
        <Description("MCX Currency Margin Calc")> MarginActualCalcNewMCXCurr = 19072
        <Description("")> OurMktPositionMCXSXCash = 19073
        <Description("")> OurMktPositionMCXSXFNO = 19074
        <Description("")> TradedMCXSXIlliquidScrips = 19075
        <Description("")> ALLMCXSXIlliquidScrips = 19076
        <Description("")> TradedBanScripsMCXSX = 19077
        <Description("")> BanScripsMCXSX = 19078
        <Description("")> MCXSXBanScripsTrades = 19079
        <Description("")> MCXSXBanScripsummary = 19080
        <Description("")> AllCommoditySummaryDetails = 19081
        <Description("")> AllCommoditySummary = 19082
        <Description("All Commodity Risk Report")> AllCommodityRiskReport = 19083
        <Description("BSE FNO Latest SPAN")> BSEFNOLatestSPAN = 19084
        <Description("TM BSE Cash TurnOver")> TMBSECashTO = 19085
        <Description("TM NSE Cash TurnOver")> TMNSECashTO = 19086
        <Description("TM NSE FNO TurnOver")> TMNSEFNOTO = 19087
        <Description("TM MCX-SX Cash TurnOver")> TMMCXSXCashTO = 19088
        <Description("TM MCX-SX FNO TurnOver")> TMMCXSXFNOTO = 19089
        <Description("TM Overall Cash TurnOver")> TMOverallCashTO = 19090
        <Description("Combined (Cash+FNO) TurnOver")> TMCombinedTO = 19091
        <Description("TM NSE-SX  TurnOver")> TMNSECurrTO = 19092
        <Description("TM MCX-SX TurnOver")> TMMCXCurrTO = 19093
        <Description("TM MCX TurnOver")> TMMCXCommTO = 19094
        <Description("TM NCDEX TurnOver")> TMNCDEXCommTO = 19095
        <Description("")> EntityBranchSummary = 19096
        <Description("")> EntityTopDrClients = 19097
        <Description("Stress Report")> StressPoint = 19098
        <Description("Commodity RMS Snap Shot")> CommRMSSnapShot = 19099
        <Description("")> EntityBanScrip = 19100
        <Description("Surveillance Data")> SurveillanceData = 19101
        <Description("")> MCXClPosnWithBODNew = 19102
        <Description("")> NCDEXClPosnWithBODNew = 19103
        <Description("NSE-SX Client Position Report")> NSESXClPosnWithBODNew = 19104
        <Description("")> MCXSXClPosnWithBODNew = 19105
        <Description("Financial Obligation")> FinancialObligation = 19106
        <Description("Security Obligation")> SecurityObligation = 19107
        <Description("NBFC Risk Report")> NBFCRiskReport = 19108
        <Description("")> RMDB_RTCurr = 19109
        <Description("")> RMDB_RTComm = 19110
        <Description("")> TradesReq = 19111
        <Description("")> CommTradesReq = 19112
        <Description("Bill Details")> BillDetails = 19113
        <Description("Dealer Trade Details")> DealerTradeDetails = 19114
        <Description("Dealer Trade Details Update")> DealerTradeDetailsUpdate = 19115
        <Description("Commodity RMS Report")> CommRMSReport = 19116
        <Description("")> DGCXClPosnWithBODNew = 19117
        <Description("ALL DGCX Position New")> DGCXAllPosnNew = 19118
        <Description("")> CRMSNew = 19119
        <Description("")> ScripMovementReq = 19120
        <Description("")> MISREQ = 19121
        <Description("")> MISDATA = 19122
        <Description("")> GetSalesMisSeg = 19123
        <Description("")> GetExchange = 19124
        <Description("")> GetSalesMisExchange = 19125
        <Description("")> ScripMovementRes = 19126
        <Description("")> MisRes = 19127
        <Description("")> TurnoverRes = 19128
        <Description("")> MISDataRes = 19129
        <Description("")> ScripMovement = 19130
        <Description("")> ClientPart = 19131
        <Description("")> RMBMPerformance = 19132
        <Description("")> DEALERPerformance = 19133
        <Description("")> SalesPersonPerformance = 19134
        <Description("")> MISEvnobex = 19135
        <Description("")> TurnOverEvnobex = 19136
        <Description("")> SegWisePerformance = 19137
        <Description("")> ChatMsg = 19138
        ''' <summary>
        ''' ChatMsgToALL and AttachFile are both 19139. An attached-file message and a message
        ''' to all arrive under one code.
        ''' </summary>
        <Description("")> ChatMsgToALL = 19139
        ''' <summary>
        ''' Shares 19139 with ChatMsgToALL.
        ''' </summary>
        <Description("")> AttachFile = 19139
        <Description("")> ChatMsgToBranch = 19140
        <Description("")> ChatMsgToHO = 19141
        <Description("")> ChatMsgToFranch = 19142
        <Description("Client Position Data")> EVNOBEXPosnDetails = 19143
        <Description("Agri Non-Agri Risk Report Data")> AgriNonAgriRiskReport = 19144
        <Description("Bill Details")> MgnMonitorClient = 19145
        <Description("")> ScripMovementSeg = 19146
        <Description("")> RMPerformance = 19147
        <Description("")> DealerwiseClCombined = 19148
        <Description("")> BMPerformance = 19149
        <Description("")> DTFileGen = 19150
        <Description("Report")> DTReport2 = 19151
        <Description("Galvetro Report")> GalvetroReport = 19152
        <Description("Traded Ban Commodities Report")> TradedBanComm = 19153
        <Description("")> BanCommTrades = 19154
        <Description("")> BanCommSummary = 19155
        <Description("")> DealerData = 19156
        <Description("Currency Branch Wise  Details")> CurrBrWiseSummaryDetails = 19157
        <Description("Currency Branch Wise  Summary")> CurrBrWiseSummary = 19158
        <Description("")> UCXClPosnWithBOD = 19159
        <Description("ALL UCX Position New")> UCXAllPosn = 19160
        <Description("")> UCXClwiseTrades = 19161
        <Description("")> UCXAllTrades = 19162
        <Description("")> UCXClwiseTerminalSummary = 19163
        <Description("")> UCXTerminalSummary = 19164
        <Description("")> UCXSummary = 19165
        <Description("UCX LATEST SPAN")> UCXLatestSPAN = 19166
        <Description("ArbitrageReportVI")> ArbitrageReportIX = 19167
        <Description("")> UCXFileDetails = 19168
        <Description("UCX TurnOver")> UCXClwiseTO = 19169
        <Description("")> MrktPosnUCX = 19170
        <Description("Galvetro Dealer wise Report")> GalvetroDealerwiseReport = 19171
        <Description("")> commentary = 19172
        <Description("")> WebLink = 19173
        <Description("")> JobberDetails = 19174
        <Description("")> ScripWiseMarginjob = 19175
        <Description("Option MTM Report")> OptionMTMReport = 19176
        <Description("")> GetClientsTO = 19177
        <Description("")> QueryExecute = 19178
        <Description("")> FundUtilization = 19179
        <Description("Traded Clients Details Data")> EVNOBEXTradedClientDetails = 19180
        <Description("Dealer Trade Details Update")> DealerTradeDetailsUpdateNew = 19181
        <Description("Dealer Master")> EVNOBEXDealerMaster = 19182
        <Description("SalesPerson Master")> EVNOBEXSalesPersonMaster = 19183
        <Description("NBFC Risk Report")> AllSegBranchWiseTO = 19184
        <Description("")> clientRemarkDetails = 19185
        <Description("EVNOBEX RMS Report")> BPTRMSReport = 19186
        <Description("Option Greeks Data")> OptionGreeks = 19187
        <Description("")> CurrCrossTradesDetails = 19188
        <Description("")> CurrCrossTrades = 19189
        <Description("UserUD wise TurnOver Report")> GlobeUserIdwiseTO = 19190
        <Description("Maximum Margin Utilization Report")> GlobeMaxMgnUtilization = 19191
        <Description("")> CurrSelfTradesDetails = 19192
        <Description("")> CurrSelfTrades = 19193
        <Description("")> ArbitrageCurr3Details = 19194
        <Description("")> ArbitrageCurr3 = 19195
        <Description("Commodity Position Details")> CommPosnDetails = 19196
        <Description("")> clientAmountDetails = 19197
        <Description("")> clientAmountDetailsNO = 19198
        <Description("")> GetScripNames = 19199
        <Description("")> StockUpdate = 19200
        <Description("Total Currency TurnOver")> CurrTurnOver = 19201
        <Description("Total Commodity TurnOver")> CommTurnOver = 19202
        <Description("")> MCXBRClPosnWithBODNew = 19203
        <Description("")> TEST = 19204
        <Description("")> AutoSaveTime = 19205
        <Description("BSE-SX Client Position Report")> BSESXClPosnWithBODNew = 19206
        <Description("BSE-SX All Client Position Report")> BSESXAllBSESXClPosnBOD = 19207
        <Description("")> BSESXClwiseTrades = 19208
        <Description("")> BSESXAllTrades = 19209
        <Description("BSE-SX LATEST SPAN")> BSECurrencyLatestSpan = 19210
        <Description("")> BSECurrFileDetails = 19211
        <Description("Trades")> BSECurrTradeRequest = 19212
        <Description("")> BSESXTerminalWiseSummary = 19213
        <Description("Combined Commodity Margin Shortfall")> CommMgnShortFall = 19214
        <Description("")> BSESXClWiseTerminalSummary = 19215
        <Description("Option Greeks Data")> GreekCalculator = 19216
        <Description("")> StockFuturesData = 19217
        <Description("Request Var Margin")> VarMargin = 19218
        <Description("Request Live Margin")> LiveMargin = 19219
        <Description("Offline Orders")> OfflineOrders = 19220
        <Description("Offline Orders HO")> OfflineOrdersHO = 19221
        <Description("Ban Scrip Pro Summary")> BanscripProSummary = 19222
        <Description("Client Position Cash Segment Wise for ho")> ClPositionIntraCashSegWiseNewforho = 19223
        <Description("Generate File")> GenerateFile = 19224
        <Description("ScripProDatails")> ScripProDatails = 19225
        <Description("ALL MCX Position New offline orders")> MCXAllPosnNewoffline = 19226
        <Description("Offline Orders")> OfflineOrdersmcx = 19227
        <Description("Offline Orders update")> OfflineOrdersupdate = 19228
        <Description("ALL Position New")> AllPosnNew1 = 19229
        <Description("Comm DGCX M2M Summary")> CommDGCXM2MSummary = 19230
        <Description("")> DGCXSummary = 19231
        <Description("Request Margin Difference Report")> margindifferencereport = 19232
        <Description("DGCX Summary Report")> DGCXSummarydetails = 19233
        <Description("????? Difference Report")> dwscripbin = 19234
        <Description("Pledge Analysis Report I")> PledgeReportI = 19235
        <Description("Pledge Details")> PledgeReportIDetails = 19236
        <Description("Pledge Analysis Report II")> PledgeReportII = 19237
        <Description("Pledge Details")> PledgeReportIIDetails = 19238
        <Description("Option FNO M2M Report New1")> RaldavelOptionFNOM2MNew1 = 19239
        <Description("Scrip Analysis")> ScripAnalysis = 19240
        <Description("Scrip Analysis Details")> ScripAnalysisDetails = 19241
        <Description("NakedSell")> NakedSell = 19242
        <Description("Scrip Dashboard")> ScripDashboard = 19243
        <Description("Scrip Dashboard Details")> ScripDashboardDetails = 19244
        <Description("GreekCalculatorCombo")> GreekCalculatorDetails = 19245
        <Description("GreekCalculatorStockFuture")> GreekCalculatorStockFuture = 19246
        <Description("GreekCalculatorUser")> GreekCalculatorUser = 19247
        <Description("DorlalixDualReq")> DorlalixDualReq = 19248
        <Description("DorlalixDualReq")> DorlalixDualRequpper = 19249
        <Description("MarginShortfallReply")> MarginShortfallReply = 19250
        <Description("ChequeDetails")> ChequeDetails = 19251
        <Description("SaveChequeDetails")> SaveChequeDetails = 19252
        <Description("VenDueReportClientCount")> VenDueReportClientCount = 19253
        <Description("BNPelnenorFNOM2MSummaryV")> BNPelnenorFNOM2MSummaryV = 19254
        <Description("JalbevikClPosnWithBOD")> JalbevikClPosnWithBOD = 19255
        <Description("JalbevikAllClPosnWithBOD")> JalbevikAllClPosnWithBOD = 19256
        <Description("JalbevikSummary")> JalbevikSummary = 19257
        <Description("JalbevikSummary")> JalbevikAllTrades = 19258
        <Description("Overall Scripwise Cash Summary")> ScripwiseCashSummary = 19259
        <Description("DailyAlerts")> DailyAlerts = 19260
        <Description("DailyAlerts")> DailyAlertsresp = 19261
        <Description("VenDueReportSMSreq")> VenDueReportSMSreq = 19262
        <Description("DisplayDataSms")> DisplayDataSms = 19263
        <Description("SmsEmailData")> SmsEmailData = 19264
        <Description("SendSMS")> SendSMS = 19265
        <Description("ApprovedUnapproved")> ApprovedUnapproved = 19266
        <Description("StartStopSMS")> StartStopSMS = 19267
        <Description("ChkJobStatus")> ChkJobStatus = 19268
        <Description("ApprovedUnapprovedPosn")> ApprovedUnapprovedPosn = 19269
        <Description("AddGreekPosn")> AddGreekPosn = 19270
        <Description("SLBM")> ClientPositionSLBM = 19271
        <Description("Trades SLBM")> TradesSLBM = 19272
        <Description("TradesDataNew")> TradesDataNew = 19273
        <Description("Pledge Report III")> PledgeReportIII = 19274
        <Description("Pledge Report III details")> PledgeReportIIIDetails = 19275
        <Description("PledgeReportIV")> PledgeReportIV = 19276
        <Description("WelvinorHoldingReport")> WelvinorHoldingReport = 19277
        <Description("WelvinorCOReport")> WelvinorCOReport = 19278
        <Description("WelvinorBOReport")> WelvinorBOReport = 19279
        <Description("WelvinorPositionConversionReport")> WelvinorPositionConversionReport = 19280
        <Description("TickerSound")> TickerSound = 19281
        <Description("CustomerLastTrade")> CustomerLastTrade = 19282
        <Description("MTMReportSummary")> MTMReportSummary = 19283
        <Description("NseFnoSummaryNew")> NseFnoSummaryNew = 19284
        <Description("OverallCashsummaryNew")> OverallCashsummaryNew = 19285
        <Description("LoginToPinter")> LoginToPointer = 19286
        <Description("ChgPointerPwd")> ChgPointerPwd = 19287
        <Description("VerifyOrder_Pointer")> VerifyOrder_Pointer = 19288
        <Description("PointerMSG")> PointerMSG = 19289
        <Description("ScripConcentration")> ScripConcentration = 19290
        <Description("NewMaalPhodo")> NewMaalPhodo = 19291
        <Description("NewMaalPhodo")> NewMaalPhodo1 = 19292
        <Description("NewMaalPhodo")> NewMaalPhodo2 = 19293
        <Description("NewMaalPhodo")> NewMaalPhodoFile = 19294
        <Description("NewMaalPhodo")> NewMaalPhodoFile1 = 19295
        <Description("NewMaalPhodo")> NewMaalPhodoFile2 = 19296
        <Description("NewMaalPhodo")> NewMaalPhodoProc1 = 19297
        <Description("NewMaalPhodo")> NewMaalPhodoProc2 = 19298
        <Description("NewMaalPhodo")> NewMaalPhodoReverse = 19299
        <Description("MTFLiveReport")> MTFLiveReport = 19300
        <Description("TradingWithoutMoney")> TradingWithoutMoney = 19301
        <Description("TwoThreeLegReport")> TwoThreeLeg = 19302
        <Description("CombineMarginReport")> CombineMarginReport = 19303
        <Description("AGEINGReport")> AgeingNewReport = 19304
        <Description("AntimoneyLaundering")> AntimoneyLaundering = 19305
        <Description("AGEINGReport")> AgeingNewReport1 = 19306
        <Description("CustomerLastTrade")> CustomerLastTrade1 = 19307
        <Description("UnPledgeReportI")> UnPledgeReportI = 19308
        <Description("UnPledgeReportI")> UnPledgeReportDetails = 19309
        <Description("OptionGreek")> OptionGreek = 19310
        <Description("OptionGreek")> OptionGreekPortFolio = 19311
        <Description("CombineMarginReport")> UserDefComMargin = 19312
        <Description("PledgeReportV")> PledgeReportV = 19313
        <Description("RiskManager")> RiskManager = 19314
        <Description("RiskViewer")> RiskViewer = 19315
        <Description("NewMaalPhodo")> NewMaalPhodoProc3 = 19316
        <Description("NewMaalPhodo")> NewMaalPhodoReverse1 = 19317
        <Description("NewMaalPhodo")> NewMaalPhodoReverse2 = 19318
        <Description("PledgeReportV")> PledgeReportStatus = 19319
        <Description("NewMaalPhodo")> MaalPhodoStatus = 19320
        <Description("BSESXM2MSummary")> BSESXM2MSummary = 19321
        <Description("BSESXM2MSummary")> BSESXM2MSummaryDetails = 19322
        <Description("NSEBSESummary")> NSEBSESummary = 19323
        <Description("NSEBSESummary")> NSEBSESummaryDetails = 19324
        <Description("NewMaalPhodo")> NewMaalPhodoM2M = 19325
        <Description("WelvinorAnalysis")> WelvinorAnalysis = 19326
        <Description("WelvinorAnalysisDetails")> WelvinorAnalysisDetails = 19327
        <Description("CommOpenInterest")> CommOpenInterest = 19328
        <Description("MaalPhodoFile")> MaalPhodoFile = 19329
        <Description("JMRiskReport")> JMRiskReport = 19330
        <Description("JMClientRemark")> JMClientRemark = 19331
        <Description("CommScrips")> CommScrips = 19332
        <Description("CommodityTurnOver")> CommodityTurnOver = 19333
        <Description("TradeBook")> TradeBook = 19334
        <Description("RiskHeaders")> RiskHeaders = 19335
        <Description("RiskObserv1")> RiskObserv1 = 19336
        ''' <summary>
        ''' RiskObserv1 to RiskObserv4 are all 19336, although each has its own caption. By
        ''' value they are one code, so a caption read back from the value returns the text of
        ''' only one of them.
        ''' </summary>
        <Description("RiskObserv2")> RiskObserv2 = 19336
        <Description("RiskObserv3")> RiskObserv3 = 19336
        <Description("RiskObserv4")> RiskObserv4 = 19336
        <Description("CommExpiry")> CommExpiry = 19337
        <Description("CustomerTrade")> CustomerTrade = 19338
        <Description("LedgerBalDate")> LedgerBalDate = 19339
        <Description("OpenInterestAnalysis")> OpenInterestAnalysis = 19340
        <Description("ParamRequest")> ParamRequest = 19341
        <Description("GlobalServ")> GlobalServ = 19342
        <Description("GlobalServDetails")> GlobalServDetails = 19343
        <Description("CommodityMTF")> CommodityMTF = 19344
        <Description("CombineMargin2")> CombineMargin2 = 19345
        <Description("RiskManagement")> RiskManagement = 19346
        <Description("MeltelorRMSReport")> MeltelorRMSReport = 19347
        <Description("MeltelorRMSDetails")> MeltelorRMSDetails = 19348
        <Description("DebitClientTrading ")> DebitClientTrading = 19349
        <Description("DebitClientTradingDetails")> DebitClientTradingDetails = 19350
        <Description("CLPosnBODTMNew")> CLPosnBODTMNew = 19351
        <Description("NewMaalPhodo1")> NewMaalPhodoM2M1 = 19352
        <Description("MCX Live Margin")> MCXLiveMargin = 19353
        <Description("NCDEX Live Margin")> NCDEXLiveMargin = 19354
        <Description("OnlineMarginMonitor")> OnlineMarginMonitor = 19355
        <Description("ScripMarginClient")> ScripMarginClient = 19356
        <Description("ClientPosition")> ClientPosition = 19357
        <Description("TradeReconcile")> TradeReconcile = 19358
        <Description("ApproveTrades")> ApproveTrades = 19359
        <Description("RejectTrades")> RejectTrades = 19360
        <Description("NBFCReport")> NBFCReport = 19361
        <Description("SecurityMargin")> SecurityMargin = 19362
        <Description("CircuitObservation2Det")> CircuitObservation2Det = 19363
        <Description("DownloadMTMFiles")> DownloadMTMFiles = 19364
        <Description("DownloadReverseFiles")> DownloadReverseFiles = 19365
        <Description("VenClientPosn")> VenClientPosn = 19366
        <Description("AlertClientsFOTrade")> AlertClientsFOTrade = 19367
        <Description("NewMTMReport")> NewMTMReport = 19368
        <Description("VenScripConc")> VenScripConc = 19369
        <Description("ProcessScripConcentration")> ProcessScripConcentration = 19370
        <Description("Commodity TM Report New")> CommodityTMReportNew = 19371
        <Description("Combined TM OIV Report")> CombinedTMOIV = 19372
        <Description("Combined Client OIV Report")> CombinedClientOIV = 19373
        <Description("Commodity TM Limit Report")> CombinedTMLimit = 19374
        <Description("Commodity Client Limit Report")> CombinedClientLimit = 19375
        <Description("amdAlerts")> amdAlerts = 19376
        <Description("Pledge1")> Pledge1 = 19377
        <Description("Pledge1Details")> Pledge1Details = 19378
        <Description("Pledge2")> Pledge2 = 19379
        <Description("Pledge2Details")> Pledge2Details = 19380
        <Description("BranchwiseTurnover")> BranchwiseTurnover = 19381
        <Description("Branchwiseclient")> BranchwiseClient = 19382
        <Description("PledgeNew")> PledgeNew = 19383
        <Description("PledgeNewDetails")> PledgeNewDetails = 19384
        <Description("SavePledgeQty")> SavePledgeQty = 19385
        <Description("PledgeAllocProcess")> PledgeAllocProcess = 19386
        <Description("Client Position Report")> ClientPositionFenlario = 19387
        <Description("DGCXAllEXCHSummary")> DGCXAllEXCHSummary = 19388
        ''' <summary>
        ''' Codes 20001–20010 are declared after 19388 and before the 50000 run. PledgeHistDates
        ''' at 20005 shares its number with SaveReconcileQty.
        ''' </summary>
        <Description("MaalPhodoCashMTM1")> MaalPhodoCashMTM1 = 20001
        <Description("MaalPhodoCashMTM2")> MaalPhodoCashMTM2 = 20002
        <Description("OnlineRiskMonitor")> OnlineRiskMonitor = 20003
        <Description("PledgeHistory")> PledgeHistory = 20004
        ''' <summary>
        ''' PledgeHistDates is 20005, the same value as SaveReconcileQty, which is declared
        ''' further down.
        ''' </summary>
        <Description("PledgeHistDates")> PledgeHistDates = 20005
        <Description("OnlineRiskMonitorFamily")> OnlineRiskMonitorFamily = 20006
        <Description("CommITMOTM")> CommITMOTM = 20007
        <Description("PhysicalDelivery")> PhysicalDelivery = 20008
        <Description("PhysicalDeliveryDetails")> PhysicalDeliveryDetails = 20009
        <Description("OnlineRiskMonitorDetails")> OnlineRiskMonitorDetails = 20010
        ''' <summary>
        ''' Codes 50001–50035 hold the MCX online monitor, client master, trade reconcile and
        ''' RMS approval codes. Code 50033 has no member. At 50035 this is the highest value in
        ''' the enum, 15500 below the UInt16 limit of 65535.
        ''' </summary>
        <Description("OnlineMonitor_MCX")> OnlineMonitor_MCX = 50001
        <Description("OmmOITMOIV_MCX")> OmmOITMOIV_MCX = 50002
        <Description("OmmOIClientWise_MCX")> OmmOIClientWise_MCX = 50003
        <Description("ClientMaster")> ClientMaster = 50004
        <Description("HolidayMaster")> HolidayMaster = 50005
        <Description("TenderMaster")> TenderMaster = 50006
        <Description("ClientMasterSPAN")> ClientMasterSPAN = 50007
        <Description("ClientMasterExposure")> ClientMasterExposure = 50008
        <Description("ClientMasterMTM")> ClientMasterMTM = 50009
        <Description("ClientMasterPositionLimit")> ClientMasterPositionLimit = 50010
        <Description("ClientMasterAdv")> ClientMasterAdv = 50011
        <Description("CMTMLink")> CMTMLink = 50012
        <Description("NonStockDataReq")> NonStockDataReq = 50013
        <Description("NonStockDataUpdation")> NonStockDataUpdation = 50014
        <Description("CommodityPosnReq")> CommodityPosnReq = 50015
        <Description("CommodityMarginReq")> CommodityMarginReq = 50016
        ''' <summary>
        ''' The …GU trade reconcile codes come in single and All… pairs one number apart, for
        ''' example TradeReconcileGU 50017 and TradeReconcileAllGU 50018. The RMS approval codes
        ''' at 50023–50028 follow the same layout.
        ''' </summary>
        <Description("TradeReconcileGU")> TradeReconcileGU = 50017
        <Description("TradeReconcileAllGU")> TradeReconcileAllGU = 50018
        <Description("TradeRejectGU")> TradeRejectGU = 50019
        <Description("TradeRejectAllGU")> TradeRejectAllGU = 50020
        <Description("TradeUnconcileGU")> TradeUnconcileGU = 50021
        <Description("TradeUnconcileAllGU")> TradeUnconcileAllGU = 50022
        <Description("RMSApproveGU")> RMSApproveGU = 50023
        <Description("RMSApproveAllGU")> RMSApproveAllGU = 50024
        <Description("RMSRejectGU")> RMSRejectGU = 50025
        <Description("RMSRejectALLGU")> RMSRejectALLGU = 50026
        <Description("RMSUnApproveGU")> RMSUnApproveGU = 50027
        <Description("RMSUNAPPROVEAllGU")> RMSUNAPPROVEAllGU = 50028
        <Description("RMSExportGU")> RMSExportGU = 50029
        <Description("CommodityPosnApprovalReq")> CommodityPosnApprovalReq = 50030
        <Description("CommodityMarginApprovalReq")> CommodityMarginApprovalReq = 50031
        <Description("TradeReconcileStatus")> TradeReconcileStatus = 50032
        <Description("Alerts")> Alerts = 50034
        <Description("AlertSettings")> AlertSettings = 50035
        ''' <summary>
        ''' SaveReconcileQty is 20005, the same value as PledgeHistDates, and it is declared
        ''' after the 50000 run. A Select Case on 20005 cannot route these two apart.
        ''' </summary>
        <Description("SaveReconcileQty")> SaveReconcileQty = 20005
        ''' <summary>
        ''' Codes 19420–19478 are declared after the 50000 run. Numerically they follow 19388,
        ''' with 19389–19419, 19422 and 19459 having no member.
        ''' </summary>
        <Description("OnlineMonitor_NCDEX")> OnlineMonitor_NCDEX = 19420
        <Description("OmmOITMOIV_NCDEX")> OmmOITMOIV_NCDEX = 19421
        <Description("OmmOIClientWise_NCDEX")> OmmOIClientWise_NCDEX = 19423
        <Description("NCDEX LATEST SPAN NEW")> NCDEXLatestSPANNEW = 19424
        <Description("RaldavelNBFCReport")> RaldavelNBFCReport = 19425
        <Description("RaldavelNBFCReport")> RaldavelNBFCReport1 = 19426
        <Description("DealMoneyReport")> DealMoneyReport = 19427
        <Description("ScripwiseClientPosition")> ScripwiseClientPosition = 19428
        ''' <summary>
        ''' The NSE and BSE commodity codes at 19429–19440 mirror the MCX and NCDEX online
        ''' monitor codes: a client position, an all-client position, and the OmmOITMOIV,
        ''' OmmOIClientWise and OnlineMonitor codes for each exchange.
        ''' </summary>
        <Description("NseCommClientPosition")> NseCommClientPosition = 19429
        <Description("NseCommAllClientPosnWithBodNew")> NseCommAllClientPosnWithBodNew = 19430
        <Description("NseBseCommSummary")> NseBseCommSummary = 19431
        <Description("NseBseCommSummaryDetails")> NseBseCommSummaryDetails = 19432
        <Description("OmmOITMOIV_NSEComm")> OmmOITMOIV_NSEComm = 19433
        <Description("OmmOIClientWise_NSEComm")> OmmOIClientWise_NSEComm = 19434
        <Description("OnlineMonitor_NSEComm")> OnlineMonitor_NSEComm = 19435
        <Description("BseCommClientPosition")> BseCommClientPosition = 19436
        <Description("BseCommAllClientPosnWithBodNew")> BseCommAllClientPosnWithBodNew = 19437
        <Description("OmmOITMOIV_BSEComm")> OmmOITMOIV_BSEComm = 19438
        <Description("OmmOIClientWise_BSEComm")> OmmOIClientWise_BSEComm = 19439
        <Description("OnlineMonitor_NSEComm")> OnlineMonitor_BSEComm = 19440
        <Description("SquareOfReport")> SquareOfReport = 19441
        <Description("SquareOfReportDetails")> SquareOfReportDetails = 19442
        <Description("PMLAReport")> PMLATextBox = 19443
        <Description("DealMoneyReport")> Quavetixreport = 19444
        <Description("PMLA")> PMLA = 19445
        <Description("PMLA1")> PMLA1 = 19446
        <Description("PMLAData")> PMLAData = 19447
        <Description("CommClientPosition")> CommClientPosition = 19448
        <Description("NSECOMMLatestSPANNEW")> NSECOMMLatestSPANNEW = 19449
        <Description("BSECOMMLatestSPANNEW")> BSECOMMLatestSPANNEW = 19450
        <Description("LASReport")> LASReport = 19451
        <Description("PMLAUpper")> PMLAUPPER = 19452
        <Description("PMLALower")> PMLALOWER = 19453
        <Description("MenuNames")> MenuNames = 19454
        ''' <summary>
        ''' Report1 to Report6 and their detail codes run from 19455 to 19471, with
        ''' ExchangeMaster and the alert settings codes in between at 19460–19466.
        ''' </summary>
        <Description("Report1")> Report1 = 19455
        <Description("Report2")> Report2 = 19456
        <Description("Report3")> Report3 = 19457
        <Description("Report3")> Report3Details = 19458
        <Description("ExchangeMaster")> ExchangeMaster = 19460
        <Description("CommMasterDwnldResp")> CommMasterDwnldResp = 19461
        <Description("EmailSettings")> EmailSettings = 19462
        <Description("MarginAlerts")> MarginAlerts = 19463
        <Description("TMOIAlerts")> TMOIAlerts = 19464
        <Description("ClientOIAlerts")> ClientOIAlerts = 19465
        <Description("PMLAUPPERSAVE")> PMLAUPPERSAVE = 19466
        <Description("Report4")> Report4 = 19467
        <Description("Report5")> Report5 = 19468
        <Description("Report4Details")> Report4Details1 = 19469
        <Description("Report4Details1")> Report4Details2 = 19470
        <Description("Report6")> Report6 = 19471
        <Description("DynamicReport")> DynamicReport = 19472
        <Description("CombinedReport")> CombinedReport = 19473
        <Description("CombinedReportDetails1")> CombinedReportDetails1 = 19474
        <Description("CombinedReportDetails2")> CombinedReportDetails2 = 19475
        <Description("CombinedReportDetails3")> CombinedReportDetails3 = 19476
        <Description("CombinedReportDetails4")> CombinedReportDetails4 = 19477
        ''' <summary>
        ''' BanScripsTradesdetails is 19478, apart from BanScripsTrades at 410 and
        ''' MCXSXBanScripsTrades at 19079.
        ''' </summary>
        <Description("BanScripsTradesdetails")> BanScripsTradesdetails = 19478
    End Enum

End Module
