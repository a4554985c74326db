' Numbers the nine multicast feed variants 0 to 8, covering each exchange and segment in XLite,
' Lite and Full forms.
Namespace MCastTransmit
Public Enum MCastTypeEnum
    NSECashXLite = 0
    NSECashLite = 1
    NSECashFull = 2
    BSECashXLite = 3
    BSECashLite = 4
    BSECashFull = 5
    NSEFOXLite = 6
    NSEFOLite = 7
    NSEFOFull = 8
End Enum

End Namespace
