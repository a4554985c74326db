Imports System.ComponentModel

Partial Public Module mdlStructures

    ''' <summary>
    ''' Every code the client and server exchange is one member of this enum, held as a UInt16,
    ''' so each value must lie between 0 and 65535. The highest value used is 52510, which
    ''' leaves 65535 − 52510 = 13025 numbers above it. Members are not declared in numeric
    ''' order, and several names share a number. Before taking a number for a new code, search
    ''' the whole list, not just the neighbouring lines. Two members with the same value are one
    ''' and the same enum value: a Select Case runs only the first Case that matches both, and
    ''' ToString on that value returns only one of the names. Many members carry
    ''' Description(""), and one carries no Description at all, so code that shows the caption
    ''' has to handle both an empty string and a missing attribute.
    ''' </summary>
    Public Enum MessageCodes As UInt16
        ''' <summary>
        ''' ScripDetailRequest is 91, next to RemoveScripFromBcast (92) and apart from LogOffRequest (3).
        ''' </summary>
        <Description("")> ScripDetailRequest = 91
        <Description("")> RemoveScripFromBcast = 92
        ''' <summary>
        ''' Request and reply codes mostly sit next to each other, request first. Odd or even
        ''' does not mark the direction: LoginRequest is odd (1), while ClientDetailsReq is even
        ''' (600) with its reply at 601.
        ''' </summary>
        <Description("")> LoginRequest = 1
        <Description("")> LoginResponse = 2
        ''' <summary>
        ''' LogOffRequest is 3, with its reply LogOffResponse at 4.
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
        ''' Codes 20001–20010 are declared after 19388 and before the 50000 run.
        ''' </summary>
        <Description("MaalPhodoCashMTM1")> MaalPhodoCashMTM1 = 20001
        <Description("MaalPhodoCashMTM2")> MaalPhodoCashMTM2 = 20002
        <Description("OnlineRiskMonitor")> OnlineRiskMonitor = 20003
        <Description("PledgeHistory")> PledgeHistory = 20004
        ''' <summary>
        ''' PledgeHistDates is 20005. SaveReconcileQty, which is declared further down, has a
        ''' number of its own (50033).
        ''' </summary>
        <Description("PledgeHistDates")> PledgeHistDates = 20005
        <Description("OnlineRiskMonitorFamily")> OnlineRiskMonitorFamily = 20006
        <Description("CommITMOTM")> CommITMOTM = 20007
        <Description("PhysicalDelivery")> PhysicalDelivery = 20008
        <Description("PhysicalDeliveryDetails")> PhysicalDeliveryDetails = 20009
        <Description("OnlineRiskMonitorDetails")> OnlineRiskMonitorDetails = 20010
        ''' <summary>
        ''' Codes 50001–50035 hold the MCX online monitor, client master, trade reconcile and
        ''' RMS approval codes. Code 50033 is SaveReconcileQty, declared after AlertSettings.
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
        ''' SaveReconcileQty is 50033, the free number after TradeReconcileStatus, and it is
        ''' declared after the 50000 run.
        ''' </summary>
        <Description("SaveReconcileQty")> SaveReconcileQty = 50033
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
        ''' <summary>
        ''' Codes the server, the data layer and the client library use under these names. Names
        ''' that are an existing code under another spelling repeat that code's value; the rest
        ''' take numbers from 51001 up, apart from every code above and from every number a
        ''' dispatcher's Case names. They are grouped by the file where each is first used.
        ''' </summary>
        <Description("Currency Branch Wise  Summary")> CURR_BRWISE_SUMMARY = CurrBrWiseSummary
        <Description("Total Currency TurnOver")> CURR_TURNOVER = CurrTurnOver
        <Description("")> MCXSX_Long_Short_Report = MCXSXLongShortReport
        <Description("Option FNO M2M Report")> RALDAVEL_OPTION_FNO_M2M = RaldavelOptionFNOM2M
        <Description("Option FNO M2M Report")> RALDAVEL_OPTION_FNO_M2M_New = RaldavelOptionFNOM2MNew
        <Description("Option FNO M2M Report New1")> RALDAVEL_OPTION_FNO_M2M_NEW1 = RaldavelOptionFNOM2MNew1
        <Description("RaldavelNBFCReport")> RALDAVEL_NBFC_REPORT = RaldavelNBFCReport
        <Description("")> General_Error = GeneralError
        <Description("Maal Phodo")> MaalFodoRequest = MaalFodoReq
        <Description("BSESXM2MSummary")> BSE_SX_M2M_Summary = BSESXM2MSummary
        <Description("DorlalixDualReq")> DORLALIX_DUAL_REQ = DorlalixDualReq
        <Description("DisplayDataSms")> DISPLAY_DATA_Sms = DisplayDataSms
        <Description("SendSMS")> SEND_SMS = SendSMS
        <Description("Client Exchange Summary")> CLIENT_EXCH_SUMMARY = ClientExchSummary
        <Description("")> GET_CLIENT_BO_SEGMENT = GetClientBOSegment
        <Description("M2M Report II")> ENRICH_M2M_REPORT = EnrichM2MReport
        <Description("Day End M2M Report")> ENRICH_DAY_END_M2M_REPORT = EnrichDayEndM2MReport
        <Description("")> CLIENT_TRADES_REQ = ClientTradesReq
        <Description("")> CLIENTDATA_REQ = ClientDataReq
        <Description("")> CLIENTDATA_RES = ClientDataResp
        <Description("")> CLIENTDBBOD_RES = ClientDBBODRes
        <Description("")> TradeRes = TradeResponse
        <Description("")> LOGIN_REQUEST = LoginRequest
        <Description("")> LOGOUT_REQUEST = LogoutRequest
        <Description("")> PLM_REQUEST = PLMRequest
        <Description("")> LOGIN_RESPONSE = LoginResponse
        <Description("")> PLM_RESPONSE = PLMResponse
        <Description("")> util_AccRej_Asset = Util_AccRejAsset
        <Description("")> All_CommoditySummary = AllCommoditySummary
        <Description("All Commodity Risk Report")> ALLCommodity_Risk_Report = AllCommodityRiskReport
        <Description("DailyAlerts")> ResDailyAlerts = DailyAlertsresp
        <Description("")> REQ_ZONE_REMARKS_VALIDATE = ZoneRemarksValidateRequest
        <Description("")> RES_ZONE_REMARKS_VALIDATE = ZoneRemarksValidateResponse
        <Description("")> REQ_JM_MARGIN_REPORT_I = JMMarginReportI
        <Description("")> GetClientBOSegmentnbfc = GetClientBOSegmentNDFC
        <Description("")> GET_CLIENT_BO_SEGMENT_NBFC = GetClientBOSegmentNDFC
        ' xHawkEyeServer Notifier
        <Description("")> Broadcast_All = 51001
        ' xHawkEyeServer SPAN
        <Description("")> SPANStatus = 51002
        ' xHawkEyeServer SPANNEW
        <Description("")> Span = 51003
        ' xHawkEyeServer clsMaalPhodo
        <Description("")> ClientPendOrdMsg = 51004
        ' xHawkEyeServer clsMastReq
        <Description("")> MASTER_FILE_SIZE_RESPONSE = 51005
        <Description("")> MASTER_FILE_RESPONSE_CASH = 51006
        <Description("")> MASTER_FILE_RESPONSE_FUT = 51007
        <Description("")> MASTER_FILE_DETAILS_RESPONSE_FUT = 51008
        <Description("")> MASTER_DOWNLOAD_COMPLETE_RESPONSE_FUT = 51009
        <Description("")> MASTER_FILE_RESPONSE_CDS = 51010
        <Description("")> MASTER_FILE_DETAILS_RESPONSE_CDS = 51011
        <Description("")> MASTER_DOWNLOAD_COMPLETE_RESPONSE_CDS = 51012
        <Description("")> MASTER_FILE_RESPONSE_CDX_FUT = 51013
        <Description("")> MASTER_FILE_DETAILS_RESPONSE_CDX_FUT = 51014
        <Description("")> MASTER_DOWNLOAD_COMPLETE_RESPONSE_CDX_FUT = 51015
        <Description("")> MASTER_FILE_RESPONSE_MCX_FUT = 51016
        <Description("")> MASTER_FILE_DETAILS_RESPONSE_MCX_FUT = 51017
        <Description("")> MASTER_DOWNLOAD_COMPLETE_RESPONSE_MCX_FUT = 51018
        <Description("")> MASTER_FILE_RESPONSE_NSX = 51019
        <Description("")> MASTER_FILE_RESPONSE_MCX = 51020
        <Description("")> MASTER_FILE_RESPONSE_NCDEX = 51021
        <Description("")> COMMBHAV_MASTER_RESPONSE = 51022
        <Description("")> MASTER_DOWNLOAD_COMPLETE = 51023
        ' xHawkEyeServer clsOrders
        <Description("")> PointerTrade = 51024
        ' xHawkEyeServer clsReadTrdFile
        <Description("")> MSG_TORTAZO_TradeAlert = 51025
        ' xHawkEyeServer clsRequestProcessing
        <Description("")> RequestVersions = 51026
        <Description("")> RequestLogin_New = 51027
        <Description("")> RequestLoginDetailsRcnn = 51028
        <Description("")> RequestLogout = 51029
        <Description("")> RequestPLMData = 51030
        <Description("")> RequestChangePassword = 51031
        <Description("")> RequestZoneRemarks = 51032
        <Description("")> RequestRemarks = 51033
        <Description("")> RequestClientMemData = 51034
        <Description("")> DownloadSymbolData_New = 51035
        <Description("")> NeedSymbolDefCount_New = 51036
        ' xHawkEyeServer clsTrades
        <Description("")> TradeNCREQ = 51037
        ' xHawkEyeServer frmLogoutClient
        <Description("")> SHUTDOWNDATA = 51038
        ' xHawkEyeServer frmTradesImport
        <Description("")> MSG_USER_TRADE_BOOK = 51039
        ' xHawkEyeServer mdlCTCL
        <Description("")> MsgCtclUserIdDisplayRes = 51040
        <Description("")> MsgCTCLTerminalIdDisplayRes = 51041
        <Description("")> MsgCtclSaveRes = 51042
        <Description("")> MsgCtclDataDisplayRes = 51043
        <Description("")> MsgCtclClientData = 51044
        ' xHawkEyeServer mdlClient
        <Description("")> PointerRespLogon = 51045
        <Description("")> ErrorInLogin = 51046
        <Description("")> PointerRespChgPwd = 51047
        <Description("")> PointerResp = 51048
        ' xHawkEyeServer mdlCommon
        <Description("")> SendRiskyClients = 51049
        <Description("")> SendAlert2ClientsDt = 51050
        <Description("")> SendAlert2Clients = 51051
        <Description("")> SendNotification2Clients = 51052
        <Description("")> SendClientReports = 51053
        <Description("")> SendDorlalixdualreport = 51054
        <Description("")> SendDorlalixdualreportthread = 51055
        <Description("")> SendMsg = 51056
        ' xHawkEyeServer mdlRMDashBoardNew
        <Description("")> GetIntradaySnapShot = 51057
        <Description("")> GetScripMovement = 51058
        <Description("")> GetMISTurnoverReq = 51059
        <Description("")> GetSalesMisSegment = 51060
        <Description("")> GetBrokGridData = 51061
        <Description("")> GETSCRIPMOVEMENTREQSEG = 51062
        <Description("")> GETRMBMPERF = 51063
        <Description("")> GETCLIPARTICIPATION = 51064
        <Description("")> GetDealerData = 51065
        <Description("")> GETCOMMENTARY = 51066
        <Description("")> GETWEBLINK = 51067
        <Description("")> GETSCRIPMOVEMENTREQ = 51068
        <Description("")> GETMISBPT = 51069
        <Description("")> GETTURNOVERBPT = 51070
        <Description("")> GETSEGWISEPERF = 51071
        <Description("")> GETRMPERF = 51072
        <Description("")> GetMIS = 51073
        <Description("")> GetTurnover = 51074
        <Description("")> GETBMPERF = 51075
        <Description("")> GETSALESPERSONPERF = 51076
        ' xHawkEyeServer mdlReqPointer
        <Description("")> ServerMsg = 51077
        ' xHawkEyeServer mdlReqRMDashBoard
        <Description("")> MsgCd_RMDashBoard = 51078
        <Description("")> MsgCd_RMDBAssetDetailReq = 51079
        <Description("")> MsgCd_RMCLSummData = 51080
        <Description("")> MsgCd_RMSegWiseTurnover = 51081
        <Description("")> MsgCd_RMSegWiseTurnoverOtherSeg = 51082
        <Description("")> MsgCd_RMSegWiseActiveTraders = 51083
        <Description("")> MsgCd_RMSegWiseTotMargin = 51084
        <Description("")> MsgCd_Error = 51085
        <Description("")> MsgCd_RMTopDebClientReq = 51086
        <Description("")> MsgCd_RMBanScripReq = 51087
        <Description("")> MsgCd_RMDBGauge = 51088
        <Description("")> MsgCd_RMDBM2M = 51089
        ' xHawkEyeServer mdlReq_ACE
        <Description("")> medREQUEST_ACE_CLPOSN_POSN = 51090
        <Description("")> medREQUEST_ACE_CLPOSN_POSN_ALL = 51091
        <Description("")> medREQUEST_ACE_CLWISE_TRADES = 51092
        <Description("")> medREQUEST_ACE_CLWISE_TRADES_ALL = 51093
        <Description("")> medREQUEST_ACE_CLITERMINAL = 51094
        <Description("")> medREQUEST_ACE_TERMINAL_SUMM = 51095
        <Description("")> medREQUEST_ACE_SUMM = 51096
        <Description("")> medREQUEST_ACE_LATESTSPAN = 51097
        <Description("")> medRESPONSE_ACE_CLPOSN_POSN = 51098
        <Description("")> medRESPONSE_ACE_CLPOSN_POSN_ALL = 51099
        <Description("")> medRESPONSE_ACE_CLWISE_TRADES = 51100
        <Description("")> medRESPONSE_ACE_CLWISE_TRADES_All = 51101
        <Description("")> medRESPONSE_ACE_CLITERMINAL = 51102
        <Description("")> medRESPONSE_ACE_TERMINAL_SUMM = 51103
        <Description("")> medRESPONSE_ACE_SUMM = 51104
        <Description("")> medRESPONSE_ACE_LATESTSPAN = 51105
        <Description("")> medRESPONSE_ACE_LATESTSPAN_File = 51106
        ' xHawkEyeServer mdlReq_AllCommodity
        <Description("")> MCXCR_NCDEXDR_Summary = 51107
        <Description("")> Ipsta_CL_Posn_3IN1 = 51108
        <Description("")> Ipsta_CL_Posn_BOD_3IN1 = 51109
        <Description("")> Ipsta_Summary_3IN1 = 51110
        ' xHawkEyeServer mdlReq_Alvomex
        <Description("")> ALVOMEXSENDCOMBM2MREPORTREQUEST = 51111
        <Description("")> ALVOMEXSENDCOMBM2MREPORTNEWREQUEST = 51112
        <Description("")> SENDGROSSMARGINREQUEST = 51113
        <Description("")> ALVOMEXSENDM2MREPORTIIIREQUEST = 51114
        <Description("")> ALVOMEXSENDM2MREPORTIIINEWREQUEST = 51115
        <Description("")> GETCHEQUEREQUEST = 51116
        <Description("")> SAVECHEQUEREQUEST = 51117
        ' xHawkEyeServer mdlReq_CSS
        <Description("")> GET_CSS_ReqClientData = 51118
        <Description("")> CSS_HoldingDATA = 51119
        <Description("")> GET_CLIENTALLDATAREQ = 51120
        <Description("")> GET_CSS_CASH_FNO_POSNBOD = 51121
        <Description("")> GET_NSESX_CLIENT_POSN_BOD = 51122
        <Description("")> GET_MCXSX_CLIENT_POSN_BOD = 51123
        <Description("")> GET_TRADESREQ = 51124
        <Description("")> GET_CSS_CLIENT_POSN_BOD = 51125
        <Description("")> GET_MCX_CLIENT_POSN_BOD = 51126
        <Description("")> GET_CSSCLIENTDETAILS = 51127
        <Description("")> CSS_TRADES_REQ = 51128
        <Description("")> CSS_CLIENTMGN_REQ = 51129
        <Description("")> GET_CSS_NAKEDSELL_DATA = 51130
        <Description("")> GET_CLIENT_REMARK_DETAILS = 51131
        <Description("")> CSS_CLIENTDETAILS = 51132
        <Description("")> CSS_ClientPersonalDetails = 51133
        <Description("")> CSS_CASH_FNO_POSN_CSS = 51134
        <Description("")> CASH_FNO_POSNBOD_RES = 51135
        <Description("")> CSS_LEDGERBALS = 51136
        <Description("")> GET_TRADESRES = 51137
        <Description("")> CSSMsg = 51138
        ' xHawkEyeServer mdlReq_CTCL
        <Description("")> CTCLUserIDLogin = 51139
        <Description("")> CTCLTerminalLogIn = 51140
        <Description("")> GetCTCLRequest = 51141
        <Description("")> GetCTCLData = 51142
        <Description("")> UpdateClient = 51143
        ' xHawkEyeServer mdlReq_ClientData
        <Description("")> ClBuyTrades = 51144
        <Description("")> ClSellTrades = 51145
        <Description("")> ClAllTrades = 51146
        <Description("")> ClBSExposureReq = 51147
        <Description("")> ClBuyTOver = 51148
        <Description("")> ClSellTOver = 51149
        <Description("")> ClFNOTOver = 51150
        <Description("")> ClCashTOver = 51151
        <Description("")> ClTotalTOver = 51152
        <Description("")> ClBuyTopTenSummary = 51153
        <Description("")> ClSellTopTenSummary = 51154
        <Description("")> ClFNOSummary = 51155
        <Description("")> ClTopSummary = 51156
        <Description("")> ClCombinedSummary = 51157
        <Description("")> ClCashFNOCombinedSummaryCustomRequest = 51158
        <Description("")> ClScripWiseSummary = 51159
        <Description("")> CMAllClientFutures = 51160
        <Description("")> CMAllClientCash = 51161
        <Description("")> ClTerminalBuySummary = 51162
        <Description("")> ClTerminalSellSummary = 51163
        <Description("")> ClTerminalTopSummary = 51164
        <Description("")> ClTerminalFNOSummary = 51165
        <Description("")> ClTerminalCombinedSummary = 51166
        <Description("")> ClpProcessCLWiseTerminalBuy = 51167
        <Description("")> ClProcessCLWiseTerminalSell = 51168
        <Description("")> ClProcessCLWiseTerminalFNO = 51169
        <Description("")> GrpBuyTOver = 51170
        <Description("")> GrpSellTOver = 51171
        <Description("")> GrpFNOTOver = 51172
        <Description("")> GrpCashTOver = 51173
        <Description("")> GrpTotalTOver = 51174
        <Description("")> ClClientWiseProfitLoss = 51175
        <Description("")> ClFutureWiseProfitLoss = 51176
        <Description("")> ClcashFnfWiseProfitLoss = 51177
        <Description("")> BrWiseClSummary = 51178
        <Description("")> BrWiseClSummaryDetails = 51179
        <Description("")> BrWiseFnfSummary = 51180
        <Description("")> BrWiseFNFSummaryDetails = 51181
        <Description("")> clientexchsummaryzue = 51182
        <Description("")> clientdetailsbox = 51183
        <Description("")> clientdetailsboxnbfc = 51184
        <Description("")> ClientDeliveryVsIntradayTurnover = 51185
        ' xHawkEyeServer mdlReq_ClientPosition
        <Description("")> MSG_CLIENT_POSITIONDATA_RESP_BOD_CF = 51186
        <Description("")> MSG_CLIENT_POSITIONDATA_RESP_BOD_C = 51187
        <Description("")> MSG_CLIENT_POSITIONDATA_RESP_BOD_F = 51188
        <Description("")> MSG_CLIENT_POSITIONDATA_RESP_BOD_CT = 51189
        <Description("")> MSG_CLIENT_POSITIONDATA_RESP_BOD_ST = 51190
        <Description("")> MSG_CLIENT_POSITIONDATA_RESP_TRANS_CF = 51191
        <Description("")> MSG_CLIENT_POSITIONDATA_RESP_TRANS_C = 51192
        <Description("")> MSG_CLIENT_POSITIONDATA_RESP_TRANS_F = 51193
        <Description("")> MSG_ALL_CLIENT_POSITIONDATA_RRSP_BOD_CF = 51194
        <Description("")> MSG_CLIENT_POSITIONDATA_ALL_BOD_C = 51195
        <Description("")> MSG_ALL_CLIENT_POSITIONDATA_RRSP_BOD_FQ_UNI = 51196
        <Description("")> MSG_ALL_CLIENT_POSITIONDATA_RRSP_TRANS_CF = 51197
        <Description("")> MSG_ALL_CLIENT_POSITIONDATA_RRSP_TRANS_C = 51198
        <Description("")> MSG_ALL_CLIENT_POSITIONDATA_RRSP_TRANS_B = 51199
        <Description("")> MSG_ALL_CLIENT_POSITIONDATA_RRSP_TRANS_N = 51200
        <Description("")> MSG_ALL_CLIENT_POSITIONDATA_RRSP_TRANS_F = 51201
        <Description("")> MSG_ALL_CLIENT_POSITIONDATA_RRSP_BOD_FQ = 51202
        <Description("")> MSG_CLIENT_POSITIONDATA_ALL_BOD_CF = 51203
        <Description("")> MSG_CLIENT_POSITIONDATA_ALL_BOD_F = 51204
        <Description("")> MSG_CLIENT_POSITIONDATA_ALL_BOD_FQ = 51205
        <Description("")> MSG_CLIENT_POSITIONDATA_ALL_BOD_CQ = 51206
        <Description("")> MSG_CLIENT_POSITIONDATA_ALL_TRANS_CF = 51207
        <Description("")> MSG_CLIENT_POSITIONDATA_ALL_TRANS_C = 51208
        <Description("")> MSG_CLIENT_POSITIONDATA_ALL_TRANS_B = 51209
        <Description("")> MSG_CLIENT_POSITIONDATA_ALL_TRANS_N = 51210
        <Description("")> MSG_CLIENT_POSITIONDATA_ALL_TRANS_F = 51211
        <Description("")> PA_ClientPositionResponseCFUni = 51212
        <Description("")> PA_ClientPositionResponseFNOUni = 51213
        <Description("")> PA_AllClientCashCompositeQtyResponse = 51214
        <Description("")> PA_AllClientScripWiseFNOQtyResponse = 51215
        <Description("")> PA_VenClientPosnResponse = 51216
        <Description("")> PA_ClientPositionResponse = 51217
        <Description("")> PA_AllClientPositionResponse = 51218
        <Description("")> PA_ClientPositionResponseCF = 51219
        <Description("")> PA_ClientPositionResponseFNO = 51220
        <Description("")> ArbCashFNOPosnRes = 51221
        <Description("")> ArbAllSegmentPosnRes = 51222
        <Description("")> ArbitReport1 = 51223
        <Description("")> ArbitReport1_SectorWise = 51224
        <Description("")> ArbitReport1Det = 51225
        <Description("")> WsDlPositionArbitrageDetailsRep3 = 51226
        <Description("")> WsDlCurrencyArbitrageDetailsRep3 = 51227
        <Description("")> WsDlGrpPositionArbitrageDetailsRep3 = 51228
        <Description("")> WsDlDateWiseArbitrageDetail = 51229
        <Description("")> EACH_USER_TRADES_RESP = 51230
        <Description("")> CLIENT_TRADES_AVG_DATA = 51231
        <Description("")> DEALER_NETPOSN_RESPONSE = 51232
        <Description("")> DEALER_WISE_TURNOVER_RESPONSE = 51233
        <Description("")> FAMILY_CLIENT_POSITION_REPORT_CF = 51234
        <Description("")> FAMILY_CLIENT_POSITION_REPORT_C = 51235
        <Description("")> FAMILY_CLIENT_POSITION_REPORT_F = 51236
        <Description("")> CLIENT_POS_CF_RESPONSE = 51237
        <Description("")> CLIENT_POS_C_RESPONSE = 51238
        <Description("")> CLIENT_POS_F_RESPONSE = 51239
        <Description("")> CashCollDataReply = 51240
        <Description("")> OptionFOPositionReply = 51241
        <Description("")> OptionFOPostionUpdate = 51242
        <Description("")> CashHoldingDetailReply = 51243
        <Description("")> FNOCollDataReply = 51244
        <Description("")> FNOCollUpdateReply = 51245
        <Description("")> ClientwiseFullPosition = 51246
        <Description("")> CLPosnTMBOD = 51247
        <Description("")> ClientwiseFNOPosition = 51248
        <Description("")> ClientwiseCurrencyPosition = 51249
        <Description("")> ClientwiseCashPosition = 51250
        <Description("")> ClientwiseReportCommodity = 51251
        <Description("")> ClientwiseCommodityPosition = 51252
        <Description("")> CRTIIReports = 51253
        <Description("")> CashToFNOCreditPosn = 51254
        <Description("")> ArbitrageAllSegmentPosition1 = 51255
        <Description("")> ArbitrageReport1Request = 51256
        <Description("")> ArbitReportSectorWiseRequest = 51257
        <Description("")> ArbitReport1DetRequest = 51258
        <Description("")> ArbitReport3DetRequest = 51259
        <Description("")> ArbitrageReport2Request = 51260
        <Description("")> ArbitReport3Request = 51261
        <Description("")> ArbitrageClientCurrencyPositionRequest = 51262
        <Description("")> GrpWiseArbitReport3Request = 51263
        <Description("")> ArbitReport3DetailRequest = 51264
        <Description("")> ArbitrageClientCurrencyPositionDetailRequest = 51265
        <Description("")> GrpWiseArbitReport3DetailRequest = 51266
        <Description("")> ArbitReport4Request = 51267
        <Description("")> ArbitReport5Request = 51268
        <Description("")> ArbitReport6Request = 51269
        <Description("")> AllSegmentClientPosition = 51270
        <Description("")> AllClientsCurAllCrtF = 51271
        <Description("")> AllClientsCurAllCrtC = 51272
        <Description("")> AllClientsCurAllCrtCBSE = 51273
        <Description("")> AllClientsCurAllCrtC2 = 51274
        <Description("")> AllClientsCurAllCrtFno = 51275
        <Description("")> AllClientsCurAllCrtFQ = 51276
        <Description("")> AllClientsCurAllCrtFQAllSeg = 51277
        <Description("")> AllClientsCurAllCrtC2Fq = 51278
        <Description("")> AllClientsCurCrtF = 51279
        <Description("")> AllClientsCurCrtFAllSeg = 51280
        <Description("")> AllClientsCurCrtC = 51281
        <Description("")> AllClientsCurCrtCAllSeg = 51282
        <Description("")> AllClientsCurCrtB = 51283
        <Description("")> AllClientsCurCrtBAllSeg = 51284
        <Description("")> AllClientsCurCrtN = 51285
        <Description("")> AllClientsCurCrtNAllSeg = 51286
        <Description("")> AllClientsCurCrtFno = 51287
        <Description("")> AllClientsCurCrtFnoAllSeg = 51288
        <Description("")> AllClientScripWiseQuantityRequest = 51289
        <Description("")> AllClientScripWiseQtyReqUni = 51290
        <Description("")> ScripWiseFNOQuantityRequest = 51291
        <Description("")> AllClientScripWiseQtyReqUniFNO = 51292
        <Description("")> VendorWiseClientPosn = 51293
        <Description("")> DealerNetPosRequest = 51294
        <Description("")> DealerwisePositionRequest = 51295
        <Description("")> CFClientIntraDayPosition = 51296
        <Description("")> FOClientIntraDayPosition = 51297
        <Description("")> CFClientDealerPositionRequest = 51298
        <Description("")> CFTermWiseDealerSummary = 51299
        <Description("")> FOTermWiseDealerSummary = 51300
        <Description("")> CFTermWiseDealerSummaryAll = 51301
        <Description("")> FamilyClientPositionFullCF = 51302
        <Description("")> FamilyClientPositionFullC = 51303
        <Description("")> FamilyClientPositionFullF = 51304
        <Description("")> FamilyClientPositionCF = 51305
        <Description("")> FamilyClientPositionC = 51306
        <Description("")> FamilyClientPositionF = 51307
        <Description("")> ClientPremiumLimitsPosition = 51308
        <Description("")> CashCollateralPosition = 51309
        <Description("")> FNOCollateralPosition = 51310
        ' xHawkEyeServer mdlReq_ClientPositions
        <Description("")> ArbitrageRepI = 51311
        <Description("")> ArbitrageR2 = 51312
        <Description("")> ArbitrageR3 = 51313
        <Description("")> ArbitrageR4 = 51314
        <Description("")> ArbitrageR5 = 51315
        ' xHawkEyeServer mdlReq_Currency
        <Description("")> FO_DUMMY_BSE_CURR_CLIENT_POSN_RES_WITH_BOD = 51316
        <Description("")> CU_ALL_CLIENT_POSN_BOD = 51317
        <Description("")> CU_ALL_CLIENT_POSN_BOD_SXBSE = 51318
        <Description("")> FAM_CURR_CLIENT_POSN_RES_WITH_BOD = 51319
        <Description("")> CU_CUST_TRADE_BOD = 51320
        <Description("")> CU_CUST_TRADE_BOD_SXBSE = 51321
        <Description("")> BSESXCLTRADE = 51322
        <Description("")> CUCLWISETERMINALS = 51323
        <Description("")> BSESXTERMINALSUMMARY = 51324
        <Description("")> CUCLWISETERMINAL = 51325
        <Description("")> CU_Currency_Summary = 51326
        <Description("")> CU_Currency_M2M_Summary = 51327
        <Description("")> CurrencyM2MSummary = 51328
        <Description("")> MCXCurrM2Msummary = 51329
        <Description("")> CurrencyM2MDataNew = 51330
        <Description("")> CommCurrOpenPos = 51331
        <Description("")> MSG_CODE_CURR_MKT_WIDE_POSN_LIMIT_RESPONSE = 51332
        <Description("")> MSG_CODE_CLIENT_WISE_CURR_MKT_WIDE_POSN_LIMIT_RESPONSE = 51333
        <Description("")> MSG_CODE_CURRENCY_LATEST_SPAN_RESPONSE = 51334
        <Description("")> MSG_CODE_NSE_CURRENCY_LATEST_SPAN_RESPONSE = 51335
        <Description("")> CurrBSELatestSpan = 51336
        <Description("")> CurrMCXLatestSpan = 51337
        <Description("")> FillNSECurrLatestSpan = 51338
        <Description("")> FillBSECurrLatestSpan = 51339
        <Description("")> FillMCXCurrLatestSpan = 51340
        <Description("")> CurrClientPositionWithBOD = 51341
        <Description("")> NSECurrCLPOSNCmbdCTBODDATA = 51342
        <Description("")> MCXCurrCLPOSNCmbdCTBODDATA = 51343
        <Description("")> NSECurrSXRCM = 51344
        <Description("")> MCXCurrSXRCM = 51345
        <Description("")> CURRENCYCLM2MBODDATA = 51346
        <Description("")> CURRENCYCLNSEM2MBODDATA = 51347
        <Description("")> BSE_CLIENT_SUMMARY_INFO_RESPONSE2 = 51348
        <Description("")> CURR_DEALER_DETAILS = 51349
        <Description("")> MCRequestCUClientPositionWithBOD = 51350
        <Description("")> MCRequestCUClientPositionWithBOD_NEW = 51351
        <Description("")> MCRequestBSESXClientPositionWithBOD_NEW = 51352
        <Description("")> MCRequestCUAllClientPositionWithBOD = 51353
        <Description("")> MCRequestBSESXClientPositionWithBOD = 51354
        <Description("")> MCRequestCUTrades = 51355
        <Description("")> MCRequestBSESXTrades = 51356
        <Description("")> MCRequestBSESXAllTrades = 51357
        <Description("")> MCRequestBSESXTerminalWiseSummary = 51358
        <Description("")> MCRequestCUCustsAllTrades = 51359
        <Description("")> MCRequestCUTerminalWiseSummay = 51360
        <Description("")> MCRequestCUCurClWiseTerminal = 51361
        <Description("")> MCRequestCUNSESummaryReport = 51362
        <Description("")> MCRequestCURREXM2MSummmary = 51363
        <Description("")> MCReqBSESXM2MSummmary = 51364
        <Description("")> MCRequestCUMCXCURRM2MSummmary = 51365
        <Description("")> MCRequestCurrM2MReport = 51366
        <Description("")> MCRequestCurrArbitReportI = 51367
        <Description("")> MCRequestCurrArbitReportIDet = 51368
        <Description("")> MCRequestFamCUClientPositionWithBOD = 51369
        <Description("")> MCRequestCurrencyLatestSPAN = 51370
        <Description("")> MCRequestCONCurrencyMarginReport = 51371
        <Description("")> MCRequestCurrCombinedPosition = 51372
        <Description("")> MCRequestNSECurrencyLatestSPAN = 51373
        <Description("")> MCRequestBSECurrencyLatestSPAN = 51374
        <Description("")> MCRequestMCXCurrencyLatestSPAN = 51375
        <Description("")> MCRequestCurrencyShort = 51376
        <Description("")> MCRequestCurMarketWidePosnLimit = 51377
        <Description("")> MCRequestCurClWiseMarketWidePosnLimit = 51378
        <Description("")> MCRequestNSESXRCM = 51379
        <Description("")> MCRequestMCXSXRCM = 51380
        <Description("")> MCRequestCurrencyTurnoverMismatchReport = 51381
        <Description("")> MCRequestCurrM2MReportNew = 51382
        <Description("")> MCRequestCUMCXM2MSummmaryDetails = 51383
        <Description("")> MCRequestCUNSEM2MSummmaryDetails = 51384
        <Description("")> MCRequestBSESXM2MSummmaryDetails = 51385
        <Description("")> MCRequestCurrencyBrWiseSum = 51386
        <Description("")> MCRequestCurrencyBrWiseSumDetails = 51387
        <Description("")> MCRequestCurrencyTurnOver = 51388
        ' xHawkEyeServer mdlReq_DALNELIX
        <Description("")> MSG_DALNELIX_RISK_MONITORING = 51389
        <Description("")> MSG_DALNELIX_RISK_MONITORING_COMPARISON = 51390
        <Description("")> MSG_DALNELIX_RISK_MONITORING_COMMODITY = 51391
        <Description("")> MSG_DALNELIX_RISK_MONITORING_SUMMARY = 51392
        <Description("")> RES_SURVEILLANCE_DATA_REQUEST = 51393
        <Description("")> RES_AGRI_NON_AGRI_RISK_REPORT_DATA_REQUEST = 51394
        <Description("")> RES_USER_SURVEILLANCE_DATA_REQUEST = 51395
        ' xHawkEyeServer mdlReq_DGCX
        <Description("")> GC_ClientPosn_BOD_Posn_New_Req = 51396
        <Description("")> GC_ClientPosn_BOD_All_Posn_req = 51397
        <Description("")> GC_All_Exch_req = 51398
        ' xHawkEyeServer mdlReq_DashBoard
        <Description("")> msgReqDashBCEO = 51399
        <Description("")> msgResDashBCEOTurnover = 51400
        <Description("")> msgResDashBCEOTurnoverOthSeg = 51401
        <Description("")> msgResDashBCEOActiveTraders = 51402
        <Description("")> msgResDashBCEOCTGNTrades = 51403
        <Description("")> msgResDashBCEOScripTB = 51404
        <Description("")> msgResDashBCEOScripTD = 51405
        <Description("")> msgResDashBCEOScrip = 51406
        <Description("")> msgResDashBCEOTopMgnScripWise = 51407
        <Description("")> msgResDashBExpMktPositionOthSeg = 51408
        <Description("")> msgResDashBPositionLotFS = 51409
        <Description("")> msgResDashBEPositionLotOpenCoverLot = 51410
        <Description("")> msgResDashBPositionOCS = 51411
        <Description("")> msgResDashPositionLotOpenPartialLot = 51412
        <Description("")> msgResDashPositionLotOpenPartialShort = 51413
        <Description("")> msgResDashBExpMktPositionNL = 51414
        <Description("")> msgResDashBExpMktPositionNS = 51415
        <Description("")> msgResDashPositionLot = 51416
        <Description("")> msgResDashBCEOClientNCL = 51417
        <Description("")> msgResDashBCEOClientBCL = 51418
        <Description("")> msgResDashBCEOClientNFL = 51419
        <Description("")> msgResDashBCEOClient = 51420
        <Description("")> msgResDashBCEOCommClientNCL = 51421
        <Description("")> msgResDashBCEOCommClientBCL = 51422
        <Description("")> msgResDashBCEOCommClientNFL = 51423
        <Description("")> msgResDashBCEOCommClient = 51424
        <Description("")> msgResDashBCEOClientMarginUsedCU = 51425
        <Description("")> msgResDashBCEOClientMarginUsed = 51426
        <Description("")> msgResDashBExpM2MBrWise = 51427
        <Description("")> msgResDashBExpM2MBrWiseComm = 51428
        <Description("")> msgResDashBClientsWisePositionLotFS = 51429
        <Description("")> msgResDashBClientsWisePositionLotOpenCoverLot = 51430
        <Description("")> msgResDashBClientPositionOCS = 51431
        <Description("")> msgResDashClientsWisePositionOpenPartialLot = 51432
        <Description("")> msgResDashClientsWisePositionOpenPartialShort = 51433
        <Description("")> msgResDashBClientWisePositionNL = 51434
        <Description("")> msgResDashBClientWisePositionNS = 51435
        <Description("")> msgResDashBPositionLotClientsWise = 51436
        <Description("")> msgResDashBBaseCapital = 51437
        <Description("")> msgResDashBLSRatio = 51438
        <Description("")> msgStockDet = 51439
        <Description("")> msgClientDet = 51440
        <Description("")> msgResCashPosn = 51441
        <Description("")> msgResFNOPosn = 51442
        <Description("")> msgIntraDetRes = 51443
        <Description("")> msgResDashBNCLient = 51444
        <Description("")> msgResDashBCORankingClientWise = 51445
        <Description("")> msgResDashClientTrades = 51446
        <Description("")> msgResDashClientMgn = 51447
        <Description("")> msgResDashBRMMsg = 51448
        ' xHawkEyeServer mdlReq_DashBoardNew
        <Description("")> DASHBOARD_CEO_LOAD_DATA = 51449
        <Description("")> INTRA_DASHBOARD_LOAD_DATA_GRID = 51450
        <Description("")> COMM_TradeBook_TRADES_REQ = 51451
        <Description("")> COMM_OpenPosion_TRADES_REQ = 51452
        <Description("")> INTRA_DASHBOARD_CLIENT_REQ = 51453
        <Description("")> INTRA_DASHBOARD_REALTIME_COMM_REQ = 51454
        <Description("")> INTRA_DASHBOARD_REALTIME_REQ = 51455
        <Description("")> CLIENT_MGN_REQ = 51456
        <Description("")> CLIENT_SUMMARY_REQ = 51457
        <Description("")> CLIENT_DETAILS_REQ_FOR_DB = 51458
        <Description("")> CLIENTDBBOD_REQ = 51459
        <Description("")> REFRESH_CEO_BOARD = 51460
        <Description("")> SCRIP_DASHBOARD_REQ = 51461
        <Description("")> SCRIP_DASHBOARD_DETAILS_REQ = 51462
        <Description("")> REFRESH_CEO_BOARD_ILX = 51463
        <Description("")> INTRA_ACTIVETRADER_COUNT = 51464
        <Description("")> SEG_WISE_TOTAL_MGN = 51465
        <Description("")> INFORMATION = 51466
        <Description("")> SCRIP_WISE_Turnover = 51467
        <Description("")> SCRIP_WISE_Turnover_TD = 51468
        <Description("")> REFRESH_CEO_BOARD_SCRIP = 51469
        <Description("")> SCRIP_WISE_BOTTOM_CHART = 51470
        <Description("")> SCRIP_WISE_TOTAL_POSITION = 51471
        <Description("")> SCRIP_GRAPH_TOTAL_FS = 51472
        <Description("")> SCRIP_GRAPH_TOTAL_OCL = 51473
        <Description("")> SCRIP_GRAPH_TOTAL_OCS = 51474
        <Description("")> SCRIP_GRAPH_TOTAL_OPL = 51475
        <Description("")> SCRIP_GRAPH_TOTAL_OPS = 51476
        <Description("")> SCRIP_GRAPH_TOTAL_NL = 51477
        <Description("")> SCRIP_GRAPH_TOTAL_NS = 51478
        <Description("")> SCRIP_GRAPH_FILL_LONG = 51479
        <Description("")> INTRA_TopTenMGN_CU = 51480
        <Description("")> INTRA_TopTenMGN = 51481
        <Description("")> INTRA_TopTenM2M = 51482
        <Description("")> INTRA_M2M_BRANCHWISE = 51483
        <Description("")> INTRA_M2M_MKTMAKER = 51484
        <Description("")> BASE_CAP_REQ = 51485
        <Description("")> LONGSHORTRATIO = 51486
        <Description("")> INTRA_PROP_CLIENT_REQ = 51487
        <Description("")> INTRA_STOCKS_REQUEST = 51488
        <Description("")> INTRA_CLIENT_DETAILS_REQ = 51489
        <Description("")> DBClientLedger = 51490
        <Description("")> DBClient = 51491
        <Description("")> INTRA_DASHBOARD_SUMMARY_REQ = 51492
        <Description("")> CLIENT_TradeBook_TRADES_REQ = 51493
        <Description("")> CLIENT_MGN_DATA = 51494
        <Description("")> RM_SHOW_MESSAGE = 51495
        ' xHawkEyeServer mdlReq_Dorlalix
        <Description("")> DORLALIX_SUMM_REQNEW = 51496
        <Description("")> DORLALIX_SUMM_REQ = 51497
        <Description("")> DORLALIX_FNOM2M_REQ = 51498
        <Description("")> DORLALIX_FNOM2MNEW_REQ = 51499
        <Description("")> DORLALIX_COMBINED_REP_REQ = 51500
        <Description("")> DORLALIX_COMBINED_REP_II_REQ = 51501
        <Description("")> NAKED_SHORTSELL_REQ = 51502
        <Description("")> VEN_NAKED_SHORTSELL_SMS_REQ = 51503
        <Description("")> COMMODITY_COMBIND_M2M_REQ = 51504
        <Description("")> KYN_FNOM2M_REQ = 51505
        <Description("")> KYN_FNOM2MNEW_REQ = 51506
        <Description("")> EVNOBEX_FINANCIAL_OBLIGATION_REQ = 51507
        <Description("")> EVNOBEX_BILL_DETAILS_REQ = 51508
        <Description("")> EVNOBEX_SECURITY_OBLIGATION_REQ = 51509
        <Description("")> EVNOBEX_NBFC_RISK_REPORT_REQ = 51510
        <Description("")> EVNOBEX_ALLSEG_BRANCHTO_REQ = 51511
        <Description("")> EVNOBEX_GALVETRO_REPORT_REQ = 51512
        <Description("")> EVNOBEX_GALVETRO_DEALERWISE_REPORT_REQ = 51513
        <Description("")> EVNOBEX_NAKED_SHORTSELL_REQ = 51514
        <Description("")> DORLALIX_DUE_REPORT_UPDATE = 51515
        <Description("")> DORLALIX_INST_REQ = 51516
        <Description("")> DORLALIX_SPD_COMBINED_REP_II_REQ_NEW = 51517
        <Description("")> DORLALIX_DUAL_PUBLISH_RESP = 51518
        <Description("")> SPL_ERROR = 51519
        ' xHawkEyeServer mdlReq_EVNOBEX
        <Description("")> REQ_EVNOBEX_NSEFNO = 51520
        <Description("")> REQ_EVNOBEX_NSECASH = 51521
        <Description("")> REQ_EVNOBEX_CURRENCY = 51522
        <Description("")> REQ_EVNOBEX_NSECOMBINED = 51523
        <Description("")> REQ_EVNOBEX_MCX = 51524
        <Description("")> REQ_VEN_MARGIN_SHORTFALL = 51525
        <Description("")> REQ_EVNOBEX_MAPPED_CLIENTS = 51526
        <Description("")> REQ_MARGIN_SHORTFALL_NEW = 51527
        <Description("")> REQ_EVNOBEX_NCDEX = 51528
        <Description("")> REQ_EVNOBEX_POSDET = 51529
        <Description("")> REQ_EVNOBEX_SETTLEMENT = 51530
        <Description("")> REQ_EVNOBEX_RMS_REPORT = 51531
        <Description("")> REQ_EVNOBEX_DEALER = 51532
        <Description("")> REQ_EVNOBEX_SALESPERSON = 51533
        ' xHawkEyeServer mdlReq_Enrich
        <Description("")> ENRICH_M2M_REPORT_MSCVCMD = 51534
        <Description("")> ENRICH_DAY_END_M2M_REPORT_MSCVCMD = 51535
        ' xHawkEyeServer mdlReq_EvdeRia
        <Description("")> REQ_JM_SCRIP_EQT = 51536
        <Description("")> REQ_JM_SCRIP_EQT_NEW = 51537
        <Description("")> REQ_JM_CASH_REPORT = 51538
        <Description("")> REQ_JM_CASH_REPORT_NEW = 51539
        <Description("")> REQ_ALL_SEG_SMRY = 51540
        <Description("")> GET_Sms_Email_Data = 51541
        <Description("")> STOP_START_SMS = 51542
        <Description("")> GET_JOBSTATUS = 51543
        ' xHawkEyeServer mdlReq_EvlaLia
        <Description("")> ElmeVexMarginDataReq = 51544
        <Description("")> VelveFenPhodoBrClDetRequest = 51545
        <Description("")> VelveFenPhodoBrClT30DetRequest = 51546
        <Description("")> VelveFenPhodoBrClT7DetRequest = 51547
        <Description("")> MaalPhodoClientList = 51548
        <Description("")> stReqElmeVexCashFNOMgnCover = 51549
        <Description("")> stReqElmeVexDebitDetails = 51550
        <Description("")> stReqElmeVexDebitDetailsDt = 51551
        <Description("")> stComRmsSnapShotReq = 51552
        ' xHawkEyeServer mdlReq_Galroria
        <Description("")> SHILPASUMMARYREP = 51553
        ' xHawkEyeServer mdlReq_Galvetro
        <Description("")> OMS_GET_CLIENTTO = 51554
        ' xHawkEyeServer mdlReq_Globe
        <Description("")> RequestGlobeM2MReportData = 51555
        <Description("")> REQ_GLOBE_COMBINEDSUMM_DATA = 51556
        <Description("")> REQ_GLOBE_COMBINEDSUMM_DATA_NEW = 51557
        <Description("")> Req_Globe_EXCH_DEBT_CHECK_DATA_NEW = 51558
        <Description("")> Req_Globe_EXCH_DEBT_CHECK_DATA = 51559
        <Description("")> REQ_GLOBE_CL_WISE_OBL_DETAILS = 51560
        <Description("")> REQ_GLOBE_CL_WISE_OBL_DETAILS_NEW = 51561
        <Description("")> REQ_GLOBE_CL_LEDGER_SUMMARY = 51562
        <Description("")> REQ_GLOBE_CL_LEDGER_SUMMARY_NEW = 51563
        <Description("")> REQ_GLOBE_STOCK_PAYOUT_REPORT = 51564
        <Description("")> REQ_GLOBE_CURRENCY_M2M_SUMMARY = 51565
        <Description("")> REQ_GLOBE_CURRENCY_M2M_SUMMARY_NEW = 51566
        <Description("")> Req_GlobeExchangeWiseMarginReport = 51567
        <Description("")> Req_SmsReport = 51568
        <Description("")> Req_GLOBE_ClWiseScripWisePortfolio = 51569
        <Description("")> REQ_TMREPORT_DATA = 51570
        <Description("")> Req_ClWiseScripWisePortfolio = 51571
        <Description("")> Req_GlobeM2MReportData_New = 51572
        <Description("")> Req_TMTurnOver_Bse = 51573
        <Description("")> Req_TMTurnOver_NSE = 51574
        <Description("")> Req_TMTurnOver_NSEFO = 51575
        <Description("")> REQ_TMTURNOVER_COMM = 51576
        <Description("")> REQ_TMTURNOVER_COMMFO = 51577
        <Description("")> REQ_TMTURNOVER_CURRN = 51578
        <Description("")> REQ_TMTURNOVER_CURRM = 51579
        <Description("")> REQ_TMCOMMTURNOVER_MCDX = 51580
        <Description("")> REQ_TMCOMMTURNOVER_NSECOMM = 51581
        <Description("")> REQ_STRESSPOINTREPORT = 51582
        <Description("")> Req_userIdWiseTo = 51583
        <Description("")> Req_MaxMgnUtiData = 51584
        ' xHawkEyeServer mdlReq_ICEX
        <Description("")> ReqICEXClPosnwithBOD = 51585
        <Description("")> ReqICEXClAllPosnwithBOD = 51586
        <Description("")> ReqICEXClWiseTrades = 51587
        <Description("")> ReqICEXAllClWiseTrades = 51588
        <Description("")> ReqICEXClientWiseTerminal = 51589
        <Description("")> ReqICEXTeminalSummary = 51590
        <Description("")> ReqICEXSummary = 51591
        <Description("")> ReqICEXLatestSPAN = 51592
        <Description("")> ResICEXClPosnwithBOD = 51593
        <Description("")> ResICEXAllClPosnwithBOD = 51594
        <Description("")> ResICEXClWiseTrades = 51595
        <Description("")> ResICEXAllClWiseTrades = 51596
        <Description("")> ResICEXClientWiseTerminal = 51597
        <Description("")> ResICEXTeminalSummary = 51598
        <Description("")> ResICEXSummary = 51599
        <Description("")> ResICEXLatestSPAN = 51600
        <Description("")> ResICEXSPANFileDetails = 51601
        ' xHawkEyeServer mdlReq_Lanvira
        <Description("")> INT_ReqLanviraFNO = 51602
        <Description("")> INT_ReqLanviraM2M = 51603
        <Description("")> INT_ReqLanviraBODMargin = 51604
        <Description("")> INT_ReqLanviraCashFNO = 51605
        <Description("")> INT_ReqLanviraConsolidate = 51606
        <Description("")> INT_ReqLanviraShortage = 51607
        ' xHawkEyeServer mdlReq_MCXNCDEX
        <Description("")> GetMINEZOCommodityMarginRepRes = 51608
        <Description("")> GetCONCommodityMarginSummaryRepRes = 51609
        <Description("")> GetClientBOSegmentPositionResponse = 51610
        <Description("")> GetClientBODetailsResponse = 51611
        <Description("")> GetCommArbitrageRep3Result = 51612
        <Description("")> GetCommArbitrageRep3Detail = 51613
        <Description("")> GetCommArbitrageReportI_Response = 51614
        <Description("")> GetCommArbitrageReportI_Detail_Response = 51615
        <Description("")> GetCommBrWiseSummary_Response = 51616
        <Description("")> GetCommBrWiseSummaryDetail_Response = 51617
        <Description("")> COMMClientPosn_Response = 51618
        <Description("")> MNXClientPosn_Response = 51619
        <Description("")> CommCTClientPosn_Response = 51620
        <Description("")> CommSTClientPosn_Response = 51621
        <Description("")> AllCClientPosn_Response = 51622
        <Description("")> MCX_NSE_BSECOMMSUMM_DATA = 51623
        <Description("")> MCX_COMMODITY_M2M_DATA = 51624
        <Description("")> MCX_COMMODITY_M2M_NEW_DATA = 51625
        <Description("")> MCX_NCDEX_DELIVERY_INTENTION_LIST = 51626
        <Description("")> COMMODITY_NCDEX_RCM_TRADES = 51627
        <Description("")> COMMODITY_NSE_RCM_TRADES = 51628
        <Description("")> MCX_NCDEX_NAKED_SHORT_RESP = 51629
        <Description("")> Req_MCX_NCDEX_MGN_SHORTFALL = 51630
        <Description("")> Req_MCXNCDEX_CLNPOSNLIMIT = 51631
        <Description("")> Req_MCXNCDEX_CONTRACTPOSNLIMIT = 51632
        <Description("")> CMX_ITM_OTM_RESPONSE = 51633
        <Description("")> NCDEX_BOD_POSN_RESPONSE = 51634
        <Description("")> NCDEX_BOD_POSN_RESPONSE_NEW = 51635
        <Description("")> NCDEX_ALL_POSN_BOD_RESPONSE = 51636
        <Description("")> NCDEXLATESTSPAN_DT = 51637
        <Description("")> SpecificNCDEX_FileIndex_Reviude = 51638
        <Description("")> NCDEX_FileIndex_Reviude = 51639
        <Description("")> NCDEX_FileIndex_Reviude_Specific = 51640
        <Description("")> MarginShortFallData = 51641
        <Description("")> NSEFOPercentage = 51642
        <Description("")> CommM2MSummary = 51643
        <Description("")> M2M_SUMMARY_DGCX_RES = 51644
        <Description("")> M2M_SUMMARY_NCDEX_RES = 51645
        <Description("")> RES_MCX_RCMTRADES = 51646
        <Description("")> RES_NCDEX_RCMTRADES = 51647
        <Description("")> RES_MTMCOMM_REPORT_MCX = 51648
        <Description("")> FO_Positions_IrisAll_Response = 51649
        <Description("")> Commodity_TM_Report_Response_New = 51650
        <Description("")> MCX_DEAL_MONEY_REPORT = 51651
        <Description("")> MCX_DATA_REPORT1 = 51652
        <Description("")> MCX_DATA_REPORT2 = 51653
        <Description("")> MCX_DATA_REPORT5 = 51654
        <Description("")> ReportType_Sp6_MCX_NCDEX = 51655
        <Description("")> ReportType_Quavetixreport = 51656
        <Description("")> ReportType_scripwiseclientposition = 51657
        <Description("")> MCX_CLIENTPOSNBOD_RES_OFFLINE = 51658
        <Description("")> Get_All_Segments_Combined = 51659
        <Description("")> NCDEX_CLIENTPOSNBOD_RES = 51660
        <Description("")> MCXCUR_CLIENT_CLPOSNBOD_RES = 51661
        <Description("")> MCX_CLIENT_CLPOSNBOD_RES = 51662
        <Description("")> Recieved_Customer_Trade_Position_MCX = 51663
        <Description("")> Recieved_Customer_Trade_Position_NCDEX = 51664
        <Description("")> Recieved_Customer_Trade_Position_MCXCUR = 51665
        <Description("")> Recieved_Commodity_Client_Intraday_Combined_Position = 51666
        <Description("")> MCXSummary611 = 51667
        <Description("")> NCDEXSummary618 = 51668
        <Description("")> MXUSummary627 = 51669
        <Description("")> DGCXSummary19231 = 51670
        <Description("")> MCXLatestSPAN657 = 51671
        <Description("")> MCXSPANFileDisplay659 = 51672
        <Description("")> Res_UCXSPANDownload_List = 51673
        <Description("")> _REC_GET_Client_MCX_NCDEX_CRBL_MARGIN_SHORTFALL = 51674
        <Description("")> _REC_Get_Client_Combined_Commodity_Buy_Qty_Data = 51675
        <Description("")> MCX_COMBINED_SCRIP_POS = 51676
        <Description("")> MCX_COMBINED_COMMODITY_POS = 51677
        <Description("")> MCX_COMBINED_CURRENCY_POS = 51678
        <Description("")> ELMEVEX_COMMODITY_COMBINED_SUMMARY = 51679
        <Description("")> MNX_COMBINED_SUMMARY = 51680
        <Description("")> SERVERSENDS_NBANGOPTIONSUMMARY = 51681
        <Description("")> SERVERSENDS_COMBINCOMMODITY_SUMM = 51682
        <Description("")> SERVERSENDS_MINICOMMODITY_SUMM = 51683
        <Description("")> SERVERSENDS_KNAMCXSUMMARY = 51684
        <Description("")> REQ_CMDTY_CLIENTBO_MCX_EXCEL = 51685
        <Description("")> REQ_DEALERWISECLCOMBINED = 51686
        <Description("")> REQ_CMDTY_CLIENTBO_MCX_EXCEL_NEW = 51687
        <Description("")> REQ_CMDTY_CLIENTBO_MCXBR_EXCEL_NEW = 51688
        <Description("")> REQ_FAMILY_CMDTY_CLIENTBO_MCX_EXCEL = 51689
        <Description("")> REQ_CMDTY_ALLCLIENTSBO_MCX_EXCEL = 51690
        <Description("")> REQ_MCX_CLIENT_TRADES = 51691
        <Description("")> REQ_MCX_ALLCLIENTS_TRADES = 51692
        <Description("")> REQ_MCX_CLIENT_TERMINAL_WISE = 51693
        <Description("")> REQ_MCX_TERMINAL_WISE_SUMMARY = 51694
        <Description("")> REQ_MCX_SUMMARY = 51695
        <Description("")> REQ_DGCX_SUMMARY = 51696
        <Description("")> REQ_MCX_LATESTSPAN = 51697
        <Description("")> REQ_MCX_MARGIN_SHORTFALL = 51698
        <Description("")> REQ_NCDEX_CLIENTBO = 51699
        <Description("")> REQ_NCDEX_CLIENTBO_NEW = 51700
        <Description("")> REQ_NCDEX_CLIENTBO_ALLCLIENTS = 51701
        <Description("")> REQ_NCDEX_CLIENT_TRADES = 51702
        <Description("")> REQ_NCDEX_ALLCLIENTS_TRADES = 51703
        <Description("")> REQ_NCDEX_TERMINAL_WISE_SUMMARY = 51704
        <Description("")> REQ_NCDEX_CLIENT_TERMINAL_WISE = 51705
        <Description("")> REQ_NCDEX_SUMMARY = 51706
        <Description("")> REQ_NCDEX_SPAN_HOLIDAY = 51707
        <Description("")> REQ_NCDEX_SPAN_HOLIDAY_FIVE = 51708
        <Description("")> REQ_NCDEX_SPAN_HOLIDAY_FOUR = 51709
        <Description("")> REQ_NCDEX_SPAN_HOLIDAY_THREE = 51710
        <Description("")> REQ_NCDEX_MARGIN_SHORTFALL = 51711
        <Description("")> REQ_COMM_CL_INTRADAY_COMBINED = 51712
        <Description("")> REQ_COMM_ARBREP3 = 51713
        <Description("")> REQ_COMM_ARBREP3_DETAIL = 51714
        <Description("")> REQ_COMM_ARBITREPI = 51715
        <Description("")> REQ_COMM_ARBITREPI_DETAIL = 51716
        <Description("")> REQ_COMM_BRWISE_SUMMARY = 51717
        <Description("")> REQ_COMM_BRWISE_SUMMARY_DETAIL = 51718
        <Description("")> REQ_CMDTY_CLIENTBO_MCXU_NONMCXREPORT = 51719
        <Description("")> REQ_CMDTY_CLIENTBO_MCXU_NONMCXREPORT_NEW = 51720
        <Description("")> REQ_CMDTY_ALLCLIENTSBO_MCXU_NONMCXREPORT = 51721
        <Description("")> REQ_NMCX_MCX_ALLCLIENTS_TRADES = 51722
        <Description("")> REQ_NMCX_MCX_CLIENT_TRADES = 51723
        <Description("")> REQ_NMCX_MCX_TERMINAL_WISE_SUMMARY = 51724
        <Description("")> REQ_NMCX_CLIENT_TERMINAL_WISE = 51725
        <Description("")> REQ_NMCX_MCX_SUMMARY = 51726
        <Description("")> REQ_MCXBR_CLIENTPOS_AND_BO_DETAIL = 51727
        <Description("")> REQ_COMMODITY_SCRIP_WISE = 51728
        <Description("")> REQ_COMMODITY_SCRIP_WISE_CLIENT = 51729
        <Description("")> REQ_CURRENCY_SCRIP_WISE = 51730
        <Description("")> REQ_CURRENCY_SCRIP_WISE_CLIENT = 51731
        <Description("")> REQ_ELMEVEX_COMM_SUMMARY = 51732
        <Description("")> REQ_ELMEVEX_COMM_SUMMARY_II = 51733
        <Description("")> REQ_MINEZO_MCX_SUMMARY = 51734
        <Description("")> REQ_MINEZO_MARGIN_REPORT = 51735
        <Description("")> REQ_ELMEVEX_MNX_SUMMARY = 51736
        <Description("")> REQ_MNX_CLIENT_SUMMARY = 51737
        <Description("")> REQ_NSE_BSE_SUMMARY = 51738
        <Description("")> REQ_NSE_BSE_SUMMARY_DETAILS = 51739
        <Description("")> REQ_COMBINED_CL_POSITION = 51740
        <Description("")> REQ_GLOBE_COMMODITY_M2M = 51741
        <Description("")> REQ_NCDEX_DELIVERY_INTENTION_LIST = 51742
        <Description("")> REQ_POSITION_LIMIT_CLIENT_WISE = 51743
        <Description("")> REQ_POSITION_LIMIT_CONTRACT_WISE = 51744
        <Description("")> REQ_CURRENCY_POSITION_LIMIT_CONTRACT_WISE = 51745
        <Description("")> REQ_COMMODITY_TM_MEMBER_WISE_POSN_LIMIT = 51746
        <Description("")> REQ_CURRENCY_TM_MEMBER_WISE_POSN_LIMIT = 51747
        <Description("")> REQ_CON_COMMODITY_MARGIN_SUMMARY = 51748
        <Description("")> REQ_GET_COMMODITY_CLIENT_BO_SEGMENT = 51749
        <Description("")> REQ_COMMODITY_BACK_OFFICE_DETAILS = 51750
        <Description("")> REQ_NAKED_SHORT_MCX = 51751
        <Description("")> REQ_COMM_MARGIN_SHORTFALL = 51752
        <Description("")> REQ_COMM_MCX_M2M_SUMMARY = 51753
        <Description("")> REQ_COMM_DGCX_M2M_SUMMARY = 51754
        <Description("")> REQ_COMM_NCDEX_M2M_SUMMARY = 51755
        <Description("")> REQ_MCX_RCM_REPORT = 51756
        <Description("")> REQ_NCDEX_RCM_REPORT = 51757
        <Description("")> REQ_COMM_TM_TO_OTHER_REPORT = 51758
        <Description("")> REQ_COMMODITY_M2M_REPORT_NEW = 51759
        <Description("")> REQ_IPSTA_ALLCLIENTS_COMBINED_TRADES = 51760
        <Description("")> REQ_COMM_CLIENT_TO_CLIENTTRANSFER_REPORT = 51761
        <Description("")> REQ_COMBINED_PENDING_ORDER_TOTAL_MTM = 51762
        <Description("")> REQ_COMBINED_PENDING_ORDER_CLIENT_LIMIT1each = 51763
        <Description("")> REQ_MCXNCDEX_COMBINED_TRADES = 51764
        <Description("")> REQ_TM_TO_CLIENTWISE = 51765
        <Description("")> REQ_ONLINERISKMONITOR = 51766
        <Description("")> REQ_GET_PLEDGE_HISTORICAL_DATA = 51767
        <Description("")> REQ_GET_PLEDGE_DETAILS_FOR_DATE = 51768
        <Description("")> REQ_ONLINERISKMONITOR_FAMILY = 51769
        <Description("")> REQ_COMMODITY_ITM_OTM_REPORT = 51770
        <Description("")> Req_MoneyDealReport = 51771
        <Description("")> REQ_SCRIPWISE_CL_POSITION = 51772
        <Description("")> Req_MoneyReport1 = 51773
        <Description("")> Req_Reportii = 51774
        <Description("")> Req_Report5 = 51775
        <Description("")> Req_Report6 = 51776
        <Description("")> REQ_ONLINEMONITOR_MCXCOMM = 51777
        <Description("")> REQ_OMM_OITM_OIV_MCXCOMM = 51778
        <Description("")> REQ_OMM_OI_CLIENTWISE_MCXCOMM = 51779
        <Description("")> REQ_ONLINEMONITOR_MCXCUR = 51780
        <Description("")> REQ_OMM_OITM_OIV_MCXCUR = 51781
        <Description("")> REQ_OMM_OI_CLIENTWISE_MCXCUR = 51782
        <Description("")> REQ_ONLINEMONITOR_MCXSX = 51783
        <Description("")> REQ_OMM_OITM_OIV_MCXSX = 51784
        <Description("")> REQ_OMM_OI_CLIENTWISE_MCXSX = 51785
        <Description("")> REQ_OMM_OI_CLIENTWISE_MCXSX_COMM = 51786
        <Description("")> REQ_OMM_OITM_OIV_MCXSX_COMM = 51787
        <Description("")> REQ_ONLINEMONITOR_MCXSX_COMM = 51788
        <Description("")> REQ_ONLINERISKMONITOR_DETAILSREQUEST = 51789
        <Description("")> REQ_QUAVETIX_REPORT_AFCL_TYPE = 51790
        ' xHawkEyeServer mdlReq_MCXSX
        <Description("")> MCXSX_4G_BOD_Clients_Pos_Datareq = 51791
        <Description("")> MCXSX_4G_EOD_Clients_Pos_Datareq = 51792
        <Description("")> MCXSX_Client_Position_Req_CM = 51793
        <Description("")> MCXSX_Client_Position_Req_FNO_CM = 51794
        <Description("")> MCXSX_Client_Position_Req_FNO_UNISEGMENT = 51795
        <Description("")> MCXSX_Client_Position_Req_EOD_CM = 51796
        <Description("")> MCXSX_ClientPositionReportRequestUniSegment = 51797
        <Description("")> MCXSX_Req_Naked_Short = 51798
        <Description("")> MCXSX_Span_Statement_Datareq_FNO_EOD = 51799
        <Description("")> MCXSX_Span_Statement_Datareq_FNO_BOD = 51800
        <Description("")> MCXSX_Req_Scrip_Wise_Margin = 51801
        <Description("")> MCXSX_Req_Scrip_Client_Margin = 51802
        <Description("")> MCXSX_Req_Latest_SPAN = 51803
        <Description("")> MCXSX_Trades_Datareq_CM = 51804
        <Description("")> MCXSX_Trades_Datareq_FNO = 51805
        <Description("")> MCXSX_TurnOverDataRequestCM = 51806
        <Description("")> MCXSX_TurnOverDataRequestDERIVATIVES = 51807
        <Description("")> MCXSX_Req_Scrip_Wise_Cash_Qty = 51808
        <Description("")> MCXSX_Client_Scrip_Wise_Cash_Request = 51809
        <Description("")> MCXSX_Req_ScripWise_FNO_Qty = 51810
        <Description("")> MCXSX_Req_ScripWise_FNO_Qty_Universal = 51811
        <Description("")> MCXSX_Req_Combined_Scrip_Qty_CM = 51812
        <Description("")> MCXSX_Req_Combined_Scrip_Qty_Derivatives = 51813
        <Description("")> MCXSX_Req_Combined_FNO_Qty = 51814
        <Description("")> MCXSX_Req_Combined_Scrip_Qty_FNO = 51815
        <Description("")> MCXSXCustomerTradesRequestNormal = 51816
        <Description("")> MCXSXCustomerTradesRequestDetail = 51817
        <Description("")> MCXSX_CUSTOMER_WISE_TURNOVER_CM = 51818
        <Description("")> MCXSX_CUSTOMER_WISE_TURNOVER_FN = 51819
        <Description("")> MCXSX__CUST_WISE_T_OVER_REQ_FNO = 51820
        <Description("")> MCXSXTerminalSummaryRequestCM = 51821
        <Description("")> MCXSXTerminalSummaryRequestFNO = 51822
        <Description("")> MCXSXClientWiseTerminalRequestCM = 51823
        <Description("")> MCXSXClientWiseTerminalRequestFNO = 51824
        <Description("")> MCXSX_GROUP_WISE_T_OVER_REQ_CM = 51825
        <Description("")> MCXSX_GROUP_WISE_T_OVER_REQ_FNO = 51826
        <Description("")> MCXSX_BR_WISE_SUMMARY_REQ_FNO = 51827
        <Description("")> MCXSX_BR_WISE_SUM_DETAIL_FNO = 51828
        <Description("")> MCXSX_CUST_WISE_T_OVER_CM = 51829
        <Description("")> MCXSX_Long_Short_Scrip_Report = 51830
        <Description("")> MCXSX_OurMarketPositionRequestCurr = 51831
        <Description("")> MCXSX_OurMarketPositionRequest = 51832
        <Description("")> MCXSX_Banscrips_Request_FNO = 51833
        <Description("")> MCXSX_Trans_Req_FNO = 51834
        <Description("")> MCXSX_Req_Ban_Scrips_Trad = 51835
        <Description("")> MCXSX_Req_Ban_Scripssummary = 51836
        <Description("")> MCXSX_CMLiquidityScripsRequest = 51837
        <Description("")> MCXSX_4G_BOD_Clients_Pos_DataRes = 51838
        <Description("")> MCXSX_4G_EOD_Clients_Pos_DataRes = 51839
        <Description("")> MCXSX_Client_Position_Res_CM = 51840
        <Description("")> MCXSX_Client_Position_Res_FNO_CM = 51841
        <Description("")> MCXSX_Client_Position_EOD_CM = 51842
        <Description("")> CM_Client_Position_BOD_UniSeg_Res = 51843
        <Description("")> MCXSX_Client_Pos_Datares_Cust_Wise_Cash_UniSeg = 51844
        <Description("")> MCXSX_Client_Position_Res_FNO_UniSeg = 51845
        <Description("")> ClientPositionAvg_Datares_CM = 51846
        <Description("")> MCXSX_Cl_Pos_DataresNeg_Cash_Us = 51847
        <Description("")> M2M_CL_Posn_Datares_NEG_BSEFNO_US = 51848
        <Description("")> M2M_CL_Posn_Datares_NEG_NSEFO_UNIS = 51849
        <Description("")> M2M_CL_Posn_Datares_NEG_UNISEG = 51850
        <Description("")> MCXSX_Req_Naked_Short_Res = 51851
        <Description("")> MCXSX_Span_Statement_Data_Res_FNO_EOD = 51852
        <Description("")> MCXSX_Span_Statement_Data_Res_FNO_BOD = 51853
        <Description("")> CMBS_FNO_M2M_SummaryIIIres = 51854
        <Description("")> M2M_Summary_III_Result_FNO_BSE = 51855
        <Description("")> MCXSX_Req_Scrip_Wise_Margin_Res = 51856
        <Description("")> MCXSX_Req_Scrip_Client_Margin_Res = 51857
        <Description("")> CM_CLientPosnScripWise_Margine_Res = 51858
        <Description("")> MCXSX_Req_Latest_SPAN_Res = 51859
        <Description("")> MCXSX_Trades_Datares_CM = 51860
        <Description("")> MCXSX_Trades_Datares_FNO = 51861
        <Description("")> MCXSX_TurnOverDataResponseCM = 51862
        <Description("")> MCXSX_TurnOverDataResponseDERIVATIVES = 51863
        <Description("")> MCXSX_All_Cl_Scrip_Wise_Cash_Qty_Res = 51864
        <Description("")> MCXSX_Req_ScripWise_FNO_Qty_Res_Universal = 51865
        <Description("")> MCXSX_Req_ScripWise_FNO_Qty_Res = 51866
        <Description("")> MCXSX_Req_Combined_Scrip_Qty_CM_Res = 51867
        <Description("")> MCXSX_Req_Combined_Scrip_Qty_Derivatives_Res = 51868
        <Description("")> MCXSX_Req_Combined_Scrip_Qty_FNO_Res = 51869
        <Description("")> MCXSX_Req_Combined_FNO_Qty_Res = 51870
        <Description("")> MCXSXCustomerTradesResponseNormal = 51871
        <Description("")> MCXSXCustomerTradesResponseDetail = 51872
        <Description("")> MCXSX_CUSWISE_T_OVER_RES_CM = 51873
        <Description("")> MCXSX_CUSTOMER_WISE_TURNOVER_RES_FN = 51874
        <Description("")> MCXSX_CUST_WISE_T_OVER_RES_CM = 51875
        <Description("")> MCXSX__CUST_WISE_T_OVER_RES_FNO = 51876
        <Description("")> MCXSX_TERMINAL_RES_CM = 51877
        <Description("")> MCXSX_TERMINAL_SUMM_RES_FNO = 51878
        <Description("")> MCXSX_CW_Term_DataresCM = 51879
        <Description("")> MCXSX_CW_Term_DataresFNO = 51880
        <Description("")> MCXSX_GROUP_WISE_T_OVER_RES_CM = 51881
        <Description("")> MCXSX_GROUP_WISE_T_OVER_RES_FNO = 51882
        <Description("")> MCXSX_BRWise_Summ_RES_FNO = 51883
        <Description("")> MCXSX_BR_WISE_SUM_DETAIL_RES_CM = 51884
        <Description("")> MCXSX_BR_WISE_SUM_DETAIL_RES_FNO = 51885
        <Description("")> MCXSX_Long_Short_Report_Res = 51886
        <Description("")> MCXSX_Long_Short_Report_Scrip_Res = 51887
        <Description("")> MCXSX_OutMarketPosnResCurr = 51888
        <Description("")> MCXSX_OurMarketPositionResponse = 51889
        <Description("")> MCXSX_Req_Ban_Scrips_Trades_Res = 51890
        <Description("")> MCXSX_Banscrips_Request_Res_FNO = 51891
        <Description("")> MCXSX_Req_Trans_Res_FNO = 51892
        <Description("")> MCXSX_Req_Ban_Scripssummary_Res = 51893
        <Description("")> MCXSX_CMLiquidityScripsResponseAll = 51894
        <Description("")> MCXSX_CMLiquidityScripsResponseTN = 51895
        ' xHawkEyeServer mdlReq_MINEZO
        <Description("")> KNAM2MTsys = 51896
        <Description("")> MINEZOCombinedConsolidateReport = 51897
        <Description("")> MINEZOCombinedConsolidateReportNew = 51898
        ' xHawkEyeServer mdlReq_Masters
        <Description("")> eClientMasterReq = 51899
        <Description("")> eClientMasterSPAN = 51900
        <Description("")> eClientMasterExposure = 51901
        <Description("")> eClientMasterMTM = 51902
        <Description("")> eClientMasterPositionLimit = 51903
        <Description("")> eAdvClientMasterReq = 51904
        <Description("")> eClientMasterCMTMLink = 51905
        <Description("")> eNonStockMasterReq = 51906
        <Description("")> eNonStockMasterUpdation = 51907
        <Description("")> eGetEmailSettings = 51908
        <Description("")> eExchangeMasterReq = 51909
        <Description("")> eUnderlyingMaster = 51910
        <Description("")> eExpiryMaster = 51911
        <Description("")> eGetSMTPSettings = 51912
        ' xHawkEyeServer mdlReq_MoreReports
        <Description("")> CircuitObliquityDetailsReply = 51913
        <Description("")> CircuitObliquityDetailsDataReply = 51914
        <Description("")> CircuitObservationIISummaryGRID = 51915
        <Description("")> REPLY_USER_NAKED_SHORTAGE_CSH = 51916
        <Description("")> REPLY_USER_NAKED_SHORTAGE_FNO = 51917
        <Description("")> REPLY_USER_PLEDGESUMMARYI = 51918
        <Description("")> REPLY_USER_PLEDGESUMMARYII = 51919
        <Description("")> REPLY_USER_PLEDGE_SUMMARY_III = 51920
        <Description("")> Pledge1Rpt = 51921
        <Description("")> Pledge1RptDetails = 51922
        <Description("")> Pledge2Rpt = 51923
        <Description("")> Pledge2RptDetails = 51924
        <Description("")> BranchwiseTurnoverRpt = 51925
        <Description("")> CF_SP4 = 51926
        <Description("")> REPORT5_detail = 51927
        <Description("")> PLEDGEIII_SP7_Summary = 51928
        <Description("")> PLEDGEIII_SP8_Details = 51929
        <Description("")> PLEDGEIV_SP6_Detail = 51930
        <Description("")> REQ_DEBIT_CLIENT_TRADING_REPORT_RES = 51931
        <Description("")> REQ_DEBIT_CLIENT_TRADING_DETAILS_RES = 51932
        <Description("")> REQ_PHYSICAL_DELIVERY_RES = 51933
        <Description("")> REQ_PHYSICAL_DELIVERY_DTLS_RES = 51934
        <Description("")> ClientSummaryPosn = 51935
        <Description("")> SendScripSummaryPosn = 51936
        <Description("")> ClientSummaryPosnComm_M = 51937
        <Description("")> ScripSummaryPosnComm_M = 51938
        <Description("")> BulkDealData = 51939
        <Description("")> SendCrossTradesData = 51940
        <Description("")> SendScripTrdData = 51941
        <Description("")> EMSG_CM_CROSS_TRADE = 51942
        <Description("")> EMSG_CM_SUBSCRIBED_CROSS_TRADE = 51943
        <Description("")> EMSG_CURR_CM_CROSS_TRADE = 51944
        <Description("")> EMSG_CURR_CM_SUBSCRIBED_CROSS_TRADE = 51945
        <Description("")> EMSG_STAKE_REPORT = 51946
        <Description("")> EMSG_FIRST_TRADE = 51947
        <Description("")> EMSG_SCRIPWISE_OPN_INETREST = 51948
        <Description("")> REQ_SCRIPWISEOPNINTDTLS = 51949
        <Description("")> REQ_BANSCRIPS = 51950
        <Description("")> REQ_BANSCRIPS_TRD = 51951
        <Description("")> REQ_BANSCRIPSTRADES = 51952
        <Description("")> REQ_BANSCRIPSUMMARY = 51953
        <Description("")> REQ_BANSCRIPSUMMARYPRO = 51954
        <Description("")> REQ_ILLIQSCRIPS_AIC = 51955
        <Description("")> REQ_ILLIQSCRIPS_IC = 51956
        <Description("")> REQ_ILLIQSCRIPS_AISM = 51957
        <Description("")> REQ_ILLIQSCRIPS_ISM = 51958
        <Description("")> MT_TARDERWISE_POSITION_B = 51959
        <Description("")> MT_TARDERWISE_POSITION_N = 51960
        <Description("")> MT_ILLIQUIDSCRIPSUMMARYRESPONSE = 51961
        <Description("")> MT_ILLIQUIDSCRIPSUMMARY_DETAILSRESPONSE = 51962
        <Description("")> MT_TRADEDIFFERENCWISE_POSITION = 51963
        <Description("")> MT_getBSEGROUPNAMES_RESPONSE = 51964
        <Description("")> MT_getBSEGroupWiseCashQtyResponse = 51965
        <Description("")> CAPITALISED_B_RATE = 51966
        <Description("")> BRANCHWISE_LEDBAL_DTL = 51967
        <Description("")> BRANCH_LED_BALANCE_NSECURR = 51968
        <Description("")> BRANCH_LED_BALANCE_MCXCURR = 51969
        <Description("")> BRANCH_LED_BALANCE_MCX = 51970
        <Description("")> BRANCH_LED_BALANCE_NCDEX = 51971
        <Description("")> TOTAL_SECURITIES = 51972
        <Description("")> CURRENCY_POSN_LIMIT_GET_PREVDATA = 51973
        <Description("")> CURRENCY_MEMBER_POSTLIMIT_PREVDATA = 51974
        <Description("")> EqBPTCCommodityResponse = 51975
        <Description("")> EqArbiReportVIResponse = 51976
        <Description("")> EqArbiReportIXResponse = 51977
        <Description("")> ARBITRAGE_REPORT_VII_RESPONSE = 51978
        <Description("")> ARBITRAGE_REPORT_VIII_RESPONSE = 51979
        <Description("")> ZONAL_REMARKS_FETCH_RESPONSE = 51980
        <Description("")> CORPUSDISPLAY_RESPONSE = 51981
        <Description("")> CLIENTLEDBAL_HISTORY_RESPONSE = 51982
        <Description("")> CLIENTLEDBALCURR_HISTORY_RESPONSE = 51983
        <Description("")> CLIENTLEDBALMCXCURR_HISTORY_RESPONSE = 51984
        <Description("")> CLIENTLEDBALMCX_HISTORY_RESPONSE = 51985
        <Description("")> CLIENTLEDBALNCDEX_HISTORY_RESPONSE = 51986
        <Description("")> Resp_BranchWiseRelCLLedBal_EQ = 51987
        <Description("")> Resp_BranchWiseRelCLLedBal_NSECurr = 51988
        <Description("")> Resp_BranchWiseRelCLLedBal_MCXCurr = 51989
        <Description("")> Resp_BranchWiseRelCLLedBal_MCX = 51990
        <Description("")> Resp_BranchWiseRelCLLedBal_NCDEX = 51991
        <Description("")> Resp_NSEEOD = 51992
        <Description("")> Resp_NSEExchLB = 51993
        <Description("")> Resp_NSECurrExchLB = 51994
        <Description("")> Resp_MCXCurrExchLB = 51995
        <Description("")> Resp_MCXExchLB = 51996
        <Description("")> Resp_NCDEXExchLB = 51997
        <Description("")> Resp_NseCurrEOD = 51998
        <Description("")> Resp_MCXCurrEOD = 51999
        <Description("")> Resp_MCXEOD = 52000
        <Description("")> Resp_NCDEXEOD = 52001
        <Description("")> Resp_ScripWiseDailyRateHistory_EQ = 52002
        <Description("")> Resp_ScripWiseDailyRateHistory_Curr = 52003
        <Description("")> Resp_ScripWiseDailyRateHistory_MCXCurr = 52004
        <Description("")> Resp_ScripWiseDailyRateHistory_OTHER = 52005
        <Description("")> Resp_ScripWiseDailyRateHistory_NCDEX = 52006
        <Description("")> Resp_OpenInterest = 52007
        <Description("")> ReqClientwise_Futures_Option_Positions = 52008
        <Description("")> ReqScripwise_Futures_Option_Posns = 52009
        <Description("")> ReqClientwise_Our_Position = 52010
        <Description("")> ReqScripwise_Our_Position = 52011
        <Description("")> ReqclientwiseCross_dealdetails = 52012
        <Description("")> Client_Sync_Status = 52013
        <Description("")> ReqScripwiseCross_dealdetails = 52014
        <Description("")> Scripwise_Cash_Sync_Status = 52015
        <Description("")> ReqBulkDealDetails = 52016
        <Description("")> reqstakereport = 52017
        <Description("")> ReqFirstTradeDetails = 52018
        <Description("")> Trades_Difference_Report = 52019
        <Description("")> ReqglobalServ = 52020
        <Description("")> ReqglobalDetails = 52021
        <Description("")> reqMeltelorRMS = 52022
        <Description("")> reqMeltelorRMSDetails = 52023
        <Description("")> ReqDebitClientTrading = 52024
        <Description("")> ReqDebitClientTradingDetails = 52025
        <Description("")> Reqbanscrip_All = 52026
        <Description("")> Reqbanscrip_BGN_SM = 52027
        <Description("")> Reqbanscrip_BGN_SM_Trds = 52028
        <Description("")> Reqbanscrip_Summary = 52029
        <Description("")> ReqBanScripsProSummary = 52030
        <Description("")> ReqIlliquidscrip_all = 52031
        <Description("")> ReqIlliquidscrip_BE_Trades = 52032
        <Description("")> ReqIlliquidscrip_all_NSE = 52033
        <Description("")> ReqIlliquidscrip_NSE_Trades = 52034
        <Description("")> ReqIlliquidscripAll_NSE_MCXSX = 52035
        <Description("")> ReqIlliquidscrip_BE_Trds = 52036
        <Description("")> ReqIlliquidscrip_NSE_Trds = 52037
        <Description("")> Reqilliquidscrip_Summary = 52038
        <Description("")> ReqIlliquidScripSummaryDetails = 52039
        <Description("")> ReqLBBRHistoryDates = 52040
        <Description("")> ReqNSECurrLBBRHistoryDates = 52041
        <Description("")> reqLedgerBalanceBrWiseCurrentHistory = 52042
        <Description("")> reqLedgerBalanceBrWiseCurrentHistoryDetails = 52043
        <Description("")> ReqLedgerBalanceClientWiseHistory = 52044
        <Description("")> ReqPosnDates = 52045
        <Description("")> ReqClientPosnHistory = 52046
        <Description("")> ReqScripwiseOpenInterest = 52047
        <Description("")> ReqScripwiseOpenInterest_brwise = 52048
        <Description("")> ReqReportFutureOpenInterest = 52049
        <Description("")> ReqCircuitObservation = 52050
        <Description("")> ReqCircuitObservation_BrWise = 52051
        <Description("")> ReqCircuitObservationII = 52052
        <Description("")> ReqCircuitObservationII_Det = 52053
        <Description("")> ReqCircuitObservationII_Det2 = 52054
        <Description("")> ReqGroupNames = 52055
        <Description("")> ReqGroupWseCash_Qty = 52056
        <Description("")> ReqGroupWseCashQtyDet = 52057
        <Description("")> ReqPledgeReport = 52058
        <Description("")> ReqPledgeReportDet = 52059
        <Description("")> ReqPledgeReportII = 52060
        <Description("")> ReqPledgeReportIIDet = 52061
        <Description("")> ReqPledgeReportIII = 52062
        <Description("")> ReqPledgeReportIIIDet = 52063
        <Description("")> ReqPledgeReportIV = 52064
        <Description("")> ReqCommodityOpenInterest = 52065
        <Description("")> ReqJMRiskReport = 52066
        <Description("")> ReqSecurityMargin = 52067
        <Description("")> ReqPledge1 = 52068
        <Description("")> ReqPledge1Det = 52069
        <Description("")> ReqPledge2 = 52070
        <Description("")> ReqPledge2Det = 52071
        <Description("")> ReqBranchwiseTurn = 52072
        <Description("")> ReqReports = 52073
        <Description("")> ReqReportsDet = 52074
        <Description("")> ReqSquareOff = 52075
        <Description("")> ReqBrWiseclient = 52076
        <Description("")> ReqHighDeliviries = 52077
        <Description("")> ReqHighDeliviriesDet1 = 52078
        <Description("")> ReqHighDeliviriesDet2 = 52079
        <Description("")> ReqClientwise_Futures_Option_Positions_ResTemp = 52080
        <Description("")> ReqClientwise_Futures_Option_Positions_Res = 52081
        <Description("")> ReqScripwise_Futures_Option_Posns_ResTemp = 52082
        <Description("")> ReqScripwise_Futures_Option_Posns_Res = 52083
        ' xHawkEyeServer mdlReq_NCMB
        <Description("")> MSG_CODE_NCMB_CLPOSWITHBOD = 52084
        <Description("")> MSG_CODE_NCMB_ADMIN_CLPOSWITHBOD = 52085
        ' xHawkEyeServer mdlReq_Raldavel
        <Description("")> RALDAVEL_REAL_TIME_RISK = 52086
        <Description("")> RALDAVEL_CMC_POSITION_UPPER_REPORT = 52087
        <Description("")> RALDAVEL_CMT_POSITION_UPPER_REPORT = 52088
        <Description("")> RALDAVEL_COMM_POSITION_UPPER_REPORT = 52089
        <Description("")> RALDAVEL_FNO_POSITION_UPPER_REPORT = 52090
        <Description("")> RALDAVEL_POSITIONS_LOWER_REPORT = 52091
        <Description("")> RALDAVEL_NBFC_REPORT_LOWER = 52092
        ' xHawkEyeServer mdlReq_SPOT
        <Description("")> SPOTCLIENTPOSITIONWITHBODREQUEST = 52093
        <Description("")> NCMBCLIENTPOSITIONWITHBODREQUEST = 52094
        <Description("")> SPOTSPANFILEDISPLAYREQUEST = 52095
        <Description("")> SPOTCLIENTWISETRADEREQUEST = 52096
        <Description("")> SPOTCLIENTTRADEREQUEST = 52097
        <Description("")> SPOTCLIENTWISETERMINALREQUEST = 52098
        <Description("")> SPOTTERMINALSUMMARYREQUEST = 52099
        <Description("")> SPOTSUMMARYDATAREQUEST = 52100
        <Description("")> SPOTCLIENTPOSITIONWITHBODRESPONSE = 52101
        <Description("")> ALLSPOTCLIENTPOSITIONWITHBODRESPONSE = 52102
        <Description("")> NCMBCLIENTPOSITIONWITHBODRESPONSE = 52103
        <Description("")> ALLNCMBCLIENTPOSITIONWITHBODRESPONSE = 52104
        <Description("")> SPOTCLIENTTRADERESPONSE = 52105
        <Description("")> SPOTALLTRADERESPONSE = 52106
        <Description("")> SPOTCLIENTWISETERMINALRESPONSE = 52107
        <Description("")> SPOTTERMINALSUMMARYRESPONSE = 52108
        <Description("")> SPOTSUMMARYDATARESPONSE = 52109
        <Description("")> SPOTLATESTSPANRESPONSE = 52110
        <Description("")> SPOTSPANFILEDISPLAYRESPONSE = 52111
        ' xHawkEyeServer mdlReq_SRE
        <Description("")> ReqCommodityMarginSummaryII_SRE = 52112
        <Description("")> ReqCommodityMarginSummaryIIDetails_SRE = 52113
        ' xHawkEyeServer mdlReq_Synergy
        <Description("")> cs_FO_GET_JOBBER_DETAILS = 52114
        <Description("")> cs_FO_GET_SCRIPWISE_MARGIN_JOB_DETAILS = 52115
        ' xHawkEyeServer mdlReq_TradeData
        <Description("")> mcReqTradeBoard = 52116
        <Description("")> mcReqTradeNBoard = 52117
        <Description("")> mcReqTradeDelvBoard = 52118
        <Description("")> mcReqDealerTradesData = 52119
        <Description("")> mcReqCommRMSReportData = 52120
        <Description("")> mcReqDealerTradesUpdate = 52121
        <Description("")> mcReqDealerTradesUpdateNew = 52122
        <Description("")> mcReqTradeBlkDealBoard = 52123
        <Description("")> mcReqSLBMTradeBoard = 52124
        <Description("")> mcReqNew_TradeBoard = 52125
        <Description("")> mcReqTurnOverData_CASH = 52126
        <Description("")> mcReqTurnOverData_FNO = 52127
        <Description("")> mcReqTurnOverData_Currency = 52128
        <Description("")> mcReqTurnOverData_NSEBSE = 52129
        <Description("")> mcReqTurnOverData_Cash_Contract = 52130
        <Description("")> mcReqTotalTOData = 52131
        <Description("")> mcReqPosnLimitMarketWide_CombQty = 52132
        <Description("")> mcReqPosnLimitTradingMember_CombQty = 52133
        <Description("")> mcReqPosnLimitClientWise_CombQty = 52134
        <Description("")> mcReqRcmData_TmNetTO = 52135
        <Description("")> mcReqRcmData_TmSellCrshBc = 52136
        <Description("")> mcReqRcmData_TmSellCrshNse = 52137
        <Description("")> mcReqRcmData_TmSellCrshNsf = 52138
        <Description("")> mcReqRcmData_TmBuyCrshBc = 52139
        <Description("")> mcReqRcmData_TmBuyCrshNse = 52140
        <Description("")> mcReqRcmData_TmBuyCrshNsf = 52141
        <Description("")> mcReqRcmData_TmCurrencyData = 52142
        <Description("")> mcReqTradingMemberIData = 52143
        <Description("")> mcReqTradingMemberIIData = 52144
        <Description("")> mcReqTradingMemberIIIData = 52145
        <Description("")> mcReqTradeWTPANNo = 52146
        ' xHawkEyeServer mdlReq_UCX
        <Description("")> UCXCLIENTPOSNBOD_MSG = 52147
        <Description("")> UCXALLCLIENTPOSNBOD_MSG = 52148
        <Description("")> UCXCLIENTWISETRADES_MSG = 52149
        <Description("")> ALLCLIENTSTRADES_UCX_MSG = 52150
        <Description("")> UCXCLIENTWISETERMINAL_MSG = 52151
        <Description("")> UCXTERMINALWISESUMMARY_MSG = 52152
        <Description("")> UCXSUMMARY_MSG = 52153
        <Description("")> UCX_SPAN_REQ_MSG = 52154
        <Description("")> REQUEST_CLWISETO_MSG_UCX = 52155
        <Description("")> REQUEST_OURMKTPOSN_MSG_UCX = 52156
        ' xHawkEyeServer mdlReq_Utilities
        <Description("")> RET_LOGINDET = 52157
        <Description("")> GetPendingPaymentRequest = 52158
        <Description("")> GetClearedPayReqs = 52159
        <Description("")> ClearPaymentReq = 52160
        <Description("")> Utility_Cir_Upld_Req = 52161
        <Description("")> Utility_CiruploadwithFile = 52162
        <Description("")> utility_GetCirTypes = 52163
        <Description("")> RET_PENDINGJVS = 52164
        <Description("")> RET_CAPPROVEDJVS = 52165
        <Description("")> SAVE_JVENTRY = 52166
        <Description("")> ACC_REJ_JVENTRIES = 52167
        <Description("")> RET_PENDINGJOURNALS = 52168
        <Description("")> RET_APPROVEDJOURNALS = 52169
        <Description("")> SAVE_JOURNALENTRY = 52170
        <Description("")> ACC_REJ_JOURNALENTRIES = 52171
        <Description("")> RET_REASONS = 52172
        <Description("")> RET_GROUPS = 52173
        <Description("")> RET_CONDITIONS = 52174
        <Description("")> RET_PENDINGASSETSREQ = 52175
        <Description("")> util_UpdateAsset = 52176
        <Description("")> SUTIL_SAVEREQUEST = 52177
        <Description("")> SUTIL_SAVEREQUESTWITHCHQ = 52178
        <Description("")> Util_GetSearchData = 52179
        <Description("")> RET_CMSPAYREQ = 52180
        <Description("")> Util_GetReqdFields = 52181
        <Description("")> Util_GetchqImg = 52182
        <Description("")> Utility_GetCMSReq = 52183
        <Description("")> Utility_CMSReq = 52184
        <Description("")> Utility_AccRejCMS = 52185
        <Description("")> utility_savevoucher = 52186
        <Description("")> utility_getNewVoucherNo = 52187
        <Description("")> GetUnCheckedvouchers = 52188
        <Description("")> VoucherAccRej = 52189
        <Description("")> RET_PENDINGPAYMENTREQ = 52190
        <Description("")> RET_PENDINGHOPAYMENTREQ = 52191
        <Description("")> Ret_Cir_Types = 52192
        <Description("")> RET_GROUPSDROPDOWN = 52193
        <Description("")> RET_UTILITY_SEARCHPAY = 52194
        <Description("")> Ret_UTIL_SEARCHCIR = 52195
        <Description("")> Ret_UTIL_SEARCHJV = 52196
        <Description("")> Ret_UTIL_SEARCHJOURNAL = 52197
        <Description("")> Ret_UTIL_SEARCHASSET = 52198
        <Description("")> Ret_GETCMS_CLIENT = 52199
        <Description("")> RET_UTILVOUCHERSEARCH = 52200
        <Description("")> Ret_UTIL_GETREQDFIELDS = 52201
        <Description("")> Util_ReturnChq = 52202
        <Description("")> RET_NEXTVCHRNO = 52203
        <Description("")> Ret_UnCheckedVchrs = 52204
        ' xHawkEyeServer mdlReq_mYReports
        <Description("")> MSG_CODE_EQRMS_REQ = 52205
        <Description("")> MSG_CODE_FNOM2MSUMMARY = 52206
        ' xHawkEyeServer mdlReq_xHawkEye
        <Description("")> CSHTRPT = 52207
        <Description("")> CSHTRPN = 52208
        <Description("")> CSHTRPNB = 52209
        <Description("")> CSHTRPF = 52210
        <Description("")> CSHTRPCF = 52211
        <Description("")> CLTERMT = 52212
        <Description("")> CLTERMN = 52213
        <Description("")> CLTERMF = 52214
        <Description("")> NEWCLNTCODE = 52215
        <Description("")> CLWISEPLC = 52216
        <Description("")> CLWISEPLF = 52217
        <Description("")> CLWISEPLCF = 52218
        <Description("")> GETDATACLIENT = 52219
        <Description("")> GETMAPDATACLIENT = 52220
        <Description("")> g_k_stBrachwiseSummDataresponse_CM = 52221
        <Description("")> g_k_stBrachwiseSummDataresponse_FO = 52222
        <Description("")> g_k_DT_DispReport = 52223
        <Description("")> g_k_PMLA_Report = 52224
        <Description("")> g_k_DT_Report = 52225
        <Description("")> g_k_stDTFileGenerate = 52226
        <Description("")> g_k_MTFLIveReport = 52227
        <Description("")> g_k_TWM_Report = 52228
        <Description("")> TwoThreeLegReportResponse = 52229
        <Description("")> PledgeReportVResponse = 52230
        <Description("")> CommScripsResponse = 52231
        <Description("")> CommExpiryResponse = 52232
        <Description("")> RiskHeadersResponse = 52233
        <Description("")> RiskObserv1Response = 52234
        <Description("")> CommodityTurnOverResponse = 52235
        <Description("")> CommMTFReportResponse = 52236
        <Description("")> _ID_CLI_GET_RISKMANAGEMENTItem = 52237
        <Description("")> _ID_CLI_GET_CLIENT_REMARKSItem = 52238
        <Description("")> _ID_CLI_GET_PLEDGE_STATUS = 52239
        <Description("")> _ID_CLI_GET_MAALPHODO_STATUS = 52240
        <Description("")> _ID_CLI_GET_WELVINORANALYSISItem = 52241
        <Description("")> _ID_CLI_GET_WELVINORANALYSIS_DETAILSItem = 52242
        <Description("")> RES_COMBINE_MARGIN_RPT = 52243
        <Description("")> Res_CombineMargin2Report = 52244
        <Description("")> Res_NewAgeingReport = 52245
        <Description("")> Res_NewAgeingReport1 = 52246
        <Description("")> Req_FilePhodo_FetchMaalDTRequest = 52247
        <Description("")> Req_MaalPhodoM2MRequest = 52248
        <Description("")> Req_MaalPhodoM2M1Request = 52249
        <Description("")> Req_ReverseData = 52250
        <Description("")> GetMaalReverse1Request = 52251
        <Description("")> GetMaalReverse2Request = 52252
        <Description("")> GetMaalValRequest = 52253
        <Description("")> GetMaalVal1Request = 52254
        <Description("")> GetMaalFileRequest = 52255
        <Description("")> GetMaalFileRequest1 = 52256
        <Description("")> GetMaalPhodoFileDetails = 52257
        <Description("")> C_MAAL_ANALYSIS_RESPONSE = 52258
        <Description("")> C_UNPLEDGE_REPORT_I_RESPONSE = 52259
        <Description("")> C_UNPLEDGE_REPORT_I_DETAILS_RESPONSE = 52260
        <Description("")> C_BRANCH_WISE_SUMMARY_RESPONSE_C = 52261
        <Description("")> C_BRANCH_WISE_SUMMARY_RESPONSE_F = 52262
        <Description("")> C_BR_FNOM2MSUMMARY_RESPONSE = 52263
        <Description("")> C_BR_FNOM2MSUMMARY_DETAILS_RESPONSE = 52264
        <Description("")> CLIENT_EXCH_DETAILS = 52265
        <Description("")> CLIENT_LEDGER = 52266
        <Description("")> CLIENT_LEDGER_NBFC = 52267
        <Description("")> DELIVERY_TURNOVER_REPORT = 52268
        <Description("")> RCMNSECMReply = 52269
        <Description("")> RCMNSEFOReply = 52270
        <Description("")> RCMBSECashReply = 52271
        <Description("")> RCMNCDEXReply = 52272
        <Description("")> RCMMCXReply = 52273
        <Description("")> RCMBSEFOReply = 52274
        <Description("")> RCMNSXReply = 52275
        <Description("")> RCMMCXSXReply = 52276
        <Description("")> NewXM2MReportReq = 52277
        <Description("")> XM2MReportRes = 52278
        <Description("")> XM2MReportFCRes = 52279
        <Description("")> SPANFileDisplayRes = 52280
        <Description("")> M2MFNOFCRes = 52281
        <Description("")> BSE_FNO_Latest_SPAN_Res_Msdf = 52282
        <Description("")> Margin_Scrip_Response_Msdf = 52283
        <Description("")> Margin_Ex_Response_Msdf = 52284
        <Description("")> Finc_Ex_Response_Msdf = 52285
        <Description("")> Strk_Pr_Response_Msdf = 52286
        <Description("")> MarginShortFall_Response_Msdf = 52287
        <Description("")> CombMgnMonitorReport = 52288
        <Description("")> FO_Clpsn = 52289
        <Description("")> FO_MarketTurnOver = 52290
        <Description("")> INVESTOR_CATEGORYWISE_TURNOVER_RESPONSE = 52291
        <Description("")> TRADING_HIGHLIGHTS_RESPONSE = 52292
        <Description("")> MARKET_BULKDEALS_RESPONSE = 52293
        <Description("")> MARKET_BLOCKDEALS_RESPONSE = 52294
        <Description("")> NSEMCX_SUMMARY_RES = 52295
        <Description("")> OpeningBalDataSummaryResponse = 52296
        <Description("")> DayEndSMSSummaryResponse = 52297
        <Description("")> OpeningBalDataSummaryNewResponse = 52298
        <Description("")> ClPosnBODCombinedResp = 52299
        <Description("")> ScripwiseFNOQty = 52300
        <Description("")> ScripwiseCASHSampleQty = 52301
        <Description("")> ScripwiseFNOSampleQty = 52302
        <Description("")> ReportCOMBAnalysisDtls = 52303
        <Description("")> SCRIPANALYSIS_DETAILS_RESPONSE = 52304
        <Description("")> SCRIPCASH_RESPONSE = 52305
        <Description("")> STMKTPOSNDATA_RESPONSE = 52306
        <Description("")> CLIENTDETAILS_RESPONSE = 52307
        <Description("")> DEALER_INTRA_POSN_RESPONSE = 52308
        <Description("")> DEALER_INTRA_POSN_RESPONSE_F = 52309
        <Description("")> DEALER_INTRA_POSN_RESPONSE_C_F = 52310
        <Description("")> MSG_CODE_DEALER_SUMMARY_CASH = 52311
        <Description("")> MSG_CODE_DEALER_SUMMARY_FNO = 52312
        <Description("")> MSG_CODE_DEALER_SUMMARY_ALL_SEG = 52313
        <Description("")> MSG_CODE_INMONEY_DATA_I = 52314
        <Description("")> MSG_CODE_INMONEY_DATA_II = 52315
        <Description("")> MSG_CODE_ALL_SEG_CLIENT_POSN = 52316
        <Description("")> MSG_CODE_CONTEXT_MENU_DATA = 52317
        <Description("")> _SUMMARYDATAEOD = 52318
        <Description("")> _NEWCLIENTDAYTRADEDATARES = 52319
        <Description("")> _NEWCLIENTCASHPOSNDATARES = 52320
        <Description("")> _NEWCLIENTCOMMONPOSNFDATARES = 52321
        <Description("")> _NEWCLIENTDAYTRADEDATAEOD = 52322
        <Description("")> _NEWCLIENTCASHPOSNDATAEOD = 52323
        <Description("")> _NEWCLIENTCOMMONPOSNFDATAEOD = 52324
        <Description("")> NseCommClientPosition_Refresh = 52325
        <Description("")> BseCommClientPosition_Refresh = 52326
        <Description("")> AllClientsCRTNEWResponse = 52327
        <Description("")> AllClientsCRTResponse = 52328
        <Description("")> Bhavcopy_CF = 52329
        <Description("")> MSGCD_CLIENTPOSITIONDATASEGMENTS = 52330
        <Description("")> MSGCD_CLIENTPOSITIONDATASEGMENTSSLBM = 52331
        <Description("")> MSGCD_INSTCOMM = 52332
        <Description("")> MSGCD_GETBILLDETAILS_RESPONSE = 52333
        <Description("")> MSGCD_AGEINGREQ = 52334
        <Description("")> MSG_COMPANY_WISE_POSITION_RESPONSE = 52335
        <Description("")> MSG_EXCH_WISE_PAYIN_PAYOUT_RESPONSE = 52336
        <Description("")> MSG_HQ_COMM_POSITION_RESPONSE = 52337
        <Description("")> MSG_EXCH_WISE_PAYIN_PAYOUT_DER_RESPONSE = 52338
        <Description("")> RES_ClientWiseUncoveredReport = 52339
        <Description("")> RES_BranchOrZoneWiseUncoveredReport = 52340
        <Description("")> RES_BranchWiseScripConcentrationReport = 52341
        <Description("")> RES_ScripClientDetailReport = 52342
        <Description("")> RES_VenScripConcReport = 52343
        <Description("")> ControlStateEqty = 52344
        <Description("")> ControlStateComm = 52345
        <Description("")> RES_xHE_Branchwise_Smry = 52346
        <Description("")> RES_xHE_BOWise_Smry = 52347
        <Description("")> RES_xHE_Margin_Comm = 52348
        <Description("")> RES_xHE_Margin_ShortFallCURRFO = 52349
        <Description("")> RES_xHE_CapitalManagement_Data = 52350
        <Description("")> TMClientPosition = 52351
        <Description("")> TMFOCPosition = 52352
        <Description("")> MCXCommClientPosition = 52353
        <Description("")> QUERY_XM2M = 52354
        <Description("")> QUERY_COMMODITYXM2M = 52355
        <Description("")> QUERY_POSITIONNET_SYMBOL = 52356
        <Description("")> RSP_CLIENTREPORTDETAILS = 52357
        <Description("")> marketWide = 52358
        <Description("")> clientTrade4Scrip = 52359
        <Description("")> RiskyClientResHO = 52360
        <Description("")> RiskyOptionClientResHO = 52361
        <Description("")> RiskyOptionClientResCommBr = 52362
        <Description("")> RiskyOptionClientResCommHO = 52363
        <Description("")> SP_CR_TR_Req = 52364
        <Description("")> SP_CR_TR_ReqFNO = 52365
        <Description("")> SP_CR_TR_ReqCURR = 52366
        <Description("")> SP_CR_TR_ReqCURRMcx = 52367
        <Description("")> SP_RE_DGCX_Summary = 52368
        <Description("")> SP_CR_TR_ReqMCXSX = 52369
        <Description("")> SP_CR_TR_ReqMcxComm = 52370
        <Description("")> SP_CR_TR_ReqNSECurr = 52371
        <Description("")> SP_CR_TR_ReqMCXCUrr = 52372
        <Description("")> ClientPositionRes = 52373
        <Description("")> CashPositionIIRes = 52374
        <Description("")> ClientPositionIIRes = 52375
        <Description("")> CashviewPositionIIResho = 52376
        <Description("")> MarginDifferenceRes = 52377
        <Description("")> LiveMarginRes = 52378
        <Description("")> MCXLiveMarginRes = 52379
        <Description("")> ResNCDEXLiveMargin = 52380
        <Description("")> ResOfflineOrdersho = 52381
        <Description("")> ResMcxOfflineOrders = 52382
        <Description("")> ResScripProDetails = 52383
        <Description("")> ResClientsScripwiseCashSummary = 52384
        <Description("")> GETWELVINORHOLDINGREPORTDATARESPONSE = 52385
        <Description("")> GETWELVINORCOREPORTDATARESPONSE = 52386
        <Description("")> GETWELVINORBOREPORTDATARESPONSE = 52387
        <Description("")> GETWELVINORPOSITIONCONVERSIONREPORTDATARESPONSE = 52388
        <Description("")> GETTICKERSOUNDRESPONSE = 52389
        <Description("")> GETCUSTOMERTRADEDATARESPONSE = 52390
        <Description("")> _ParmiterRequestResponse = 52391
        <Description("")> _ledgerBaldateCrypts = 52392
        <Description("")> _CustomerLastTrade = 52393
        <Description("")> _PMLAData = 52394
        <Description("")> _CustomerLastTradeAnalysis = 52395
        <Description("")> _ClientSummaryNew = 52396
        <Description("")> _ClientSummaryCurrency = 52397
        <Description("")> XM2M_RESP_CLIENT = 52398
        <Description("")> RES_ANTIM_LAUN = 52399
        <Description("")> RES_ON_MR_MON = 52400
        <Description("")> RES_SCP_MR_CLIENT = 52401
        <Description("")> RES_CLIENT_POSITION = 52402
        <Description("")> RES_RECONCILE1 = 52403
        <Description("")> TMOIV_CombinedOutput3 = 52404
        <Description("")> ClientOIV_CombinedOutput3 = 52405
        <Description("")> TMLIMIT_CombinedOutput3 = 52406
        <Description("")> CLIENTLIMIT_CombinedOutput3 = 52407
        <Description("")> TradeReconciliationClient = 52408
        <Description("")> ParticularTradeHdr2Client = 52409
        <Description("")> ApprovePendAdminClient = 52410
        <Description("")> RejectPendAdminClient = 52411
        <Description("")> UpdateGodwnAppstatus2DBRMS = 52412
        <Description("")> UpdateTradeStatus2DB = 52413
        <Description("")> TradeApprovalClient = 52414
        <Description("")> BCASTTradeData2Client = 52415
        <Description("")> ClientPositionData2Client = 52416
        <Description("")> MaalPhodoCashMTM1S2C = 52417
        <Description("")> MaalPhodoCashMTM2S2C = 52418
        <Description("")> CmpresssStru = 52419
        <Description("")> MTFTOExp = 52420
        <Description("")> OnlineDataResp = 52421
        <Description("")> SummaryRes = 52422
        <Description("")> SummaryResPerPer = 52423
        <Description("")> TradesBuySell = 52424
        <Description("")> TradesNet = 52425
        <Description("")> TradesDetail = 52426
        <Description("")> BOSummaryTrades = 52427
        <Description("")> TradesBuySellInst = 52428
        <Description("")> ClientWisePosLimitRes = 52429
        <Description("")> TradeRNRes = 52430
        <Description("")> TradeRDRes = 52431
        <Description("")> BrWiseTradeRDRes = 52432
        <Description("")> BrCodewiseTOverRes = 52433
        <Description("")> BrCodeWiseTOverNRes = 52434
        <Description("")> BrWiseTurnOverRes = 52435
        <Description("")> BrWiseTurnOverRes_Fut = 52436
        <Description("")> BrWiseTurnOverRes_CurrFut = 52437
        <Description("")> CustWiseCommTOverRes = 52438
        <Description("")> CustWiseCommNTOverRes = 52439
        <Description("")> CustWiseCommMNET_TOverRes = 52440
        <Description("")> CustWiseStrikeTOverRes = 52441
        <Description("")> CustWiseCurrCommTOverRes = 52442
        <Description("")> CustWiseCurrCommNTOverRes = 52443
        <Description("")> CustWiseCurrMNET_TOverRes = 52444
        <Description("")> GRPWISE_TURNOVER = 52445
        <Description("")> GRPWISE_TURNOVER_NSE = 52446
        <Description("")> GRPWISE_TURNOVER_NSE_CUR = 52447
        <Description("")> GRPWISE_TURNOVER_NSE_DER = 52448
        <Description("")> GRPWISE_TURNOVER_NSE_CUR_DER = 52449
        <Description("")> GRPWISE_TURNOVER_MCX = 52450
        <Description("")> BRANCHWISE_TURNOVER_NSE = 52451
        <Description("")> BRANCHWISE_TURNOVER_MCXNSE = 52452
        <Description("")> CLIENT_SUMMARY = 52453
        <Description("")> CLIENTSUMM_NSE = 52454
        <Description("")> CLIENTSUMM_NSEB = 52455
        <Description("")> CLIENTSUMM_NSE_DER = 52456
        <Description("")> CLIENTSUMM_NSE_CUR_DER = 52457
        <Description("")> CLISUMM_NSE_CUR_DER_NEW = 52458
        ' xHawkEyeServer mdlRequestProcessing
        <Description("")> LOGIN_RECONN_REQUEST = 52459
        <Description("")> CHANGE_PASSWORD_REQ = 52460
        <Description("")> REQ_GET_REMARKS = 52461
        <Description("")> VALIDATE_ENTITY = 52462
        <Description("")> REQ_MASTER_DATA_DOWNLOAD = 52463
        <Description("")> REQ_MASTER_DATA_DOWNLOAD_VERFY = 52464
        <Description("")> MENU_DYNAMICREPORTS = 52465
        <Description("")> GET_USER_DETAILS = 52466
        <Description("")> REQ_WHATSNEW_DATA = 52467
        <Description("")> RES_CHANGE_PASSWORD_REQ = 52468
        <Description("")> USR_MENU_RIGHTS = 52469
        <Description("")> GET_EMAIL_DETAILS = 52470
        <Description("")> GETAUTOSAVETIMEDATA = 52471
        <Description("")> GETCLIENTDETAILSDATA = 52472
        <Description("")> GETCLIENTDETAILSDATA1 = 52473
        <Description("")> GETCLIENTDETAILSDATA2 = 52474
        <Description("")> GETCLIENTDETAILSDATA3 = 52475
        <Description("")> GETALLEXPIRYDATA = 52476
        <Description("")> GETCLIENTDATALENGTH = 52477
        ' xHawkEyeServer mdlServer
        <Description("")> Error_Msg = 52478
        <Description("")> Pointers = 52479
        <Description("")> Information_Message = 52480
        ' xHawkEyeServer mdlreq_Utils
        <Description("")> TickDataStatus = 52481
        <Description("")> ClientRemarksRequest = 52482
        <Description("")> FundUtilizationRequest = 52483
        <Description("")> clientAmountDetailsReq = 52484
        <Description("")> getScripNamesReq = 52485
        <Description("")> StockUpdateRequest = 52486
        <Description("")> TickDataCount = 52487
        <Description("")> clientAmountDetailsRes = 52488
        <Description("")> clientAmountDetailsErr = 52489
        <Description("")> getScripNamesRes = 52490
        ' xHawkEyeDataLayer clsBusLogic
        <Description("")> PickGUCancel = 52491
        <Description("")> PickGUTradeApprove = 52492
        <Description("")> PickGUTradeHold = 52493
        <Description("")> PickGUTradeModify = 52494
        <Description("")> PickGUTradeReject = 52495
        <Description("")> PickGUTradeRelease = 52496
        <Description("")> PickGURMSApprove = 52497
        <Description("")> PickGURMSCancel = 52498
        <Description("")> PickGURMSModify = 52499
        <Description("")> PickGURMSReject = 52500
        <Description("")> PMLACLIENTDISPLAYNEW = 52501
        <Description("")> PMLACLIENTDISPLAYAMEND = 52502
        <Description("")> MSG_UPDATECLIENTMASTER = 52503
        ' xHawkeyeClientUtil frmDevxReportsNew
        <Description("")> MSGSPANREQNCDEX = 52504
        <Description("")> MSGLATESTSPANREQNCDEX = 52505
        <Description("")> MSGIND_NSX_OUTRIGHT_CURR_POSN_RPT_REQ = 52506
        <Description("")> MSGLISTCLIENTPOSITION = 52507
        <Description("")> MSGINDBROKEAGEPOSTJRNLELGMETRIC = 52508
        <Description("")> MSGCUSTOMREPORTSREQ = 52509
        ' xHawkEyeServer mdlReq_xHawkEye.AllSegmentPositionsAndAgeing
        <Description("")> MSGCD_OPNPOSNRES = 52510
    End Enum

    ''' <summary>
    ''' Trade request types; the Current ones read the trades of a given date.
    ''' </summary>
    Public Enum Trades
        EquityTradeClientCurrent = 1
        EquityTradeScripCurrent = 2
        FnoTradesCurrent = 3
    End Enum

    ''' <summary>
    ''' SpanResend: the SPAN file status sent ahead of a report, the code the other reports send it under.
    ''' </summary>
    Public Enum Others As UInt16
        SpanResend = MessageCodes.FileDetails
    End Enum

End Module
