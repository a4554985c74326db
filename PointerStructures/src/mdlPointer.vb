Imports System.Runtime.InteropServices
Imports System.Reflection

''' <summary>
''' Wire structures of the order gateway ("Pointer") connection that the server keeps per dealer
''' (xHawkEyeServer mdlClient, mdlReqPointer, clsOrders, clsTrades). Every request goes out as a ReqHeader
''' followed by one of the request structures; every reply comes back as a RespHeader, MsgLen
''' payload bytes and, when ErrorCode is not 0, one ErrorMessage block (xHawkEyeServer mdlClient.ProcessBytes).
''' The structures are turned into bytes by ClientServer.mdlCommon.Struct2Bytes/Bytes2Struct, so
''' each is Sequential, Pack 1, ANSI, with fixed-length strings. Dates travel as seconds from
''' 01-Jan-1980 in the Integer fields whose names start with "_".
''' </summary>
Public Module mdlPointer

    ''' <summary>
    ''' Message codes of the gateway protocol (ReqHeader.ReqType / RespHeader.RespType). The server
    ''' logs them with CByte(MsgCd), so they fit a byte.
    ''' </summary>
    Public Enum PointerMsgCds As Byte
        LoginReq = 1
        ResponseLogon = 2
        ChgpwdReq = 3
        ResponseChgPwd = 4
        VerifyOrder = 5
        ResponseTraderList = 6
        msgcd_ReportsReq = 7
        OrderRep = 8
        TradeReq = 9
        TradeRep = 10
        msgcd_PlaceOrdReqCM = 11
        msgcd_CancelOrdReqCM = 12
        msgcd_PlaceOrdReqFO = 13
        msgcd_CancelOrdReqFO = 14
        ResponseOrderConfirmationCM = 21
        ResponseCancelOrderCM = 22
        ResponseExchangeOrderConfirmationCM = 23
        ResponseExchangeCancelOrderConfirmationCM = 24
        ResponseTradeConfirmationCM = 25
        ResponseOrderConfirmationFO = 31
        ResponseCancelOrderFO = 32
        ResponseExchangeOrderConfirmationFO = 33
        ResponseExchangeCancelOrderConfirmationFO = 34
        ResponseTradeConfirmationFO = 35
    End Enum

    ''' <summary>
    ''' Client-program message codes that xHawkEyeServer mdlReqPointer.ProcessBytesResPointer dispatches
    ''' (Select Case CType(Msgcd, PointerCodes)). They are the codes the structures project names
    ''' MessageCodes.LoginToPointer, ChgPointerPwd and VerifyOrder_Pointer (xHawkEyeStructures mdlStructures.MessageCodes.vb).
    ''' </summary>
    Public Enum PointerCodes As UInt16
        CPointerLoginreq = 19286
        CClinetpwdchange = 19287
        CVerifyTrader = 19288
    End Enum

#Region "Headers"
    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure ReqHeader
        Public ReqType As PointerMsgCds
        Public ReqLen As UInt16
        Public IDLen As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public LoginID As String
        Public FELen As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public FEUserID As String
        Public ClientType As Byte
        Public ChannelID_NC As Int64
        Public ChannelID_ND As Int64
        Public ChannelID_BC As Int64
        Public Overrides Function ToString() As String
            Return FieldsText(Me)
        End Function
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure RespHeader
        Public RespType As PointerMsgCds
        ''' <summary>Payload bytes that follow the header.</summary>
        Public MsgLen As Int32
        Public ErrorCode As Int16
        ''' <summary>Number of records in a report payload, each RespRecSize bytes.</summary>
        Public RespCnt As Int32
        Public RespRecSize As Int32
        Public IDLen As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public LoginID As String
        Public FELen As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public FEUserID As String
        Public Overrides Function ToString() As String
            Return FieldsText(Me)
        End Function
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure ErrorMessage
        Public ErrorCode As Int16
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)> Public ErrorMessage As String
    End Structure
#End Region

