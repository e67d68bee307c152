' Stand-in for the Access database engine: System.Data.OleDb with the "Microsoft.Jet.OLEDB.4.0" /
' "Microsoft.ACE.OLEDB.12.0" provider, which Mono does not implement (every OleDb constructor
' throws "OleDb is not implemented"). The "mdb" file is a SQLite database, opened through
' Mono.Data.Sqlite. Only what the DemoDB integration (StorageHandler) calls is here.
'
' The types are public in the GLOBAL namespace, so the integration's unqualified names bind to them
' before its "Imports System.Data.OleDb" is looked at.
'
' What the stand-in does the way Jet does it:
' - parameters are bound by position: every "@paramN" (and "?") in the text is the next parameter,
'   in the order the parameters were added; their names are ignored;
' - Now() is the local date and time, CStr(x) gives text;
' - an attachment field F (e.g. Bild) has the sub-fields F.FileName, F.FileData and F.FileType,
'   which are also the names of the result columns. In the SQLite file they are the columns
'   "F.FileName", "F.FileData" and "F.FileType" of the table (one attachment per row; FileData
'   keeps Access's header: byte 0 is the offset where the file's bytes start);
' - a reader reports no key information, so DataTable.Load adds no primary key.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>
''' Builds the connection string of an Access file: Provider and Data Source.
''' </summary>
Public NotInheritable Class OleDbConnectionStringBuilder
    Inherits DbConnectionStringBuilder

    Public Property Provider() As String
        Get
            Return GetText("Provider")
        End Get
        Set(ByVal value As String)
            Me("Provider") = value
        End Set
    End Property

    Public Property DataSource() As String
        Get
            Return GetText("Data Source")
        End Get
        Set(ByVal value As String)
            Me("Data Source") = value
        End Set
    End Property

    Private Function GetText(ByVal key As String) As String
        Dim value As Object = Nothing
        If TryGetValue(key, value) Then
            Return Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
        End If
        Return String.Empty
    End Function

End Class

