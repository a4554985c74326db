' Loads exchange scrip master files into a database through one shared clsMasterUpdates instance.
' Each StartMASTERUPDATE* function creates that instance on first use, then sets a connection
' string, an exchange code pair, a file path and a key, and returns what UpdateMaster reports, or
' False if anything throws. The ProcessScripMasterUpdate* dispatchers turn a segment number, and
' for some segments a file type caption, into a call to one of those functions. While a load runs,
' the instance raises start, increment, end and error events, which the handlers at the bottom
' pass on to the import form when it is open. GetExchDetails turns a code pair into a readable
' label for the generic error message.
Imports ClassLibrary
Imports System.Xml.XPath
Imports xHawkEyeStructures.Custom
Public Module mdlCommon
    ''' <summary>
    ''' Fallback connection string. Each Start function uses it when its own sConStr argument is
    ''' empty, and every dispatcher passes it explicitly, so it must be set before any import
    ''' begins.
    ''' </summary>
    Public g_sScripConnStr As String
    ''' <summary>
    ''' Import form that receives progress and error notifications. Every handler checks it for
    ''' Nothing and IsDisposed before calling it, so leaving it unset or closed just drops the
    ''' notifications.
    ''' </summary>
    Public g_ofrmMastImport As frmMasterImport
    ''' <summary>
    ''' One loader shared by every Start function in this module. It is declared WithEvents so the
    ''' Handles clauses below attach to whatever instance is stored here. It is reused across calls,
    ''' so each function sets only the properties it names, and it cannot reset anything it leaves
    ''' out.
    ''' </summary>
    Private WithEvents objMasterUpdates As clsMasterUpdates

    ''' <summary>
    ''' Sets up the shared loader with the codes N and C, which GetExchDetails labels NSE CASH, and
    ''' runs it. If a setter or UpdateMaster throws, the exception is logged and the function falls
    ''' off its end, so the caller gets the Boolean default False. Every Start function below
    ''' follows this same shape.
    ''' </summary>
    Public Function StartMASTERUPDATENC(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            ' The instance is created once, on the first call to any Start function in the module,
            ' and later calls reuse it.
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                ' In Visual Basic a Nothing string compares equal to "", so both an omitted and a
                ' Nothing argument fall back to g_sScripConnStr.
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "N"
                .ExchType = "C"
                .FileNamePath = sPath
                .Key = sKey
                ' The default is applied after the assignment above, so an empty or Nothing path
                ' ends up as <startup folder>\Masters\security.txt.
                If sPath = "" Then
                    .FileNamePath = Application.StartupPath & "\Masters\security.txt"
                End If
                ' The result of UpdateMaster is returned unchanged. This function adds no check of
                ' its own beyond the exception catch.
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Uses the codes DG and G. GetExchDetails has no case for DG, so the generic error message
    ''' names this load as DG:G.
    ''' </summary>
    Public Function StartMASTERUPDATEDGCX(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "DG"
                .ExchType = "G"
                .FileNamePath = sPath
                .Key = sKey
                If sPath = "" Then
                    ' Unlike the file defaults used elsewhere, an empty path here becomes the
                    ' Masters folder itself, with no trailing separator.
                    .FileNamePath = Application.StartupPath & "\Masters"
                End If
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Uses the codes N and D, which GetExchDetails labels NSE F&amp;O. An empty path defaults to
    ''' Masters\contract.txt.
    ''' </summary>
    Public Function StartMASTERUPDATENFO(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "N"
                .ExchType = "D"
                .FileNamePath = sPath
                .Key = sKey
                If sPath = "" Then
                    .FileNamePath = Application.StartupPath & "\Masters\contract.txt"
                End If
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Uses Exch N with the two-letter ExchType UD. GetExchDetails only matches a single U under N,
    ''' so its label for this pair stays the raw N:UD.
    ''' </summary>
    Public Function StartMASTERUPDATENCU(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "N"
                .ExchType = "UD" ' nse currency
                .FileNamePath = sPath
                ' The path default is applied before Key is set. Neither assignment reads the
                ' other, so this order has the same effect as in the other loaders.
                If sPath = "" Then
                    .FileNamePath = Application.StartupPath & "\Masters\cd_contract.txt"
                End If
                .Key = sKey
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Shares the default file SCRIP.MAS with StartMASTERUPDATEBCNew. The two calls differ only in
    ''' ExchType, C here and N there.
    ''' </summary>
    Public Function StartMASTERUPDATEBC(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "B"
                .ExchType = "C"
                .FileNamePath = sPath
                If sPath = "" Then
                    .FileNamePath = Application.StartupPath & "\Masters\SCRIP.MAS"
                End If
                .Key = sKey
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Uses the codes B and N. GetExchDetails has no N case under B, so this load is labelled B:N.
    ''' </summary>
    Public Function StartMASTERUPDATEBCNew(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "B"
                .ExchType = "N"
                .FileNamePath = sPath
                .Key = sKey
                If sPath = "" Then
                    .FileNamePath = Application.StartupPath & "\Masters\SCRIP.MAS"
                End If
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Uses the codes B and D, labelled BSE Detail. It shares the default file SCRIPDET.MAS with
    ''' StartMASTERUPDATEISIN, and only ExchType tells the two calls apart.
    ''' </summary>
    Public Function StartMASTERUPDATEBD(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "B"
                .ExchType = "D"
                .FileNamePath = sPath
                .Key = sKey
                If sPath = "" Then
                    .FileNamePath = Application.StartupPath & "\Masters\SCRIPDET.MAS"
                End If
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    Public Function StartMASTERUPDATEISIN(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "B"
                .ExchType = "I"
                .FileNamePath = sPath
                .Key = sKey
                If sPath = "" Then
                    .FileNamePath = Application.StartupPath & "\Masters\SCRIPDET.MAS"
                End If
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' Uses the codes B and F with default file SERIES_D.MAS. No label matches this pair, so
    ''' GetExchDetails returns B:F.
    ''' </summary>
    Public Function StartMASTERUPDATEBF(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "B"
                .ExchType = "F"
                .FileNamePath = sPath
                .Key = sKey
                If sPath = "" Then
                    .FileNamePath = Application.StartupPath & "\Masters\SERIES_D.MAS"
                End If
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' Uses the codes B and O, labelled BSE Contract Master. The default file name carries the
    ''' current date.
    ''' </summary>
    Public Function StartMASTERUPDATEBCO(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "B"
                .ExchType = "O"
                .FileNamePath = sPath
                .Key = sKey
                If sPath = "" Then
                    ' ddMMyy yields six digits, two each for day, month and two-digit year of the
                    ' local clock. The default name therefore changes at midnight, and a file
                    ' stamped with another day is not picked up unless its path is passed in.
                    .FileNamePath = Application.StartupPath & "\Masters\CO" & Now.ToString("ddMMyy") & ".csv"
                End If
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' The file argument is required and has no default here, so an empty value reaches the loader
    ''' as an empty path. GetExchDetails checks only Exch for I, so any ExchType gives the ICEX
    ''' Commodities label.
    ''' </summary>
    Public Function StartMASTERUPDATEIM(ByVal sFile As String, Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "I"
                .ExchType = "M"
                .FileNamePath = sFile
                .Key = sKey
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Uses the codes M and X, labelled MCX Commodities. An empty path defaults to
    ''' Masters\ContractMaster.csv.
    ''' </summary>
    Public Function StartMASTERUPDATEMX(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "M"
                .ExchType = "X"
                .FileNamePath = sPath
                .Key = sKey
                If sPath = "" Then
                    .FileNamePath = Application.StartupPath & "\Masters\ContractMaster.csv"
                End If
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' Uses the codes M and P, labelled MCX Commodities Scrip Bcp. The default file is the .bcp
    ''' form of ContractMaster instead of the .csv that StartMASTERUPDATEMX uses.
    ''' </summary>
    Public Function StartMASTERUPDATEMXB(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "M"
                .ExchType = "P"
                .FileNamePath = sPath
                .Key = sKey
                If sPath = "" Then
                    .FileNamePath = Application.StartupPath & "\Masters\ContractMaster.bcp"
                End If
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Uses the codes M and U, labelled MCX Currency. It has the same default file,
    ''' ContractMasterCU.csv, as StartMASTERUPDATEBSESX, so only the Exch code differs between them.
    ''' </summary>
    Public Function StartMASTERUPDATEMU(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "M"
                .ExchType = "U"
                .FileNamePath = sPath
                .Key = sKey
                If sPath = "" Then
                    .FileNamePath = Application.StartupPath & "\Masters\ContractMasterCU.csv"
                End If
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Uses the codes N and X, labelled NCDEX Commodities. An empty path becomes the Masters folder
    ''' with a trailing backslash, not a specific file.
    ''' </summary>
    Public Function StartMASTERUPDATENX(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "N"
                .ExchType = "X"
                .FileNamePath = sPath
                .Key = sKey
                If sPath = "" Then
                    .FileNamePath = Application.StartupPath & "\Masters\"
                End If
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Uses the codes N and S, labelled NSEL Master. Like StartMASTERUPDATENX, an empty path
    ''' defaults to the Masters folder with a trailing backslash.
    ''' </summary>
    Public Function StartMASTERUPDATENSEL(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "N"
                .ExchType = "S"
                .FileNamePath = sPath
                .Key = sKey
                If sPath = "" Then
                    .FileNamePath = Application.StartupPath & "\Masters\"
                End If
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' Uses the codes B and U, labelled BSE Currency. It reads the same default
    ''' ContractMasterCU.csv as StartMASTERUPDATEMU, but with Exch B instead of M.
    ''' </summary>
    Public Function StartMASTERUPDATEBSESX(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "B"
                .ExchType = "U"
                .FileNamePath = sPath
                .Key = sKey
                If sPath = "" Then
                    .FileNamePath = Application.StartupPath & "\Masters\ContractMasterCU.csv"
                End If
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds a display label for an exchange code pair. It starts from the raw form Exch:ExchType
    ''' and replaces it only when a nested case matches, so an unknown pair still gives printable
    ''' text. For example, (N, D) gives " NSE F&amp;O " with its padding spaces, while (B, F) stays
    ''' B:F.
    ''' </summary>
    Public Function GetExchDetails(ByVal Exch As String, ByVal ExchType As String) As String
        Dim sRetVal As String
        sRetVal = Exch & ":" & ExchType
        Try
            Select Case Exch
                Case "N"
                    Select Case ExchType
                        Case "C"
                            sRetVal = " NSE CASH "
                        Case "D"
                            sRetVal = " NSE F&O "
                        Case "U"
                            sRetVal = " NSE Currency "
                        Case "X"
                            sRetVal = "NCDEX Commodities"
                        Case "S"
                            sRetVal = "NSEL Master"
                        Case "M"
                            sRetVal = "NSE Commodity Master"
                    End Select
                Case "B"
                    Select Case ExchType
                        Case "C"
                            sRetVal = " BSE CASH "
                        Case "D"
                            sRetVal = " BSE Detail "
                        Case "U"
                            sRetVal = " BSE Currency "
                        Case "O"
                            sRetVal = " BSE Contract Master"
                    End Select
                Case "M"
                    Select Case ExchType
                        Case "X"
                            sRetVal = " MCX Commodities"
                        Case "U"
                            sRetVal = " MCX Currency "
                        Case "C"
                            sRetVal = " MCX-SX Cash "
                        Case "D"
                            sRetVal = " MCX-SX FNO "
                        Case "P"
                            sRetVal = " MCX Commodities Scrip Bcp"
                    End Select
                Case "I"
                    sRetVal = " ICEX Commodities "
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try

        ' The padding spaces in several labels are kept, so callers that concatenate the label get
        ' doubled spaces, as in the error message below.
        Return sRetVal

    End Function
    ''' <summary>
    ''' Uses the codes M and C, labelled MCX-SX Cash. There is no path default, so an empty sPath
    ''' goes to the loader as it is.
    ''' </summary>
    Public Function StartMASTERUPDATEMCXSXCASH(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "M"
                .ExchType = "C"
                .FileNamePath = sPath
                .Key = sKey
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Uses the codes M and D, labelled MCX-SX FNO. Like the cash variant, it supplies no default
    ''' path.
    ''' </summary>
    Public Function StartMASTERUPDATEMCXSXFNO(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "M"
                .ExchType = "D"
                .FileNamePath = sPath
                .Key = sKey
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' A generic loader that sets seg instead of Exch and ExchType. It leaves those two properties
    ''' untouched, so the shared instance keeps whatever codes an earlier call stored. The other
    ''' Start functions never assign seg, so the value set here stays on the instance for later
    ''' calls as well.
    ''' </summary>
    Public Function StartMASTERUPDATE(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "", Optional ByVal iSeg As ExchSegment = 0) As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .FileNamePath = sPath
                ' iSeg defaults to 0 when omitted. The dispatcher passes its own segment number
                ' here, converted to ExchSegment.
                .seg = iSeg
                .Key = sKey
                If sPath = "" Then
                    ' Shares the default co_contract.txt with StartMASTERUPDATENSEComm.
                    .FileNamePath = Application.StartupPath & "\Masters\co_contract.txt"
                End If
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Uses the codes N and M, labelled NSE Commodity Master, with default file co_contract.txt.
    ''' </summary>
    Public Function StartMASTERUPDATENSEComm(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "N"
                .ExchType = "M"
                .FileNamePath = sPath
                .Key = sKey
                If sPath = "" Then
                    .FileNamePath = Application.StartupPath & "\Masters\co_contract.txt"
                End If
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Uses the codes B and M, which have no label and read as B:M. It builds the same date-stamped
    ''' CO file name as StartMASTERUPDATEBCO, so only ExchType, M against O, differs.
    ''' </summary>
    Public Function StartMASTERUPDATEBSEComm(Optional ByVal sPath As String = "", Optional ByVal sConStr As String = "", Optional ByVal sKey As String = "") As Boolean
        Try
            If IsNothing(objMasterUpdates) = True Then
                objMasterUpdates = New clsMasterUpdates
            End If
            With objMasterUpdates
                If sConStr = "" Then
                    .ConnectionString = g_sScripConnStr
                Else
                    .ConnectionString = sConStr
                End If
                .Exch = "B"
                .ExchType = "M"
                .FileNamePath = sPath
                .Key = sKey
                If sPath = "" Then
                    .FileNamePath = Application.StartupPath & "\Masters\CO" & Now.ToString("ddMMyy") & ".csv"
                End If
                Return .UpdateMaster()
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Handles the loader's error event. An empty message is replaced by generic text built from
    ''' GetExchDetails; for example, B and C give "Error in Updating Master for  BSE CASH " with a
    ''' doubled space. Otherwise the loader's own text is shown. MsgBox is modal, so the form hears
    ''' about the error only after the user closes the box. Seg and sKey are received but not passed
    ''' on.
    ''' </summary>
    Private Sub oclsMasterUpdates_ErrorUpdatingMaster(ByVal Seg As ExchSegment, ByVal Exch As String, ByVal ExchType As String, ByVal sKey As String, ByVal sMsg As String) Handles objMasterUpdates.ErrorUpdatingMaster
        Try
            If sMsg = "" Then
                MsgBox(" Error in Updating Master for " & GetExchDetails(Exch, ExchType))
            Else
                MsgBox(sMsg)
            End If
            ' The empty Then branch is deliberate: the form is called only when it exists and has
            ' not been disposed.
            If g_ofrmMastImport Is Nothing OrElse g_ofrmMastImport.IsDisposed = True Then
            Else
                g_ofrmMastImport.OnMstUpdErr(Exch, ExchType)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the loader's approximate record count to the form when a load starts, together with
    ''' the code pair, so the form can size its progress display.
    ''' </summary>
    Private Sub objMasterUpdates_StartProcess(ByVal Seg As ExchSegment, ByVal Exch As String, ByVal ExchType As String, ByVal sKey As String, ByVal iApproxRecs As Long) Handles objMasterUpdates.StartProcess
        Try
            If g_ofrmMastImport Is Nothing OrElse g_ofrmMastImport.IsDisposed = True Then
            Else
                g_ofrmMastImport.OnUpdationStart(iApproxRecs, Exch, ExchType)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Passes only nVal and the code pair to the form. iTotRecs arrives with the event but is not
    ''' forwarded, so the form relies on the count it got at start.
    ''' </summary>
    Private Sub objMasterUpdates_IncrementCounter(ByVal Seg As ExchSegment, ByVal Exch As String, ByVal ExchType As String, ByVal sKey As String, ByVal nVal As Long, ByVal iTotRecs As Long) Handles objMasterUpdates.Increment
        Try
            If g_ofrmMastImport Is Nothing OrElse g_ofrmMastImport.IsDisposed = True Then
            Else
                g_ofrmMastImport.IncrPrgBar(nVal, Exch, ExchType)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Tells the form a load has finished, using the same liveness check as the other handlers.
    ''' </summary>
    Private Sub objMasterUpdates_UpdatingMasterComplete(ByVal Seg As ExchSegment, ByVal Exch As String, ByVal ExchType As String, ByVal sKey As String) Handles objMasterUpdates.EndProcess
        Try
            If g_ofrmMastImport Is Nothing OrElse g_ofrmMastImport.IsDisposed = True Then
            Else
                g_ofrmMastImport.OnUpdationEnd(Exch, ExchType)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a segment number to a loader. Only segment 0 passes sKey; every other branch omits it,
    ''' so those loaders receive an empty Key. Any exception inside a loader is already turned into
    ''' False there.
    ''' </summary>
    Public Function ProcessScripMasterUpdateold(ByVal iSeg As Integer, ByVal FullFilePath As String, ByVal sFileType As String, Optional ByVal sKey As String = "") As Boolean
        Dim bRetVal As Boolean
        Try
            Select Case iSeg
                Case 1
                    ' Captions are compared exactly. The first one has a space before its closing
                    ' parenthesis, so it is not the caption accepted in that slot by the other two
                    ' dispatchers.
                    If sFileType = "ScripMaster Upload (BSE CASH )" OrElse sFileType = "ScripMaster BSE CASH" Then
                        bRetVal = StartMASTERUPDATEBC(FullFilePath, g_sScripConnStr)
                    ElseIf sFileType = "ScripMaster Upload (BSE CASH DETAILS )" OrElse sFileType = "ScripMaster BSE CASH Details" Then
                        bRetVal = StartMASTERUPDATEBD(FullFilePath, g_sScripConnStr)
                    Else : bRetVal = False
                    End If
                Case 0
                    bRetVal = StartMASTERUPDATENC(FullFilePath, g_sScripConnStr, sKey)
                Case 2
                    bRetVal = StartMASTERUPDATENFO(FullFilePath, g_sScripConnStr)
                Case 3
                    bRetVal = StartMASTERUPDATENCU(FullFilePath, g_sScripConnStr)
                Case 5
                    bRetVal = StartMASTERUPDATEMU(FullFilePath, g_sScripConnStr)
                Case 4
                    bRetVal = StartMASTERUPDATEMX(FullFilePath, g_sScripConnStr)
                Case 6
                    bRetVal = StartMASTERUPDATENX(FullFilePath, g_sScripConnStr)
                Case 7
                    bRetVal = StartMASTERUPDATEIM(FullFilePath, g_sScripConnStr)

                ' Unlisted numbers, for example 8, show a modal message box and return False.
                Case Else
                    MsgBox("Invalid Option")
                    bRetVal = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bRetVal
    End Function
    ''' <summary>
    ''' Same mapping as above, extended with segments 16 and 8. It passes sKey on every branch
    ''' except those two, whose loaders get an empty Key.
    ''' </summary>
    Public Function ProcessScripMasterUpdatefromxHawkeyeMaster(ByVal iSeg As Integer, ByVal FullFilePath As String, ByVal sFileType As String, Optional ByVal sKey As String = "") As Boolean
        Dim bRetVal As Boolean
        Try
            Select Case iSeg
                Case 1
                    ' Accepts three exact captions for the cash master, and three more below for
                    ' the detail master. Any other caption returns False without a message box,
                    ' unlike an unknown segment.
                    If sFileType = "ScripMaster Upload (BSE CASH)" OrElse sFileType = "ScripMaster BSE CASH" OrElse sFileType = "SCRIPMASTER (BSE CASH)" Then
                        bRetVal = StartMASTERUPDATEBC(FullFilePath, g_sScripConnStr, sKey)
                    ElseIf sFileType = "ScripMaster Upload (BSE CASH DETAILS )" OrElse sFileType = "ScripMaster BSE CASH Details" OrElse sFileType = "SCRIPMASTER DETAIL (BSE CASH)" Then
                        bRetVal = StartMASTERUPDATEBD(FullFilePath, g_sScripConnStr, sKey)
                    Else : bRetVal = False
                    End If
                Case 0
                    bRetVal = StartMASTERUPDATENC(FullFilePath, g_sScripConnStr, sKey)
                Case 2
                    bRetVal = StartMASTERUPDATENFO(FullFilePath, g_sScripConnStr, sKey)
                Case 3
                    bRetVal = StartMASTERUPDATENCU(FullFilePath, g_sScripConnStr, sKey)
                Case 5
                    bRetVal = StartMASTERUPDATEMU(FullFilePath, g_sScripConnStr, sKey)
                Case 4
                    bRetVal = StartMASTERUPDATEMX(FullFilePath, g_sScripConnStr, sKey)
                Case 6
                    bRetVal = StartMASTERUPDATENX(FullFilePath, g_sScripConnStr, sKey)
                Case 7
                    bRetVal = StartMASTERUPDATEIM(FullFilePath, g_sScripConnStr, sKey)
                Case 16
                    bRetVal = StartMASTERUPDATEBSESX(FullFilePath, g_sScripConnStr)
                Case 8
                    bRetVal = StartMASTERUPDATEBCO(FullFilePath, g_sScripConnStr)
                Case Else
                    MsgBox("Invalid Option")
                    bRetVal = False
            End Select
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return bRetVal
    End Function

    ''' <summary>
    ''' Current dispatcher. Branches that Return pass the loader's result back.
    ''' </summary>
    Public Function ProcessScripMasterUpdate(ByVal iSeg As Integer, ByVal FullFilePath As String, ByVal sFileType As String, Optional ByVal sKey As String = "") As Boolean
        ' Every branch of the Select returns directly. bRetVal therefore matters only when an
        ' exception escapes the dispatch itself, in which case it still holds its default False.
        Dim bRetVal As Boolean
        Try
            Select Case iSeg
                Case 1
                    ' "BSE Cash Master".ToUpper is "BSE CASH MASTER", and sFileType is not
                    ' uppercased in this branch. That caption therefore matches only when the
                    ' caller already sends it in capitals; the other captions here must match
                    ' exactly as written.
                    If sFileType = "BSE Cash Master".ToUpper OrElse sFileType = "ScripMaster Upload (BSE CASH)" OrElse sFileType = "ScripMaster BSE CASH" OrElse sFileType = "SCRIPMASTER (BSE CASH)" Then
                        Return StartMASTERUPDATEBC(FullFilePath, g_sScripConnStr, sKey)
                    ElseIf sFileType = "ScripMaster Upload (BSE CASH DETAILS )" OrElse sFileType = "ScripMaster BSE CASH Details" OrElse sFileType = "SCRIPMASTER DETAIL (BSE CASH)" Then
                        Return StartMASTERUPDATEBD(FullFilePath, g_sScripConnStr, sKey)
                    ElseIf sFileType = "BSE ISIN Master".ToUpper Then
                        Return StartMASTERUPDATEISIN(FullFilePath, g_sScripConnStr, sKey)
                    ElseIf sFileType = "BSE CASH MASTER New".ToUpper Then
                        Return StartMASTERUPDATEBCNew(FullFilePath, g_sScripConnStr, sKey)
                    Else
                        Return False
                    End If
                Case 8
                    ' Both sides are uppercased, so any letter case of the caption matches. A
                    ' Nothing sFileType throws here, and the catch below logs it and returns
                    ' False.
                    If sFileType.ToUpper = "BSE Derivatives Master".ToUpper Then
                        Return StartMASTERUPDATEBCO(FullFilePath, g_sScripConnStr, sKey)
                    Else
                        Return False
                    End If
                ' Cases 15, 10, 13 and 14 return the loader result.
                Case 15
                    Return StartMASTERUPDATEDGCX(FullFilePath, g_sScripConnStr, sKey)
                Case 0
                    Return StartMASTERUPDATENC(FullFilePath, g_sScripConnStr, sKey)
                Case 2
                    Return StartMASTERUPDATENFO(FullFilePath, g_sScripConnStr, sKey)
                Case 3
                    Return StartMASTERUPDATENCU(FullFilePath, g_sScripConnStr, sKey)
                Case 5
                    Return StartMASTERUPDATEMU(FullFilePath, g_sScripConnStr, sKey)
                Case 4
                    Return StartMASTERUPDATEMX(FullFilePath, g_sScripConnStr, sKey)
                Case 6
                    Return StartMASTERUPDATENX(FullFilePath, g_sScripConnStr, sKey)
                Case 7
                    Return StartMASTERUPDATEIM(FullFilePath, g_sScripConnStr, sKey)
                Case 10
                    Return StartMASTERUPDATENSEL(FullFilePath, g_sScripConnStr, sKey)
                Case 13
                    Return StartMASTERUPDATEMCXSXCASH(FullFilePath, g_sScripConnStr, sKey)
                Case 14
                    Return StartMASTERUPDATEMCXSXFNO(FullFilePath, g_sScripConnStr, sKey)
                Case 16
                    Return StartMASTERUPDATEBSESX(FullFilePath, g_sScripConnStr, sKey)
                Case 17
                    ' Segments 17 and 18 both use the generic loader and pass the segment number
                    ' itself as its ExchSegment. The loader's seg becomes 17 or 18, and the
                    ' default file is the same for both.
                    Return StartMASTERUPDATE(FullFilePath, g_sScripConnStr, sKey, iSeg)
                Case 18
                    Return StartMASTERUPDATE(FullFilePath, g_sScripConnStr, sKey, iSeg)
                ' Numbers with no case, such as 9, 11 or 12, show a modal message box and return
                ' False.
                Case Else
                    MsgBox("Invalid Option")
                    Return False
            End Select
            bRetVal = True
        Catch ex As Exception
            ' Failures inside the Start functions are caught there, so this catch sees only errors
            ' raised by the dispatch itself, such as the Nothing caption in segment 8.
            ErrorLog(ex)
        End Try
        ' After a caught exception the function returns False, because nothing above assigned
        ' bRetVal before the throw.
        Return bRetVal
    End Function
End Module
