' Fetches commodity and currency client positions, client-wise trades, a combined all-segment
' report and terminal summaries by running stored procedures through clsADO and returning the
' outcome as a FuncResponse. Every public function follows the same path: it picks a procedure
' name, usually from the request's trimmed Segment, builds a new command, adds input parameters
' from the ClientPosnRequest, runs it against ConnectionString and turns the resulting DataTable
' into a status and a message. A table with at least one row sets bStatus True with an empty Msg.
' An empty table or a Nothing result leaves bStatus False with a message naming the segment. The
' position methods wrap the table in stClientDetails.dtClientData, while the trade and summary
' methods put the DataTable itself into oRetObject, so callers must cast according to which method
' they called. Exceptions are passed to ErrorLog and come back as a failed response instead of
' propagating.
Option Strict Off
Imports System.Data.SqlClient

Imports ClassLibrary
Imports xHawkEyeStructures.mdlStructures

Partial Public Class clsBusLogic
    Inherits clsLimit

    ''' <summary>
    ''' Returns beginning-of-day client positions for one segment. The segment key chooses both the
    ''' stored procedure and the label in sMessage, and that label is built into every failure
    ''' message this method returns.
    ''' </summary>
    Public Function GetCommodityClPosnBod(ByVal stReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse

        Dim oError As ClassLibrary.mdlStructure.FuncResponse
        Dim oRetrieve As ClassLibrary.clsADO
        Dim oClientPosition As stClientDetails

        Dim sSPName As String
        Dim dt As DataTable
        ' Starts as "" so the Catch block can still build its message when the exception comes
        ' before any segment branch has assigned a label; the message then reads " Failed to
        ' Process get  Client Position details." with a doubled space.
        Dim sMessage As String = ""

        Try

            oError = New ClassLibrary.mdlStructure.FuncResponse
            oRetrieve = New ClassLibrary.clsADO
            oClientPosition = New stClientDetails
            sSPName = ""

            ' Segment is trimmed before each comparison, so " MCX " matches "MCX". The keys are
            ' tested in order and the first match wins. A key that matches none of them leaves
            ' sSPName as the empty string assigned above and sMessage empty.
            If stReq.Segment.Trim = "MCX" Then
                sSPName = g_SP_Proc_MCXClientPosnBod
                sMessage = "MCX"
            ElseIf stReq.Segment.Trim = "NCDEX" Then
                sSPName = g_SP_Proc_NCDEXClientPosnBod
                sMessage = "NCDEX"
            ElseIf stReq.Segment.Trim = "MXU" Then
                sSPName = g_SP_Proc_MCXCurrencyClientPosnBod
                sMessage = "MCX Currency"
            ElseIf stReq.Segment.Trim = "NSE-SX" Then
                ' NSE-SX and MCX-SX use literal procedure names, while the other branches take
                ' theirs from g_SP_ globals. Renaming either procedure therefore means editing
                ' this text directly.
                sSPName = "Proc_CSS_CUClientPosnBod"
                sMessage = "NSE-SX Currency"
            ElseIf stReq.Segment.Trim = "MCX-SX" Then
                sSPName = "Proc_CSS_MCXCurrencyClientPosnBod"
                sMessage = "MCX-SX Currency"
            ElseIf stReq.Segment.Trim = "DGCX" Then
                sSPName = g_SP_Proc_DGCXClientPosnBod
                sMessage = "DG"
            ElseIf stReq.Segment.Trim = "UCX" Then
                sSPName = g_SP_Proc_UCXClientPosnBod
                sMessage = "UCX"
            ElseIf stReq.Segment.Trim = "MCXBR" Then
                sSPName = g_SP_Proc_MCXBRClientPosnBod
                sMessage = "MCX Branch Wise"
            ElseIf stReq.Segment.Trim = "Ipsta" Then
                sSPName = g_SP_Proc_IpstaClientPositionData
                sMessage = "Ipsta"
            End If


            ' The command is built first and the parameters are added afterwards; every method in
            ' this class keeps that order.
            oRetrieve.BuildNewSQLCommand(sSPName)

            ' Only DGCX sends the extra @GroupBy (Filter, typed Int) and @Exch (ScripName)
            ' parameters, and it adds them ahead of the two common parameters. Every other
            ' segment's procedure receives only @ClientCode and @LoginID.
            If stReq.Segment.Trim = "DGCX" Then
                oRetrieve.AddParameterToSQLCommand(SqlDbType.Int, "@GroupBy", stReq.Filter, ParameterDirection.Input)
                oRetrieve.AddParameterToSQLCommand(SqlDbType.VarChar, "@Exch", stReq.ScripName, ParameterDirection.Input)
            End If

            ' ClientCode and LoginID are trimmed before they are sent. Calling Trim on a Nothing
            ' string raises an exception, so a request without either value ends in the Catch
            ' block and not in the not-found message.
            oRetrieve.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            oRetrieve.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            dt = oRetrieve.GetDataTableFromSP(ConnectionString)

            ' Status starts False and is raised only when rows come back. Both the empty-table
            ' branch and the Nothing branch therefore report failure and differ only in their
            ' message.
            oError.bStatus = False

            If Not IsNothing(dt) Then
                ' Example: Segment "NCDEX" that returns zero rows gives bStatus False and Msg "
                ' NCDEX Client Position Data With BOD Not found ", with the leading and trailing
                ' spaces kept.
                If dt.Rows.Count >= 1 Then
                    oError.bStatus = True
                    oError.Msg = ""
                    ' The table is wrapped in an stClientDetails rather than returned bare, so
                    ' callers read dtClientData from oRetObject.
                    oClientPosition.dtClientData = dt

                    oError.oRetObject = oClientPosition
                Else
                    oError.Msg = " " & sMessage.Trim & " Client Position Data With BOD Not found "
                End If
            Else
                ' A Nothing table from GetDataTableFromSP is reported as "Unable to get", separate
                ' from the "Not found" text used for a table with no rows.
                oError.Msg = " Unable to get " & sMessage.Trim & " Client Position Details."
            End If

            Return oError

        Catch ex As Exception
            ' The exception is logged and then replaced by a fresh failed response, so the caller
            ' sees only bStatus False and a generic message, never the exception itself.
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {
                .bStatus = False,
                .Msg = " Failed to Process get " & sMessage.Trim & " Client Position details."
            }
        End Try
    End Function

    ''' <summary>
    ''' Offline counterpart of GetCommodityClPosnBod, with the same flow and messages. Every
    ''' procedure name is a literal ending in "offline", there is no Ipsta branch, and no segment
    ''' adds extra parameters.
    ''' </summary>
    Public Function GetCommodityClPosnBodoffline(ByVal stReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse

        Dim oError As ClassLibrary.mdlStructure.FuncResponse
        Dim oRetrieve As ClassLibrary.clsADO
        Dim oClientPosition As stClientDetails

        Dim sSPName As String
        Dim dt As DataTable
        Dim sMessage As String = ""

        Try

            oError = New ClassLibrary.mdlStructure.FuncResponse
            oRetrieve = New ClassLibrary.clsADO
            oClientPosition = New stClientDetails
            sSPName = ""

            If stReq.Segment.Trim = "MCX" Then
                sSPName = "Proc_MCXClientPosnBodoffline"
                sMessage = "MCX"
            ElseIf stReq.Segment.Trim = "NCDEX" Then
                sSPName = "Proc_NCDEXClientPosnBodoffline"
                sMessage = "NCDEX"
            ElseIf stReq.Segment.Trim = "MXU" Then
                sSPName = "Proc_MCXCurrencyClientPosnBodoffline"
                sMessage = "MCX Currency"
            ElseIf stReq.Segment.Trim = "NSE-SX" Then
                sSPName = "Proc_CSS_CUClientPosnBodoffline"
                sMessage = "NSE-SX Currency"
            ElseIf stReq.Segment.Trim = "MCX-SX" Then
                sSPName = "Proc_CSS_MCXCurrencyClientPosnBodoffline"
                sMessage = "MCX-SX Currency"
            ElseIf stReq.Segment.Trim = "DG" Then
                sSPName = "Proc_DGCXClientPosnBodoffline"
                sMessage = "DG"
            ElseIf stReq.Segment.Trim = "UCX" Then
                sSPName = "Proc_UCXClientPosnBodoffline"
                sMessage = "UCX"
            ElseIf stReq.Segment.Trim = "MCXBR" Then
                sSPName = "Proc_MCXBRClientPosnBodoffline"
                sMessage = "MCX Branch Wise"
            End If


            ' Only @ClientCode and @LoginID are sent for every segment, so the DG offline
            ' procedure gets no group or exchange parameters.
            oRetrieve.BuildNewSQLCommand(sSPName)


            oRetrieve.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            oRetrieve.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            dt = oRetrieve.GetDataTableFromSP(ConnectionString)

            oError.bStatus = False

            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    oError.bStatus = True
                    oError.Msg = ""
                    oClientPosition.dtClientData = dt

                    oError.oRetObject = oClientPosition
                Else
                    oError.Msg = " " & sMessage.Trim & " Client Position Data With BOD Not found "
                End If
            Else
                oError.Msg = " Unable to get " & sMessage.Trim & " Client Position Details."
            End If

            Return oError

        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {
                .bStatus = False,
                .Msg = " Failed to Process get " & sMessage.Trim & " Client Position details."
            }
        End Try
    End Function
    ''' <summary>
    ''' Runs one fixed procedure from g_SP_Proc_AllSegmentCombined and ignores Segment entirely.
    ''' sMessage is never assigned here, so it stays "" in every message.
    ''' </summary>
    Public Function GetAllSegmentCombined(ByVal stReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse

        Dim oError As ClassLibrary.mdlStructure.FuncResponse
        Dim oRetrieve As ClassLibrary.clsADO
        Dim oClientPosition As stClientDetails

        Dim sSPName As String
        Dim dt As DataTable
        Dim sMessage As String = ""

        Try

            oError = New ClassLibrary.mdlStructure.FuncResponse
            oRetrieve = New ClassLibrary.clsADO
            oClientPosition = New stClientDetails
            sSPName = ""

            ' sSPName is overwritten straight after being cleared; the procedure name does not
            ' depend on the request.
            sSPName = g_SP_Proc_AllSegmentCombined

            oRetrieve.BuildNewSQLCommand(sSPName)


            oRetrieve.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            oRetrieve.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            dt = oRetrieve.GetDataTableFromSP(ConnectionString)

            oError.bStatus = False

            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    oError.bStatus = True
                    oError.Msg = ""
                    oClientPosition.dtClientData = dt

                    oError.oRetObject = oClientPosition
                Else
                    ' With sMessage empty and no space before the literal, the not-found text
                    ' comes out as " All Segment combined Report Not found ".
                    oError.Msg = " " & sMessage.Trim & "All Segment combined Report Not found "
                End If
            Else
                ' The empty sMessage leaves a doubled space here: " Unable to get  combined Report
                ' Details."
                oError.Msg = " Unable to get " & sMessage.Trim & " combined Report Details."
            End If

            Return oError

        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {
                .bStatus = False,
                .Msg = " Failed to Process get " & sMessage.Trim & " Combined Report details."
            }
        End Try
    End Function

    ''' <summary>
    ''' MCX-only version of GetCommodityClPosnBod. It calls the same g_SP_Proc_MCXClientPosnBod
    ''' procedure and produces the same messages, but it recognises no other segment key.
    ''' </summary>
    Public Function GetNewCommodityClPosnBod(ByVal stReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse

        Dim oError As ClassLibrary.mdlStructure.FuncResponse
        Dim oRetrieve As ClassLibrary.clsADO
        Dim oClientPosition As stClientDetails

        Dim sSPName As String
        Dim dt As DataTable
        Dim sMessage As String = ""

        Try

            oError = New ClassLibrary.mdlStructure.FuncResponse
            oRetrieve = New ClassLibrary.clsADO
            oClientPosition = New stClientDetails
            sSPName = ""

            ' Any segment other than "MCX" leaves sSPName and sMessage empty before the command is
            ' built.
            If stReq.Segment.Trim = "MCX" Then
                sSPName = g_SP_Proc_MCXClientPosnBod
                sMessage = "MCX"
            End If


            oRetrieve.BuildNewSQLCommand(sSPName)

            oRetrieve.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            oRetrieve.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            dt = oRetrieve.GetDataTableFromSP(ConnectionString)

            oError.bStatus = False

            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    oError.bStatus = True
                    oError.Msg = ""
                    oClientPosition.dtClientData = dt

                    oError.oRetObject = oClientPosition
                Else
                    oError.Msg = " " & sMessage.Trim & " Client Position Data With BOD Not found "
                End If
            Else
                oError.Msg = " Unable to get " & sMessage.Trim & " Client Position Details."
            End If

            Return oError

        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {
                .bStatus = False,
                .Msg = " Failed to Process get " & sMessage.Trim & " Client Position details."
            }
        End Try
    End Function
    ''' <summary>
    ''' Position lookup using the g_SP_Proc_Fam procedures, limited to the MCX, NCDEX and MXU keys.
    ''' The result shape and messages match GetCommodityClPosnBod.
    ''' </summary>
    Public Function GetFamCommodityClPosnBod(ByVal stReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse

        Dim oError As ClassLibrary.mdlStructure.FuncResponse
        Dim oRetrieve As ClassLibrary.clsADO
        Dim oClientPosition As stClientDetails

        Dim sSPName As String
        Dim dt As DataTable
        Dim sMessage As String = ""

        Try

            oError = New ClassLibrary.mdlStructure.FuncResponse
            oRetrieve = New ClassLibrary.clsADO
            oClientPosition = New stClientDetails
            sSPName = ""


            If stReq.Segment.Trim = "MCX" Then
                sSPName = g_SP_Proc_FamMCXClientPosnBod
                sMessage = "MCX"
            ElseIf stReq.Segment.Trim = "NCDEX" Then
                sSPName = g_SP_Proc_FamNCDEXClientPosnBod
                sMessage = "NCDEX"
            ElseIf stReq.Segment.Trim = "MXU" Then
                sSPName = g_SP_Proc_FamMCXCurrencyClientPosnBod
                sMessage = "MCX Currency"
            End If


            ' Like the other position methods, this sends only @ClientCode and @LoginID whatever
            ' the segment.
            oRetrieve.BuildNewSQLCommand(sSPName)

            oRetrieve.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReq.ClientCode.Trim, ParameterDirection.Input)
            oRetrieve.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReq.LoginID.Trim, ParameterDirection.Input)
            dt = oRetrieve.GetDataTableFromSP(ConnectionString)

            oError.bStatus = False

            If Not IsNothing(dt) Then
                If dt.Rows.Count >= 1 Then
                    oError.bStatus = True
                    oError.Msg = ""
                    oClientPosition.dtClientData = dt

                    oError.oRetObject = oClientPosition
                Else
                    oError.Msg = " " & sMessage.Trim & " Client Position Data With BOD Not found "
                End If
            Else
                oError.Msg = " Unable to get " & sMessage.Trim & " Client Position Details."
            End If

            Return oError

        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {
                .bStatus = False,
                .Msg = " Failed to Process get " & sMessage.Trim & " Client Position details."
            }
        End Try
    End Function


    ''' <summary>
    ''' Returns client-wise trades for a segment. It recognises ICEX, SPOT, ACE and Ipsta, which the
    ''' position methods do not, and lacks NSE-SX, MCX-SX, DGCX, UCX and MCXBR; UCX trades come from
    ''' GetUCXClwiseTrades instead.
    ''' </summary>
    Public Function GetCommodityTrades(ByVal stReqStru As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse

        Dim oError As ClassLibrary.mdlStructure.FuncResponse
        Dim dtResults As DataTable
        Dim sSPName As String
        Dim oTrades As ClassLibrary.clsADO

        Dim sMessage As String = ""

        Try

            oError = New ClassLibrary.mdlStructure.FuncResponse
            ' Status is set False before the lookup, so every path that does not reach the
            ' row-count check returns a failed response.
            oError.bStatus = False
            sSPName = ""
            oTrades = New ClassLibrary.clsADO

            If stReqStru.Segment.Trim = "MCX" Then
                sSPName = g_SP_Proc_MCXClWiseTrades
                sMessage = "MCX"
            ElseIf stReqStru.Segment.Trim = "NCDEX" Then
                sSPName = g_SP_Proc_NCDEXClWiseTrades
                sMessage = "NCDEX"
            ElseIf stReqStru.Segment.Trim = "MXU" Then
                sSPName = g_SP_Proc_MCXCurrencyTrades
                sMessage = "MCX Currency"
            ElseIf stReqStru.Segment.Trim = "ICEX" Then
                sSPName = g_SP_Proc_ICEXClWiseTrades
                sMessage = "ICEX"
            ElseIf stReqStru.Segment.Trim = "SPOT" Then
                sSPName = g_SP_Proc_SPOTClWiseTrades
                sMessage = "SPOT"
            ElseIf stReqStru.Segment.Trim = "ACE" Then
                sSPName = g_SP_Proc_ACEClWiseTrades
                sMessage = "ACE"
            ElseIf stReqStru.Segment.Trim = "Ipsta" Then
                sSPName = g_SP_Proc_IpstaClWiseTrades
                sMessage = "Ipsta"
            End If

            ' The same two parameters, trimmed ClientCode and LoginID, are sent whichever trades
            ' procedure was chosen.
            oTrades.BuildNewSQLCommand(sSPName)
            oTrades.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReqStru.ClientCode.Trim, ParameterDirection.Input)
            oTrades.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReqStru.LoginID.Trim, ParameterDirection.Input)

            dtResults = oTrades.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dtResults) Then
                If dtResults.Rows.Count >= 1 Then
                    oError.Msg = ""
                    oError.bStatus = True
                    ' Unlike the position methods, the DataTable goes into oRetObject directly,
                    ' with no stClientDetails wrapper.
                    oError.oRetObject = dtResults
                Else
                    ' Example: Segment "ACE" with no rows gives " No ACE Trades Data found ".
                    oError.Msg = " No " & sMessage.Trim & " Trades Data found "
                End If
            Else
                oError.Msg = "Unable to process " & sMessage.Trim & " Trades Data"
            End If

            Return oError

        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {
                .bStatus = False,
                .Msg = "Failed to Process " & sMessage.Trim & " Trades Request"
            }

        End Try

    End Function

    ''' <summary>
    ''' UCX client-wise trades from the fixed g_SP_Proc_UCXlWiseTrades procedure. Segment is not
    ''' read, and the messages name UCX directly.
    ''' </summary>
    Public Function GetUCXClwiseTrades(ByVal stReqStru As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse

        Dim oError As ClassLibrary.mdlStructure.FuncResponse
        Dim dtResults As DataTable
        Dim sSPName As String
        Dim sMessage As String = ""
        Dim oTrades As ClassLibrary.clsADO

        Try

            oError = New ClassLibrary.mdlStructure.FuncResponse
            oError.bStatus = False
            sSPName = ""
            oTrades = New ClassLibrary.clsADO

            sSPName = g_SP_Proc_UCXlWiseTrades

            oTrades.BuildNewSQLCommand(sSPName)
            oTrades.AddParameterToSQLCommand(SqlDbType.VarChar, "@ClientCode", stReqStru.ClientCode.Trim, ParameterDirection.Input)
            oTrades.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReqStru.LoginID.Trim, ParameterDirection.Input)

            dtResults = oTrades.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dtResults) Then
                If dtResults.Rows.Count >= 1 Then
                    oError.Msg = ""
                    oError.bStatus = True
                    ' The raw DataTable is returned, the same shape as GetCommodityTrades.
                    oError.oRetObject = dtResults
                Else
                    oError.Msg = " No UCX Trades Data found "
                End If
            Else
                oError.Msg = "Unable to process UCX Trades Data"
            End If

            Return oError

        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {
                .bStatus = False,
                .Msg = "Failed to Process UCX Trades Request"
            }

        End Try

    End Function

    Public Function GetBanCommTrades(ByVal stReqStru As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse

        Dim oError As ClassLibrary.mdlStructure.FuncResponse
        Dim dtResults As DataTable
        Dim sSPName As String
        Dim oTrades As ClassLibrary.clsADO
        Dim sMessage As String = ""

        Try

            oError = New ClassLibrary.mdlStructure.FuncResponse
            oError.bStatus = False

            sSPName = ""

            oTrades = New ClassLibrary.clsADO

            sSPName = g_SP_Proc_BanCommTrades

            oTrades.BuildNewSQLCommand(sSPName)
            ' Here Filter, not the Segment string, selects the segment, so callers must put the
            ' numeric selector in Filter.
            oTrades.AddParameterToSQLCommand(SqlDbType.Int, "@Segment", stReqStru.Filter, ParameterDirection.Input)

            oTrades.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stReqStru.LoginID.Trim, ParameterDirection.Input)

            dtResults = oTrades.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dtResults) Then
                If dtResults.Rows.Count >= 1 Then
                    oError.Msg = ""
                    oError.bStatus = True
                    oError.oRetObject = dtResults
                Else
                    ' sMessage stays "" in this method, so the text comes out as " No  Ban
                    ' Commodities Trades Data found " with a doubled space.
                    oError.Msg = " No " & sMessage.Trim & " Ban Commodities Trades Data found "
                End If
            Else
                oError.Msg = "Unable to process " & sMessage.Trim & " Ban Commodities Trades Data"
            End If

            Return oError

        Catch ex As Exception
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {
                .bStatus = False,
                .Msg = "Failed to Process " & sMessage.Trim & " Ban commodities Trades Request"
            }

        End Try
    End Function

    ''' <summary>
    ''' Terminal-wise summary for one segment. Its key set includes UCX, ICEX, SPOT and ACE but not
    ''' the currency-exchange or branch keys used by the position methods.
    ''' </summary>
    Public Function GetCommodityTerminalSummary(ByVal stTermReq As ClientPosnRequest) As ClassLibrary.mdlStructure.FuncResponse

        Dim oError As ClassLibrary.mdlStructure.FuncResponse
        Dim dtResults As DataTable
        Dim sSPName As String
        Dim oTerminalData As ClassLibrary.clsADO
        Dim sMessage As String = ""
        Try

            oError = New ClassLibrary.mdlStructure.FuncResponse
            oError.bStatus = False

            sSPName = ""

            oTerminalData = New ClassLibrary.clsADO
            ' Same first-match, trimmed comparison as the other methods. An unknown key leaves
            ' both sSPName and sMessage empty.
            If stTermReq.Segment.Trim = "MCX" Then
                sSPName = g_SP_Proc_MCXTerminalWiseSummary
                sMessage = "MCX"
            ElseIf stTermReq.Segment.Trim = "NCDEX" Then
                sSPName = g_SP_PROC_NCDEXTerminalWiseSummary
                sMessage = "NCDEX"
            ElseIf stTermReq.Segment.Trim = "MXU" Then
                sSPName = g_SP_PROC_MCXCurrencyTerminalSummary
                sMessage = "MCX Currency"
            ElseIf stTermReq.Segment.Trim = "ICEX" Then
                sSPName = g_SP_PROC_ICEXTerminalWiseSummary
                sMessage = "ICEX"
            ElseIf stTermReq.Segment.Trim = "SPOT" Then
                sSPName = g_SP_PROC_SPOTTerminalWiseSummary
                sMessage = "SPOT"
            ElseIf stTermReq.Segment.Trim = "ACE" Then
                sSPName = g_SP_PROC_ACETerminalWiseSummary
                sMessage = "ACE"
            ElseIf stTermReq.Segment.Trim = "UCX" Then
                sSPName = g_SP_PROC_UCXTerminalWiseSummary
                sMessage = "UCX"
            End If


            oTerminalData.BuildNewSQLCommand(sSPName)
            ' The request's ClientCode field carries the terminal identifier and is sent as
            ' @TerminalID, so callers fill ClientCode with the terminal ID for this method.
            oTerminalData.AddParameterToSQLCommand(SqlDbType.VarChar, "@TerminalID", stTermReq.ClientCode.Trim, ParameterDirection.Input)
            oTerminalData.AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", stTermReq.LoginID.Trim, ParameterDirection.Input)

            dtResults = oTerminalData.GetDataTableFromSP(ConnectionString)

            If Not IsNothing(dtResults) Then
                If dtResults.Rows.Count >= 1 Then
                    oError.bStatus = True
                    oError.Msg = ""
                    ' The summary table is returned directly in oRetObject, not wrapped.
                    oError.oRetObject = dtResults
                Else
                    ' Example: Segment "MCX" with no rows gives "No MCX Terminal Summary Found".
                    oError.Msg = "No " & sMessage.Trim & " Terminal Summary Found"
                End If
            Else
                oError.Msg = "Unable to get " & sMessage.Trim & " Terminal Summary"
            End If

            Return oError

        Catch ex As Exception
            ' The error is logged and a failed response carrying the segment label, if one was
            ' set, is returned in place of the exception.
            ErrorLog(ex)
            Return New ClassLibrary.mdlStructure.FuncResponse With {
                .bStatus = False,
                .Msg = "Failed to Process " & sMessage.Trim & " Terminal Summary"
            }
        End Try

    End Function

End Class