#Region "Logon, password, trader check"
    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure LoginReq
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public LoginID As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public Password As String
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure LoginResp
        Public ChannelID_NC As Int64
        Public ChannelID_ND As Int64
        Public ChannelID_BC As Int64
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure ChgPwdReq
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public LoginID As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public OldPassword As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public NewPassword As String
        Public ITSIPLen As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public ITSIP As String
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure ChgPwdResp
        Public Changed As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure VerifyTrader
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public TraderID As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public FEUserID As String
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure ITSTraderListReply
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public TraderID As String
        Public AcctType As Byte
        Public Overrides Function ToString() As String
            Return FieldsText(Me)
        End Function
    End Structure
#End Region

#Region "Reports"
    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure ReportsReq
        Public _StartTime As Int32
        Public _EndTime As Int32
        Property StartTime() As Date
            Get
                Return Secs2Date(_StartTime)
            End Get
            Set(ByVal value As Date)
                _StartTime = Date2Secs(value)
            End Set
        End Property
        Property EndTime() As Date
            Get
                Return Secs2Date(_EndTime)
            End Get
            Set(ByVal value As Date)
                _EndTime = Date2Secs(value)
            End Set
        End Property
        Public Overrides Function ToString() As String
            Return StartTime.ToString("dd-MMM-yy HH:mm:ss") & "," & EndTime.ToString("dd-MMM-yy HH:mm:ss")
        End Function
    End Structure

    ''' <summary>One record of the order report (RespHeader.RespCnt records of RespRecSize bytes).</summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure OrderRep
        Public Exch As Char
        Public ExchType As Char
        Public ScripCode As Int32
        Public SNLen As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Public ScripName As String
        Public BuySell As Char
        Public Qty As Int32
        Public Rate As Single
        Public TradedQty As Int32
        Public PendQty As Int32
        Public SLTriggered As Char
        Public ExchOrdID As Int64
        Public _ExchOrdTime As Int32
        Public AHStatus As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public Status As String
        Public Overrides Function ToString() As String
            Return FieldsText(Me)
        End Function
    End Structure

    ''' <summary>One record of the trade report; also built from stored net positions (xHawkEyeServer mdlClient.ProcessTrdRep).</summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure TradeRep
        Public Exch As Char
        Public ExchType As Char
        Public ScripCode As Int32
        Public SNLen As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Public ScripName As String
        Public BuySell As Char
        Public Qty As Int32
        Public Rate As Single
        Public OrgQty As Int32
        Public PendQty As Int32
        Public ExchOrdID As Int64
        Public Overrides Function ToString() As String
            Return FieldsText(Me)
        End Function
    End Structure
#End Region

