' Stand-in for ODP.NET (Oracle.DataAccess.Client). There is no Oracle server here, so the
' connection, command, reader and transaction wrap Mono's own Mono.Data.Sqlite. The connection
' string is "Data Source=<file>"; a relative file is taken beside the program, and a file that
' does not exist yet is created from the schema and seed in schema.sql.
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Oracle.DataAccess.Client

    Public Class OracleConnection
        Implements IDisposable

        Friend mcnnLite As SqliteConnection
        Friend mtrnActive As OracleTransaction
        Public Property ConnectionString As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                If mcnnLite Is Nothing Then Return ConnectionState.Closed
                Return mcnnLite.State
            End Get
        End Property

        Public Sub Open()
            Dim builder As New DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Dim strFile As String = CStr(builder("Data Source"))
            If Path.IsPathRooted(strFile) = False Then
                strFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, strFile)
            End If
            Dim blnNew As Boolean = Not File.Exists(strFile)
            mcnnLite = New SqliteConnection("Data Source=" & strFile)
            mcnnLite.Open()
            If blnNew Then
                Using stream = GetType(OracleConnection).Assembly.GetManifestResourceStream("schema.sql"),
                      reader As New StreamReader(stream, Text.Encoding.UTF8),
                      cmd As New SqliteCommand(reader.ReadToEnd(), mcnnLite)
                    cmd.ExecuteNonQuery()
                End Using
            End If
        End Sub

        Public Sub Close()
            If mcnnLite IsNot Nothing Then mcnnLite.Close()
            mtrnActive = Nothing
        End Sub

        Public Function BeginTransaction() As OracleTransaction
            mtrnActive = New OracleTransaction(Me, mcnnLite.BeginTransaction())
            Return mtrnActive
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OracleTransaction
        Friend ReadOnly mcnnOwner As OracleConnection
        Friend ReadOnly mtrnLite As SqliteTransaction

        Friend Sub New(ByVal cnn As OracleConnection, ByVal trn As SqliteTransaction)
            mcnnOwner = cnn
            mtrnLite = trn
        End Sub

        Public Sub Commit()
            mtrnLite.Commit()
            mcnnOwner.mtrnActive = Nothing
        End Sub

        Public Sub Rollback()
            mtrnLite.Rollback()
            mcnnOwner.mtrnActive = Nothing
        End Sub
    End Class

    Public Class OracleParameterCollection
        Friend ReadOnly mlstParams As New List(Of KeyValuePair(Of String, Object))

        ''' <summary>Adds a value for ":strName" in the command text.</summary>
        Public Sub Add(ByVal strName As String, ByVal objValue As Object)
            ' Parameters here are matched by name against ":name" in the command text, so the
            ' order of Add calls does not matter. In ODP.NET, BindByName is False by default, so
            ' parameters bind by position and their names are ignored. Also, ODP.NET's Add(name,
            ' value) returns the new OracleParameter, while this stub's returns nothing.
            mlstParams.Add(New KeyValuePair(Of String, Object)(strName.TrimStart(":"c), objValue))
        End Sub
    End Class

    Public Class OracleCommand

        Public Property CommandText As String
        Public Property Connection As OracleConnection
        Public Property Transaction As OracleTransaction
        Public ReadOnly Property Parameters As New OracleParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal strSQL As String, ByVal cnn As OracleConnection)
            CommandText = strSQL
            Connection = cnn
        End Sub

        Private Function FncLite() As SqliteCommand
            Dim cmd As New SqliteCommand(CommandText, Connection.mcnnLite)
            Dim trn As OracleTransaction = If(Transaction, Connection.mtrnActive)
            If trn IsNot Nothing AndAlso trn Is Connection.mtrnActive Then cmd.Transaction = trn.mtrnLite
            For Each p In Parameters.mlstParams
                cmd.Parameters.Add(New SqliteParameter(":" & p.Key, If(p.Value, DBNull.Value)))
            Next
            Return cmd
        End Function

        Public Function ExecuteReader() As OracleDataReader
            Dim cmd As SqliteCommand = FncLite()
            Return New OracleDataReader(cmd.ExecuteReader(), cmd)
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using cmd As SqliteCommand = FncLite()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteScalar() As Object
            Using cmd As SqliteCommand = FncLite()
                Return cmd.ExecuteScalar()
            End Using
        End Function
    End Class

    ''' <summary>A forward-only reader over the SQLite reader, usable by DataTable.Load.</summary>
    Public Class OracleDataReader
        Inherits DbDataReader

        Private ReadOnly mdrdLite As SqliteDataReader
        Private ReadOnly mcmdLite As SqliteCommand

        Friend Sub New(ByVal drd As SqliteDataReader, ByVal cmd As SqliteCommand)
            mdrdLite = drd
            mcmdLite = cmd
        End Sub

        Public Overrides Sub Close()
            mdrdLite.Close()
            mcmdLite.Dispose()
        End Sub

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return mdrdLite.IsClosed
            End Get
        End Property

        Public Overrides Function Read() As Boolean
            Return mdrdLite.Read()
        End Function

        Public Overrides Function NextResult() As Boolean
            Return mdrdLite.NextResult()
        End Function

        Public Overrides Function GetSchemaTable() As DataTable
            Return mdrdLite.GetSchemaTable()
        End Function

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return mdrdLite.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return mdrdLite.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return mdrdLite.Depth
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return mdrdLite.RecordsAffected
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return mdrdLite(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return mdrdLite(name)
            End Get
        End Property

        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return mdrdLite.GetName(ordinal)
        End Function

        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Return mdrdLite.GetOrdinal(name)
        End Function

        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            Return mdrdLite.GetFieldType(ordinal)
        End Function

        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            Return mdrdLite.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            Return mdrdLite.GetValue(ordinal)
        End Function

        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Return mdrdLite.GetValues(values)
        End Function

        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return mdrdLite.IsDBNull(ordinal)
        End Function

        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return mdrdLite.GetBoolean(ordinal)
        End Function

        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return mdrdLite.GetByte(ordinal)
        End Function

        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return mdrdLite.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Return mdrdLite.GetChar(ordinal)
        End Function

        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return mdrdLite.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
            Return mdrdLite.GetDateTime(ordinal)
        End Function

        Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
            Return mdrdLite.GetDecimal(ordinal)
        End Function

        Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
            Return mdrdLite.GetDouble(ordinal)
        End Function

        Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
            Return mdrdLite.GetFloat(ordinal)
        End Function

        Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
            Return mdrdLite.GetGuid(ordinal)
        End Function

        Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
            Return mdrdLite.GetInt16(ordinal)
        End Function

        Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
            Return mdrdLite.GetInt32(ordinal)
        End Function

        Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
            Return mdrdLite.GetInt64(ordinal)
        End Function

        Public Overrides Function GetString(ByVal ordinal As Integer) As String
            Return mdrdLite.GetString(ordinal)
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return DirectCast(mdrdLite, IEnumerable).GetEnumerator()
        End Function
    End Class

End Namespace