''' <summary>
''' A connection to an Access file (here: a SQLite file at the connection string's Data Source).
''' </summary>
Public NotInheritable Class OleDbConnection
    Inherits DbConnection

    Private m_ConnectionString As String
    Private m_Connection As SqliteConnection

    Public Sub New(ByVal connectionString As String)
        m_ConnectionString = connectionString
    End Sub

    Public Overrides Property ConnectionString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal value As String)
            m_ConnectionString = value
        End Set
    End Property

    Public Overrides ReadOnly Property Database() As String
        Get
            Return String.Empty
        End Get
    End Property

    Public Overrides ReadOnly Property DataSource() As String
        Get
            Dim builder As New OleDbConnectionStringBuilder()
            builder.ConnectionString = m_ConnectionString
            Return builder.DataSource
        End Get
    End Property

    Public Overrides ReadOnly Property ServerVersion() As String
        Get
            Return Inner.ServerVersion
        End Get
    End Property

    Public Overrides ReadOnly Property State() As ConnectionState
        Get
            If m_Connection Is Nothing Then
                Return ConnectionState.Closed
            End If
            Return m_Connection.State
        End Get
    End Property

    Friend ReadOnly Property Inner() As SqliteConnection
        Get
            If m_Connection Is Nothing OrElse m_Connection.State <> ConnectionState.Open Then
                Throw New InvalidOperationException("The connection is not open.")
            End If
            Return m_Connection
        End Get
    End Property

    Public Overrides Sub Open()
        Dim path As String = DataSource
        ' Jet opens existing files only; SQLite would create an empty one.
        If Not IO.File.Exists(path) Then
            Throw New IO.FileNotFoundException("Could not find file '" & path & "'.", path)
        End If
        Dim builder As New SqliteConnectionStringBuilder()
        builder.DataSource = path
        m_Connection = New SqliteConnection(builder.ConnectionString)
        m_Connection.Open()
    End Sub

    Public Overrides Sub Close()
        If m_Connection IsNot Nothing Then
            m_Connection.Close()
        End If
    End Sub

    ''' <summary>
    ''' A schema collection such as "Tables" or "Columns" (read by Archive.FromDB), as SQLite gives it;
    ''' TABLE_TYPE reads as in Jet ("TABLE", "SYSTEM TABLE", "VIEW").
    ''' </summary>
    Public Overrides Function GetSchema(ByVal collectionName As String) As DataTable
        Dim schema As DataTable = Inner.GetSchema(collectionName)
        If schema.Columns.Contains("TABLE_TYPE") Then
            For Each row As DataRow In schema.Rows
                If Not row.IsNull("TABLE_TYPE") Then
                    row("TABLE_TYPE") = row("TABLE_TYPE").ToString().Replace("_", " ").ToUpperInvariant()
                End If
            Next
        End If
        Return schema
    End Function

    Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
        Throw New NotSupportedException()
    End Sub

    Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
        ' Jet supports BeginTransaction through the real OleDbConnection, but this stub throws
        ' NotSupportedException for every isolation level, so any code that opens a transaction
        ' fails here.
        Throw New NotSupportedException()
    End Function

    Protected Overrides Function CreateDbCommand() As DbCommand
        Return New OleDbCommand(Me)
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso m_Connection IsNot Nothing Then
            m_Connection.Dispose()
            m_Connection = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class

''' <summary>
''' A parameter; only its value and its position count (OLE DB ignores the name).
''' </summary>
Public NotInheritable Class OleDbParameter
    Inherits DbParameter

    Public Sub New(ByVal name As String, ByVal value As Object)
        Me.ParameterName = name
        Me.Value = value
    End Sub

    Public Overrides Property DbType() As DbType = DbType.Object

    Public Overrides Property Direction() As ParameterDirection = ParameterDirection.Input

    Public Overrides Property IsNullable() As Boolean

    Public Overrides Property ParameterName() As String

    Public Overrides Property Size() As Integer

    Public Overrides Property SourceColumn() As String = String.Empty

    Public Overrides Property SourceColumnNullMapping() As Boolean

    Public Overrides Property Value() As Object

    Public Overrides Sub ResetDbType()
        Me.DbType = DbType.Object
    End Sub

End Class

''' <summary>
''' The parameters of one command, in the order they are bound.
''' </summary>
Public NotInheritable Class OleDbParameterCollection
    Inherits DbParameterCollection

    Private ReadOnly m_Items As New List(Of DbParameter)
    Private ReadOnly m_SyncRoot As New Object()

    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return m_Items.Count
        End Get
    End Property

    Public Overrides ReadOnly Property SyncRoot() As Object
        Get
            Return m_SyncRoot
        End Get
    End Property

    Public Overrides Function Add(ByVal value As Object) As Integer
        m_Items.Add(DirectCast(value, DbParameter))
        Return m_Items.Count - 1
    End Function

    Public Overrides Sub AddRange(ByVal values As Array)
        For Each value As Object In values
            Add(value)
        Next
    End Sub

    Public Overrides Sub Clear()
        m_Items.Clear()
    End Sub

    Public Overrides Function Contains(ByVal value As Object) As Boolean
        Return IndexOf(value) >= 0
    End Function

    Public Overrides Function Contains(ByVal value As String) As Boolean
        Return IndexOf(value) >= 0
    End Function

    Public Overrides Sub CopyTo(ByVal array As Array, ByVal index As Integer)
        DirectCast(m_Items, ICollection).CopyTo(array, index)
    End Sub

    Public Overrides Function GetEnumerator() As IEnumerator
        Return m_Items.GetEnumerator()
    End Function

    Protected Overrides Function GetParameter(ByVal index As Integer) As DbParameter
        Return m_Items(index)
    End Function

    Protected Overrides Function GetParameter(ByVal parameterName As String) As DbParameter
        ' A name that is not in the collection makes IndexOf return -1, so the list throws
        ' ArgumentOutOfRangeException here, whereas the real OleDbParameterCollection throws
        ' IndexOutOfRangeException.
        Return m_Items(IndexOf(parameterName))
    End Function

    Public Overrides Function IndexOf(ByVal value As Object) As Integer
        Return m_Items.IndexOf(TryCast(value, DbParameter))
    End Function

    Public Overrides Function IndexOf(ByVal parameterName As String) As Integer
        Return m_Items.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
        m_Items.Insert(index, DirectCast(value, DbParameter))
    End Sub

    Public Overrides Sub Remove(ByVal value As Object)
        m_Items.Remove(TryCast(value, DbParameter))
    End Sub

    Public Overrides Sub RemoveAt(ByVal index As Integer)
        m_Items.RemoveAt(index)
    End Sub

    Public Overrides Sub RemoveAt(ByVal parameterName As String)
        m_Items.RemoveAt(IndexOf(parameterName))
    End Sub

    Protected Overrides Sub SetParameter(ByVal index As Integer, ByVal value As DbParameter)
        m_Items(index) = value
    End Sub

    Protected Overrides Sub SetParameter(ByVal parameterName As String, ByVal value As DbParameter)
        m_Items(IndexOf(parameterName)) = value
    End Sub

End Class

''' <summary>
''' A command; its Jet SQL is turned into SQLite SQL when it runs (see the top of this file).
''' </summary>
Public NotInheritable Class OleDbCommand
    Inherits DbCommand

    Private Shared ReadOnly c_Literal As New Regex("'(?:[^']|'')*'")
    Private Shared ReadOnly c_Parameter As New Regex("@param\d+\b|\?")
    Private Shared ReadOnly c_Now As New Regex("\bNow\s*\(\s*\)", RegexOptions.IgnoreCase)
    Private Shared ReadOnly c_CStr As New Regex("\bCStr\s*\(", RegexOptions.IgnoreCase)
    Private Shared ReadOnly c_Attachment As New Regex("(?<![\[\w.])(\w+)\.(FileName|FileData|FileType)\b(?!\])", RegexOptions.IgnoreCase)

    Private m_Connection As OleDbConnection
    Private ReadOnly m_Parameters As New OleDbParameterCollection()

    Friend Sub New(ByVal connection As OleDbConnection)
        m_Connection = connection
    End Sub

    Public Overrides Property CommandText() As String
    ''' <summary>
    ''' The real OleDbCommand starts CommandTimeout at 30 seconds; here it starts at 0 and is never
    ''' passed on to the SQLite command, so no timeout applies.
    ''' </summary>
    Public Overrides Property CommandTimeout() As Integer
    Public Overrides Property CommandType() As CommandType = CommandType.Text
    Public Overrides Property DesignTimeVisible() As Boolean
    Public Overrides Property UpdatedRowSource() As UpdateRowSource

    Protected Overrides Property DbConnection() As DbConnection
        Get
            Return m_Connection
        End Get
        Set(ByVal value As DbConnection)
            m_Connection = DirectCast(value, OleDbConnection)
        End Set
    End Property

    Protected Overrides ReadOnly Property DbParameterCollection() As DbParameterCollection
        Get
            Return m_Parameters
        End Get
    End Property

    Protected Overrides Property DbTransaction() As DbTransaction

    Public Overrides Sub Cancel()
    End Sub

    Public Overrides Sub Prepare()
    End Sub

    Protected Overrides Function CreateDbParameter() As DbParameter
        Return New OleDbParameter(Nothing, Nothing)
    End Function

    Public Overrides Function ExecuteNonQuery() As Integer
        Using cmd As SqliteCommand = BuildCommand()
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Public Overrides Function ExecuteScalar() As Object
        Using cmd As SqliteCommand = BuildCommand()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
        Dim cmd As SqliteCommand = BuildCommand()
        Return New OleDbDataReader(cmd, cmd.ExecuteReader(behavior))
    End Function

    Private Function BuildCommand() As SqliteCommand
        Dim cmd As New SqliteCommand(Translate(CommandText), m_Connection.Inner)
        ' Positional binding: the k-th placeholder takes the k-th parameter added.
        For Each param As DbParameter In m_Parameters
            Dim value As Object = param.Value
            If value Is Nothing Then
                value = DBNull.Value
            End If
            cmd.Parameters.Add(New SqliteParameter() With {.Value = value})
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Turns Jet SQL into SQLite SQL; string literals are left as they are.
    ''' </summary>
    Friend Shared Function Translate(ByVal sql As String) As String
        If String.IsNullOrEmpty(sql) Then
            Return sql
        End If
        Dim result As New Text.StringBuilder()
        Dim position As Integer
        For Each literal As Match In c_Literal.Matches(sql)
            result.Append(TranslatePart(sql.Substring(position, literal.Index - position))).Append(literal.Value)
            position = literal.Index + literal.Length
        Next
        result.Append(TranslatePart(sql.Substring(position)))
        Return result.ToString()
    End Function

    Private Shared Function TranslatePart(ByVal sql As String) As String
        sql = c_Parameter.Replace(sql, "?")
        sql = c_Now.Replace(sql, "datetime('now','localtime')")
        sql = c_Attachment.Replace(sql, "[$1.$2]")

        ' CStr(x) -> CAST(x AS TEXT), x running to the matching bracket.
        Dim match As Match = c_CStr.Match(sql)
        While match.Success
            Dim depth As Integer = 1
            Dim i As Integer = match.Index + match.Length
            While i < sql.Length AndAlso depth > 0
                If sql(i) = "("c Then depth += 1
                If sql(i) = ")"c Then depth -= 1
                i += 1
            End While
            If depth > 0 Then Exit While
            Dim inner As String = sql.Substring(match.Index + match.Length, i - 1 - match.Index - match.Length)
            ' Jet's CStr of Null is an error, but CAST(NULL AS TEXT) gives NULL, so nulls pass
            ' through here; a SQLite REAL also keeps its decimal point (1.0 gives "1.0" where
            ' Jet's CStr gives "1").
            sql = sql.Substring(0, match.Index) & "CAST(" & inner & " AS TEXT)" & sql.Substring(i)
            match = c_CStr.Match(sql, match.Index + 1)
        End While

        Return sql
    End Function

End Class

''' <summary>
''' The rows of a command. Like Jet's reader without KeyInfo it reports no key columns, so
''' DataTable.Load adds no primary key.
''' </summary>
Public NotInheritable Class OleDbDataReader
    Inherits DbDataReader

    Private ReadOnly m_Command As SqliteCommand
    Private ReadOnly m_Reader As SqliteDataReader

    Friend Sub New(ByVal command As SqliteCommand, ByVal reader As SqliteDataReader)
        m_Command = command
        m_Reader = reader
    End Sub

    Public Overrides ReadOnly Property Depth() As Integer
        Get
            Return m_Reader.Depth
        End Get
    End Property

    Public Overrides ReadOnly Property FieldCount() As Integer
        Get
            Return m_Reader.FieldCount
        End Get
    End Property

    Public Overrides ReadOnly Property HasRows() As Boolean
        Get
            Return m_Reader.HasRows
        End Get
    End Property

    Public Overrides ReadOnly Property IsClosed() As Boolean
        Get
            Return m_Reader.IsClosed
        End Get
    End Property

    Public Overrides ReadOnly Property RecordsAffected() As Integer
        Get
            Return m_Reader.RecordsAffected
        End Get
    End Property

    Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
        Get
            Return m_Reader(ordinal)
        End Get
    End Property

    Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
        Get
            Return m_Reader(name)
        End Get
    End Property

    Public Overrides Function GetSchemaTable() As DataTable
        ' The real OleDbDataReader returns a table that describes each column; this stub returns
        ' Nothing, and that is how it reports no key columns.
        Return Nothing
    End Function

    Public Overrides Function GetName(ByVal ordinal As Integer) As String
        Return m_Reader.GetName(ordinal)
    End Function

    Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
        Return m_Reader.GetFieldType(ordinal)
    End Function

    Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
        Return m_Reader.GetDataTypeName(ordinal)
    End Function

    Public Overrides Function GetOrdinal(ByVal name As String) As Integer
        Return m_Reader.GetOrdinal(name)
    End Function

    Public Overrides Function Read() As Boolean
        Return m_Reader.Read()
    End Function

    Public Overrides Function NextResult() As Boolean
        Return m_Reader.NextResult()
    End Function

    Public Overrides Sub Close()
        m_Reader.Close()
        m_Command.Dispose()
    End Sub

    Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
        Return m_Reader.GetValue(ordinal)
    End Function

    Public Overrides Function GetValues(ByVal values() As Object) As Integer
        Return m_Reader.GetValues(values)
    End Function

    Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
        Return m_Reader.IsDBNull(ordinal)
    End Function

    Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
        Return m_Reader.GetBoolean(ordinal)
    End Function

    Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
        Return m_Reader.GetByte(ordinal)
    End Function

    Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
        Return m_Reader.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
    End Function

    Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
        Return m_Reader.GetChar(ordinal)
    End Function

    Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
        Return m_Reader.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
    End Function

    Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
        Return m_Reader.GetDateTime(ordinal)
    End Function

    Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
        Return m_Reader.GetDecimal(ordinal)
    End Function

    Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
        Return m_Reader.GetDouble(ordinal)
    End Function

    Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
        Return m_Reader.GetFloat(ordinal)
    End Function

    Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
        Return m_Reader.GetGuid(ordinal)
    End Function

    Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
        Return m_Reader.GetInt16(ordinal)
    End Function

    Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
        Return m_Reader.GetInt32(ordinal)
    End Function

    Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
        Return m_Reader.GetInt64(ordinal)
    End Function

    Public Overrides Function GetString(ByVal ordinal As Integer) As String
        Return m_Reader.GetString(ordinal)
    End Function

    Public Overrides Function GetEnumerator() As IEnumerator
        Return New DbEnumerator(Me)
    End Function

End Class