#Region "Orders"
    ''' <summary>Contract part of a derivatives order: InstType 1 FUTIDX, 2 OPTIDX, 3 FUTSTK, 4 OPTSTK; CPType 0 future, 3 call, 4 put (xHawkEyeServer clsOrders).</summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure DerivInfo
        Public InstType As Byte
        Public SymLen As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public Symbol As String
        Public _ExpiryDate As Int32
        Public _StrikePrice As Single
        Public CPType As Byte
        Public CALevel As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure PlaceOrdReqCM
        Public Exch As Char
        Public ExchType As Char
        Public ScripCode As Int32
        Public SNLen As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Public ScripName As String
        Public BuySell As Char
        Public Qty As Int32
        Public DiscQty As Int32
        Public AtMkt As Char
        Public Rate As Single
        Public WithSL As Char
        Public TriggerRate As Single
        <MarshalAs(UnmanagedType.U1)> Public IOC As Boolean
        Public TraderReqID As UInt16
        Public Overrides Function ToString() As String
            Return FieldsText(Me)
        End Function
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure PlaceOrdReqFO
        Public Exch As Char
        Public ExchType As Char
        Public ScripCode As Int32
        Public DerivInfo As DerivInfo
        Public BuySell As Char
        Public Qty As Int32
        Public AtMkt As Char
        Public Rate As Single
        Public WithSL As Char
        Public TriggerRate As Single
        <MarshalAs(UnmanagedType.U1)> Public IOC As Boolean
        Public TraderReqID As UInt16
        Public Overrides Function ToString() As String
            Return FieldsText(Me)
        End Function
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure CancelOrdReqCM
        Public Exch As Char
        Public ExchType As Char
        Public ScripCode As Int32
        Public SNLen As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Public ScripName As String
        Public BuySell As Char
        Public Qty As Int32
        Public AtMkt As Char
        Public Rate As Single
        Public WithSL As Char
        Public TriggerRate As Single
        Public SLTriggered As Char
        Public TradedQty As Int32
        Public PendQty As Int32
        Public TraderReqID As UInt16
        Public ExchOrdID As Int64
        Public _ExchOrdTime As Int32
        Public AHStatus As Byte
        Public Overrides Function ToString() As String
            Return FieldsText(Me)
        End Function
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure CancelOrdReqFO
        Public Exch As Char
        Public ExchType As Char
        Public ScripCode As Int32
        Public DerivInfo As DerivInfo
        Public BuySell As Char
        Public Qty As Int32
        Public OldQty As Int32
        Public AtMkt As Char
        Public Rate As Single
        Public WithSL As Char
        Public TriggerRate As Single
        Public SLTriggered As Char
        Public TradedQty As Int32
        Public PendQty As Int32
        Public TraderReqID As UInt16
        Public ExchOrdID As Int64
        Public _ExchOrdTime As Int32
        Public AHStatus As Byte
        Public Overrides Function ToString() As String
            Return FieldsText(Me)
        End Function
    End Structure
#End Region

#Region "Exchange confirmations"
    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure ExchConfCM
        Public ScripCode As Int32
        Public TraderReqID As UInt16
        Public ExchOrdID As Int64
        Public _ExchOrdTime As Int32
        Public ExchErrorCode As Int16
        Public Overrides Function ToString() As String
            Return FieldsText(Me)
        End Function
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure ExchConfFO
        Public ScripCode As Int32
        Public TraderReqID As UInt16
        Public ExchOrdID As Int64
        Public _ExchOrdTime As Int32
        Public ExchErrorCode As Int16
        Public Overrides Function ToString() As String
            Return FieldsText(Me)
        End Function
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure TradeConfCM
        Public ScripCode As Int32
        Public BuySell As Char
        Public Qty As Int32
        Public Rate As Single
        Public ExchOrdID As Int64
        Public _ExchTradeTime As Int32
        Public Overrides Function ToString() As String
            Return FieldsText(Me)
        End Function
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
    Public Structure TradeConfFO
        Public ScripCode As Int32
        Public BuySell As Char
        Public Qty As Int32
        Public Rate As Single
        Public ExchOrdID As Int64
        Public _ExchTradeTime As Int32
        Public Overrides Function ToString() As String
            Return FieldsText(Me)
        End Function
    End Structure
#End Region

    ''' <summary>
    ''' The trace log (g_Log) writes structures with ToString; this gives "Name=Value" pairs in
    ''' field order, nested structures in braces.
    ''' </summary>
    Private Function FieldsText(ByVal oStruct As Object) As String
        Dim sb As New System.Text.StringBuilder
        For Each fi As FieldInfo In oStruct.GetType.GetFields(BindingFlags.Public Or BindingFlags.Instance)
            Dim oVal As Object = fi.GetValue(oStruct)
            If sb.Length > 0 Then sb.Append(",")
            If oVal IsNot Nothing AndAlso fi.FieldType.IsValueType AndAlso Not fi.FieldType.IsPrimitive AndAlso Not fi.FieldType.IsEnum Then
                sb.Append(fi.Name).Append("={").Append(FieldsText(oVal)).Append("}")
            Else
                sb.Append(fi.Name).Append("=").Append(Convert.ToString(oVal).Replace(ChrW(0), ""))
            End If
        Next
        Return sb.ToString
    End Function

    Private ReadOnly m_dBase As New Date(1980, 1, 1)

    Private Function Secs2Date(ByVal iSecs As Int32) As Date
        Return m_dBase.AddSeconds(iSecs)
    End Function

    Private Function Date2Secs(ByVal dDate As Date) As Int32
        Return CInt(dDate.Subtract(m_dBase).TotalSeconds)
    End Function
End Module
