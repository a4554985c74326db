''' <summary>
''' The segment numbers of the upload table (same numbering as the exchange segments).
''' </summary>
Public Enum DBSegment
    NSECash = 0
    BSECash = 1
    NSEFUT = 2
    CDXCurrency = 3
    MCXCommodity = 4
    MCXCurrency = 5
    NCDEXCo = 6
    ICEXCo = 7
End Enum
