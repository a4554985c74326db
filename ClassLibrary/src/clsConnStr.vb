Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.IO

''' <summary>
''' Reads an OLE DB data link (.udl) file and gives the SqlClient connection string it stands for.
''' </summary>
Public Class clsConnStr

    ''' <summary>
    ''' The .udl file is text (UTF-16 as Windows writes it): an "[oledb]" header, comment lines
    ''' starting with ";" and one line "Provider=SQLOLEDB.1;Password=..;User ID=..;Initial
    ''' Catalog=..;Data Source=..". Gives "" when the file cannot be read.
    ''' </summary>
    Public Function GetConnectionString(ByVal sUDLFileName As String) As String
        Try
            Dim sInitString As String = ""
            ' ReadAllLines honours the byte order mark, so UTF-16 and plain text both read.
            For Each sLine As String In File.ReadAllLines(FixPath(sUDLFileName))
                sLine = sLine.Trim
                If sLine = "" OrElse sLine.StartsWith(";") OrElse sLine.StartsWith("[") Then Continue For
                sInitString = sLine
            Next
            If sInitString = "" Then Return ""

            Dim oOleDb As New DbConnectionStringBuilder
            oOleDb.ConnectionString = sInitString
            Dim oSql As New SqlConnectionStringBuilder
            For Each sKey As String In oOleDb.Keys
                Dim sValue As String = CStr(oOleDb(sKey))
                Select Case sKey.ToLower
                    Case "data source", "server"
                        oSql.DataSource = sValue
                    Case "initial catalog", "database"
                        oSql.InitialCatalog = sValue
                    Case "user id", "uid"
                        oSql.UserID = sValue
                    Case "password", "pwd"
                        oSql.Password = sValue
                    Case "integrated security"
                        oSql.IntegratedSecurity = (sValue.ToUpper = "SSPI" OrElse sValue.ToUpper = "TRUE")
                    Case "persist security info"
                        oSql.PersistSecurityInfo = CBool(sValue)
                    Case "connect timeout"
                        oSql.ConnectTimeout = CInt(sValue)
                    Case "packet size"
                        oSql.PacketSize = CInt(sValue)
                    Case "workstation id"
                        oSql.WorkstationID = sValue
                    Case "application name"
                        oSql.ApplicationName = sValue
                    Case "use encryption for data"
                        oSql.Encrypt = CBool(sValue)
                End Select
                ' Provider and the other OLE DB-only keywords have no SqlClient counterpart.
            Next
            Return oSql.ConnectionString
        Catch ex As Exception
            ErrorLog(ex)
            Return ""
        End Try
    End Function
End Class
