''' <summary>
''' The SPAN tables under the names the xHawkEyeServer SPANNEW reader uses. They are the tables of
''' xSPAN.mdlCommon, not copies: both readers fill one set and both calculations read it (xHawkEyeServer
''' MDIRiskPert.HelpMenuAndMenuRights enumerates xSPAN.mdlCommon.g_htRiskArrays and reads its entries as this module's
''' RAD). The structures themselves are xSPAN.mdlCommon.RAD, ContractDetails and StrikePrices.
''' </summary>
Public Module mdlFNORMS
    Public ReadOnly Property htContractDetails() As Hashtable
        Get
            Return xSPAN.mdlCommon.g_htContractDetails
        End Get
    End Property

    Public ReadOnly Property htRiskArrays() As Hashtable
        Get
            Return xSPAN.mdlCommon.g_htRiskArrays
        End Get
    End Property

    Public ReadOnly Property htStrikePrices() As Hashtable
        Get
            Return xSPAN.mdlCommon.g_htStrikePrices
        End Get
    End Property

    Public Function GetMax(ByVal a() As Single) As Single
        Return xSPAN.mdlSPAN.GetMax(a)
    End Function
End Module
