' Declares a client-level record whose bytes follow field order under Pack 2: eight fixed-width
' ASCII text fields totalling 160 bytes, then eight 8-byte Longs, 224 bytes in all. Each setter
' pads with spaces or cuts its value to the field width before ASCII encoding. Each getter returns
' Byte2String's result without trimming, so callers see whatever padding it keeps.
Partial Public Module mdlStructures

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=2, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> Partial Public Structure stClientWiseUncoveredReportData
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _BranchID() As Byte
        Public Property BranchID() As String
            Get
                Return Byte2String(_BranchID)
            End Get
            Set(ByVal Value As String)
                ' The value is padded to 11 characters, then cut at 10: "B01" becomes "B01" plus 7
                ' spaces. Text beyond 10 characters is dropped, and non-ASCII characters encode as
                ' '?'. A Nothing value throws NullReferenceException.
                _BranchID = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _ZoneCode() As Byte
        Public Property ZoneCode() As String
            Get
                Return Byte2String(_ZoneCode)
            End Get
            Set(ByVal Value As String)
                _ZoneCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(20 + 1).Remove(20))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Private _ClientCode() As Byte
        Public Property ClientCode() As String
            Get
                Return Byte2String(_ClientCode)
            End Get
            Set(ByVal Value As String)
                ' ClientCode is 20 bytes wide here, twice the width used by the records of the
                ' other module part, so a 20-character code copied into one of those is cut to 10.
                _ClientCode = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(20 + 1).Remove(20))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _ClientType() As Byte
        Public Property ClientType() As String
            Get
                Return Byte2String(_ClientType)
            End Get
            Set(ByVal Value As String)
                _ClientType = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(10 + 1).Remove(10))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Private _Remarks() As Byte
        Public Property Remarks() As String
            Get
                Return Byte2String(_Remarks)
            End Get
            Set(ByVal Value As String)
                _Remarks = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Private _ContactPerson() As Byte
        Public Property ContactPerson() As String
            Get
                Return Byte2String(_ContactPerson)
            End Get
            Set(ByVal Value As String)
                _ContactPerson = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Private _ZoneRemarks() As Byte
        Public Property ZoneRemarks() As String
            Get
                Return Byte2String(_ZoneRemarks)
            End Get
            Set(ByVal Value As String)
                _ZoneRemarks = System.Text.ASCIIEncoding.ASCII.GetBytes(Value.PadRight(30 + 1).Remove(30))
            End Set
        End Property
        ''' <summary>
        ''' _Ageing reserves 10 bytes between the text fields and the amounts, so removing or
        ''' resizing it shifts every Long after it.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Private _Ageing() As Byte

        ''' <summary>
        ''' All eight amounts are 8-byte Longs, so fractional values cannot be stored in them
        ''' directly.
        ''' </summary>
        Public CoverValueBHC As Long
        Public CoverBHCPerc As Long
        Public CoverAHCPerc As Long
        Public RealTimeLedgerBalance As Long
        Public SpanExpMgnApp As Long
        Public SBNetBalAmt As Long
        Public ExpUnderlying As Long
        Public RemarksAmt As Long
    End Structure

End Module
