' Stand-in for the Oracle client (ODP.NET, a Windows DLL that cannot be had here): only the
' members that the dialog and its common classes call. Every statement goes to PostgreSQL
' through Npgsql; Oracle's outer-join marks are rewritten by OuterJoin.vb, and the Oracle
' functions the SQL uses come from oracle_compat.sql beside this file.
Imports System.Data.Common
Imports Npgsql

Namespace Oracle.DataAccess.Client

    ''' <summary>
    ''' Takes Oracle's connection string, "User Id=…;Password=…;Data Source=host:port/database",
    ''' and opens the PostgreSQL database it names.
    ''' </summary>
    Public Class OracleConnection

        Friend mcnn As NpgsqlConnection
        Public Property ConnectionString As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal strConnection As String)
            ConnectionString = strConnection
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                If mcnn Is Nothing Then Return ConnectionState.Closed
                Return mcnn.State
            End Get
        End Property

        Public Sub Open()
            Dim csb As New NpgsqlConnectionStringBuilder()
            For Each strPart As String In ConnectionString.Split(";"c)
                Dim i As Integer = strPart.IndexOf("="c)
                If i < 0 Then Continue For
                Dim strValue As String = strPart.Substring(i + 1).Trim()
                Select Case strPart.Substring(0, i).Trim().ToUpperInvariant()
                    Case "USER ID" : csb.Username = strValue
                    Case "PASSWORD" : csb.Password = strValue
                    ' Only host[:port][/database] is read from Data Source, and a value with
                    ' neither slash nor colon becomes the host name whole; ODP.NET also accepts
                    ' TNS aliases and full connect descriptors there.
                    Case "DATA SOURCE"
                        ' host[:port][/database]
                        Dim j As Integer = strValue.IndexOf("/"c)
                        If j >= 0 Then
                            csb.Database = strValue.Substring(j + 1)
                            strValue = strValue.Substring(0, j)
                        End If
                        j = strValue.IndexOf(":"c)
                        If j >= 0 Then
                            csb.Port = CInt(strValue.Substring(j + 1))
                            strValue = strValue.Substring(0, j)
                        End If
                        csb.Host = strValue
                End Select
            Next
            mcnn = New NpgsqlConnection(csb.ConnectionString)
            mcnn.Open()
        End Sub

        Public Sub Close()
            If mcnn IsNot Nothing Then mcnn.Close()
        End Sub
    End Class

    Public Class OracleCommand

        Public Property CommandText As String = ""
        Public Property Connection As OracleConnection
        Public ReadOnly Property Parameters As New OracleParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal strSQL As String, ByVal cnn As OracleConnection)
            CommandText = strSQL
            Connection = cnn
        End Sub

        Private Function fncCommand() As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(OuterJoin.Rewrite(CommandText), Connection.mcnn)
            ' Every value is bound by name, with any leading colon already stripped by Add, so the
            ' order of the Add calls does not matter; ODP.NET binds by position unless BindByName
            ' is set on the command.
            For Each p As KeyValuePair(Of String, Object) In Parameters.mlst
                cmd.Parameters.AddWithValue(p.Key, If(p.Value, DBNull.Value))
            Next
            Return cmd
        End Function

        Public Function ExecuteReader() As OracleDataReader
            Return New OracleDataReader(fncCommand().ExecuteReader())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using cmd As NpgsqlCommand = fncCommand()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function
    End Class

    ''' <summary>Bind values by name; the SQL names them as :NAME, as Oracle does.</summary>
    Public Class OracleParameterCollection
        Friend mlst As New List(Of KeyValuePair(Of String, Object))

        Public Sub Add(ByVal strName As String, ByVal objValue As Object)
            mlst.Add(New KeyValuePair(Of String, Object)(strName.TrimStart(":"c), objValue))
        End Sub
    End Class

    ''' <summary>Hands on every call to the PostgreSQL reader, so DataTable.Load reads it as is.</summary>
    Public Class OracleDataReader
        Inherits DbDataReader

        Private ReadOnly mrdr As DbDataReader

        Friend Sub New(ByVal rdr As DbDataReader)
            mrdr = rdr
        End Sub

        Public Overrides Sub Close()
            mrdr.Close()
        End Sub
        Public Overrides Function GetSchemaTable() As DataTable
            Return mrdr.GetSchemaTable()
        End Function
        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return mrdr.Depth
            End Get
        End Property
        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return mrdr.FieldCount
            End Get
        End Property
        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return mrdr.HasRows
            End Get
        End Property
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return mrdr.IsClosed
            End Get
        End Property
        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return mrdr.RecordsAffected
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return mrdr(ordinal)
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return mrdr(name)
            End Get
        End Property
        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return mrdr.GetBoolean(ordinal)
        End Function
        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return mrdr.GetByte(ordinal)
        End Function
        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            Return mrdr.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return mrdr.GetChar(ordinal)
        End Function
        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Return mrdr.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return mrdr.GetDataTypeName(ordinal)
        End Function
        Public Overrides Function GetDateTime(ordinal As Integer) As Date
            Return mrdr.GetDateTime(ordinal)
        End Function
        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return mrdr.GetDecimal(ordinal)
        End Function
        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return mrdr.GetDouble(ordinal)
        End Function
        Public Overrides Function GetEnumerator() As IEnumerator
            Return mrdr.GetEnumerator()
        End Function
        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Return mrdr.GetFieldType(ordinal)
        End Function
        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return mrdr.GetFloat(ordinal)
        End Function
        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Return mrdr.GetGuid(ordinal)
        End Function
        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return mrdr.GetInt16(ordinal)
        End Function
        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return mrdr.GetInt32(ordinal)
        End Function
        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return mrdr.GetInt64(ordinal)
        End Function
        Public Overrides Function GetName(ordinal As Integer) As String
            Return mrdr.GetName(ordinal)
        End Function
        Public Overrides Function GetOrdinal(name As String) As Integer
            Return mrdr.GetOrdinal(name)
        End Function
        Public Overrides Function GetString(ordinal As Integer) As String
            Return mrdr.GetString(ordinal)
        End Function
        Public Overrides Function GetValue(ordinal As Integer) As Object
            Return mrdr.GetValue(ordinal)
        End Function
        Public Overrides Function GetValues(values() As Object) As Integer
            Return mrdr.GetValues(values)
        End Function
        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return mrdr.IsDBNull(ordinal)
        End Function
        Public Overrides Function NextResult() As Boolean
            Return mrdr.NextResult()
        End Function
        Public Overrides Function Read() As Boolean
            Return mrdr.Read()
        End Function
    End Class

End Namespace
