Imports xHawkEyeStructures.Custom

''' <summary>
''' Entry point of the xHawkEyeServer SPANNEW reader (NSE gold, BSE commodities, PS04 files) into the one SPAN
''' calculation, xSPAN.mdlSPAN.CalcSpanExp.
''' </summary>
Public Module mdlSPANNEW
    Public Enum eProdType
        Self = 0
    End Enum

    ''' <summary>The connection string of the SPAN calculation (xSPAN.mdlCommon.g_sSpanConnStr).</summary>
    Public Property g_sConnStr() As String
        Get
            Return xSPAN.mdlCommon.g_sSpanConnStr
        End Get
        Set(ByVal value As String)
            xSPAN.mdlCommon.g_sSpanConnStr = value
        End Set
    End Property

    ''' <summary>
    ''' Recalculates and (bUpdateDB) saves the margins of segment seg, or of the segment code sSegCode
    ''' when one is given ("M", "MTM": xHawkEyeServer SPANNEW.UpdatePS04SPANExp), for one client or (sClientCode
    ''' "") all. NSE and BSE commodities go to SPANExposureMgnNew (xHawkEyeServer SpanFile.UpdateAllPS03SPANExp).
    ''' </summary>
    Public Sub CalcSpanExp(ByVal seg As ExchSegment, ByVal bUpdateDB As Boolean, ByVal bLastRate As Boolean, ByVal sClientCode As String, _
                           ByVal iDealerID As Integer, ByVal eProd As eProdType, ByVal sSegCode As String)
        Try
            If sSegCode = "" Then
                Select Case seg
                    Case ExchSegment.NSEComm : sSegCode = "NG"
                    Case ExchSegment.BSEComm : sSegCode = "BM"
                    Case ExchSegment.MCXComm : sSegCode = "M"
                    Case ExchSegment.NCDEXComm : sSegCode = "E"
                    Case Else
                        xSPAN.mdlSPAN.CalcSpanExp(bUpdateDB, bLastRate, seg)
                        Exit Sub
                End Select
            End If
            xSPAN.mdlSPAN.CalcSpanExp(sSegCode, bUpdateDB, bLastRate, sClientCode)
        Catch ex As Exception
            ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>Recalculates and saves segment seg; bLastRate values futures at the last rate (xHawkEyeServer SpanFile.UpdateAllPS03SPANExp).</summary>
    Public Sub CalcSpanExp(ByVal seg As ExchSegment, ByVal bLastRate As Boolean)
        CalcSpanExp(seg, True, bLastRate, "", 0, eProdType.Self, "")
    End Sub
End Module
