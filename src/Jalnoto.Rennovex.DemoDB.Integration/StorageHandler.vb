' Every query goes through ExecuteSQL or ExecuteReader, which reorder the arguments to match the
' @paramN placeholders, bind them by position and log the statement and its duration. Profiles and
' settings are stored in RENNOVEX_Profil and Schalter. An export or import run is bracketed by
' StartExport or StartImport and FinishExport or FinishImport. The start clears the key, document
' and temp tables and m_Processed, and it writes a RENNOVEX_Protokoll row whose ID stays in the
' profile until the finish closes that row. LoadData runs the SQL built by RennovexIdMapping once
' per table definition in each run, and it sends statements wrapped in braces to ExecuteSub_
' methods found by reflection. StoreData updates or inserts row by row.
Imports System.Data.Common
Imports System.Data.OleDb
Imports Jalnoto.Rennovex.DemoDB.Integration.My.Resources
Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

''' <summary>
''' Holds one open OLE DB connection to an Access file for its whole lifetime. It serves both as
''' IStorage for the framework and as the trace listener writing into RENNOVEX_Log.
''' </summary>
Friend Class StorageHandler
    Inherits TraceListener
    Implements IStorage

#Region "Consts"

    ''' <summary>
    ''' Root of the identifiers this class generates: it becomes the GeneratorRennovexId of a new
    ''' archive and the prefix of each id from GetNewDocumentId.
    ''' </summary>
    Private Const c_RootRennovexId As String = "2.16.756.5.30.1.106.1.11.1.99"
    ''' <summary>
    ''' Profile parameter key that carries the RENNOVEX_Protokoll row ID from StartProtocoll to
    ''' FinishProtocoll; FinishProtocoll sets it back to Nothing.
    ''' </summary>
    Private Const c_ProtocolParameter As String = "DemoDB.ProtocolID"

#End Region

#Region "Public Consts"

    Public Const c_ParameterDisableValidation As String = "Storage.DisableValidation" 'Optional, enhancement for MTC 2007, but will be disabled by default from 2.1.0 onwards.
    Public Const c_ParameterChangeNames As String = "Storage.ChangeNames" 'Optional, used to resolve table name collisions.

#End Region

#Region "Private Class Members"

    Private Shared ReadOnly c_ParameterRegex As New System.Text.RegularExpressions.Regex("@param\d+\b")
    ''' <summary>
    ''' Any single character that is not an ASCII letter or digit; ToValidName replaces each match
    ''' with an underscore.
    ''' </summary>
    Private Shared ReadOnly c_InvalidCharsRegex As New System.Text.RegularExpressions.Regex("([^a-zA-Z0-9])")
    ''' <summary>
    ''' Opened in the constructor and kept open until Dispose; every query and every log write runs
    ''' on it.
    ''' </summary>
    Private m_Connection As IDbConnection
    Private m_Database As String
    ''' <summary>
    ''' Table definitions already loaded in the current run, keyed by GetHashCode, with unused
    ''' values. It is cleared at the start and finish of each export and import, so LoadData runs
    ''' each table's SQL once per run.
    ''' </summary>
    Private m_Processed As New Dictionary(Of Integer, Object)

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Requires an existing file and opens the connection here, so a provider or file error
    ''' surfaces from the constructor rather than on the first query.
    ''' </summary>
    Public Sub New(ByVal mdbPath As String)
        MyBase.New()

        If String.IsNullOrEmpty(mdbPath) Then
            Throw New ArgumentNullException("mdbPath")
        End If
        If Not IO.File.Exists(mdbPath) Then
            Throw New IO.FileNotFoundException()
        End If

        If LogFacade.IsInfoEnabled Then
            LogFacade.LogInfo(c_TraceSource, "New FrameworkWrapper(mdbPath)")
        End If

        ' The connection must exist before InitializeLogging runs, because that method registers
        ' this listener only when m_Connection is set.
        m_Connection = InitializeConnection(mdbPath)
        m_Database = mdbPath

        InitializeLogging()
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' The path to the database.
    ''' </summary>
    Friend ReadOnly Property Database() As String
        Get
            Return m_Database
        End Get
    End Property

    ''' <summary>
    ''' Opens a new connection to the same database (Core's ProfileConnection calls it for the
    ''' filter designer); the caller disposes it.
    ''' </summary>
    Public Function CreateConnection() As IDbConnection
        ' Each call opens a separate connection with the same provider choice, independent of
        ' m_Connection, so closing it leaves this handler's own connection open.
        Return InitializeConnection(m_Database)
    End Function

#End Region

#Region "Private Shared Methods"

    ''' <summary>
    ''' Builds an OLE DB connection string from the file path and returns the connection already
    ''' opened; an exception from Open propagates to the caller.
    ''' </summary>
    Private Shared Function InitializeConnection(ByVal path As String) As IDbConnection
        Dim builder As New OleDbConnectionStringBuilder()

        ' The extension test ignores case, so "Data.ACCDB" gets the ACE provider, while ".mdb" or
        ' any other extension gets the Jet provider.
        If path.EndsWith(".accdb", StringComparison.OrdinalIgnoreCase) Then
            builder.Provider = "Microsoft.ACE.OLEDB.12.0"
        Else
            builder.Provider = "Microsoft.Jet.OLEDB.4.0"
        End If
        builder.DataSource = path

        If LogFacade.IsInfoEnabled Then
            LogFacade.LogInfo(c_TraceSource, _
                String.Format(Globalization.CultureInfo.InvariantCulture, "Creating new connection: {0}", builder.ConnectionString))
        End If

        InitializeConnection = New OleDbConnection(builder.ConnectionString)
        InitializeConnection.Open()
    End Function

    ''' <summary>
    ''' Renames a table and its columns to names made only of letters, digits and underscores, but
    ''' only when the profile sets Storage.ChangeNames to a non-empty value.
    ''' </summary>
    Private Shared Sub CheckNames(ByVal profile As ProfileConfiguration, ByVal tableDefinition As Table, ByVal currentData As DataTable)
        If Not String.IsNullOrEmpty(profile.Parameter(c_ParameterChangeNames)) Then

            ' The set of definitions already renamed is kept in the profile under
            ' Storage.ChangeNames.Result, so every call with the same profile shares it; the first
            ' call creates it.
            Dim namesCollisions As Hashtable = CType(profile.Parameter("Storage.ChangeNames.Result"), Hashtable)
            If namesCollisions Is Nothing Then
                namesCollisions = New Hashtable()
                profile.Parameter("Storage.ChangeNames.Result") = namesCollisions
            End If

            ' Renaming twice would append the friendly name again, so each definition, keyed by
            ' its hash, is renamed only once. The definition and currentData are changed together
            ' so that later lookups by the new name find both.
            If Not namesCollisions.ContainsKey(tableDefinition.GetHashCode()) Then
                tableDefinition.Name = ToValidName(tableDefinition.Name, tableDefinition.FriendlyName)
                currentData.TableName = tableDefinition.Name
                namesCollisions.Add(tableDefinition.GetHashCode(), True)

                Dim col As DataColumn
                For Each colDef As Column In tableDefinition.Columns
                    ' The DataColumn is looked up under its old name before colDef is renamed;
                    ' swapping these two steps would search currentData for a name it does not
                    ' have yet.
                    col = currentData.Columns(colDef.Name)
                    colDef.Name = ToValidName(colDef.Name, colDef.FriendlyName)
                    col.ColumnName = colDef.Name
                Next
            End If

        End If
    End Sub

    ''' <summary>
    ''' Joins both names with a colon and replaces every non-alphanumeric character, the colon
    ''' included. For example, "KD-Nr" and "Kunden Nr" give "KD_Nr_Kunden_Nr".
    ''' </summary>
    Private Shared Function ToValidName(ByVal oldName As String, ByVal friendlyName As String) As String
        Return c_InvalidCharsRegex.Replace(oldName & ":" & friendlyName, "_")
    End Function

#End Region

#Region "Private Methods"

    Private Sub InitializeLogging()
        ' Only a handler with an open connection is registered with LogFacade; Dispose unregisters
        ' it again.
        If m_Connection IsNot Nothing Then
            LogFacade.Register(Me)
        End If
    End Sub

#Region "ExecuteSQL"

    ''' <summary>
    ''' Every parameter is an OleDbParameter whose database type is inferred from the value.
    ''' </summary>
    Private Shared Function BuildParameter(ByVal name As String, ByVal param As Object) As DbParameter
        Return New OleDbParameter(name, param)
    End Function

    ''' <summary>
    ''' Collects the first column of every row as invariant text; a DBNull value becomes an empty
    ''' string through Convert.ToString.
    ''' </summary>
    Private Shared Function ToStringList(ByVal dt As DataTable) As List(Of String)
        Dim retVal As New List(Of String)

        For Each dr As DataRow In dt.Rows
            retVal.Add(Convert.ToString(dr(0), Globalization.CultureInfo.InvariantCulture))
        Next

        Return retVal
    End Function

    ''' <summary>
    ''' Executes an SQL text that references methods defined in this class using the syntax '{methodName(param1, param2, ..., paramN)}'.
    ''' </summary>
    Private Sub ExecuteSub(ByVal data As ExportData, ByVal definition As String)
        ' The definition is logged before it is checked, so empty definitions are logged too.
        If LogFacade.IsInfoEnabled Then
            LogFacade.LogInfo(String.Format(Globalization.CultureInfo.InvariantCulture, Resources.StorageHandler_Log_SQLSub, definition))
        End If

        ' An empty or Nothing definition does nothing beyond the log entry.
        If Not String.IsNullOrEmpty(definition) Then
            definition = definition.Trim()
            ' The name runs from after the opening brace up to the first parenthesis, so
            ' "{CheckRennovexKeys()}" yields "CheckRennovexKeys".
            Dim methodName As String = definition.Substring(1, definition.IndexOf("("c) - 1)

            ' Splitting on both brackets leaves the argument text in element 1. For example,
            ' "{RegisterRennovexKey(Kunde,42)}" gives "Kunde,42" and then the strings "Kunde" and
            ' "42"; arguments are not trimmed or converted here.
            Dim parts() As String = definition.Split("()".ToCharArray())
            Dim params() As Object = parts(1).Split(",".ToCharArray())
            If params IsNot Nothing AndAlso params.Length = 0 Then
                params = {data}
            Else
                params = {data, params}
            End If

            ' Only instance methods named ExecuteSub_ followed by the parsed name are reached,
            ' whether public or private. The target takes an ExportData followed by a ParamArray,
            ' as ExecuteSub_RegisterRennovexKey and ExecuteSub_CheckRennovexKeys do, so the string
            ' array passed after data fills that ParamArray.
            Dim minfo As System.Reflection.MethodInfo = Me.GetType().GetMethod("ExecuteSub_" & _
                methodName, Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or _
                Reflection.BindingFlags.Instance)
            ' Through reflection, an exception thrown by the target arrives wrapped in a
            ' TargetInvocationException.
            minfo.Invoke(Me, params)
        End If
    End Sub

    ''' <summary>
    ''' Executes a non-SELECT SQL statement in the database.
    ''' </summary>
    ''' <returns>The number of rows affected.</returns>
    Friend Function ExecuteSQL(ByVal sql As String, ByVal ParamArray parameters As Object()) As Integer
        ' Now.Ticks is read before logging, so the logged duration includes the LogSQL call as
        ' well as the statement.
        Dim startTime As Long = Now.Ticks
        LogSQL(sql, parameters)
        Dim returnValue As Integer = InternalExecuteSQL(sql, parameters)
        LogSQLTiming(startTime, sql, parameters)
        Return returnValue
    End Function

    ''' <summary>
    ''' Runs the command on the shared connection without logging; WriteLog calls this method
    ''' directly, so writing a log row does not itself produce SQL log entries.
    ''' </summary>
    Private Function InternalExecuteSQL(ByVal sql As String, ByVal ParamArray parameters As Object()) As Integer
        Dim cmd As IDbCommand = m_Connection.CreateCommand()

        cmd.CommandText = sql
        Dim paramIndex As Integer
        If parameters IsNot Nothing Then
            ' Values are bound in the order their placeholders appear in the text, not in argument
            ' order, because OLE DB matches parameters by position.
            For Each param As Object In ReorderParameters(sql, parameters)
                ' Nothing is bound as DBNull, so each later value keeps its position.
                cmd.Parameters.Add(BuildParameter("param" & paramIndex, If(param, DBNull.Value)))
                paramIndex += 1
            Next
        End If

        Try
            ' Returns the affected row count reported by the provider.
            Return cmd.ExecuteNonQuery()
        Catch ex As System.Exception
            ' The failing SQL text is attached under the key SQL, and Throw then rethrows while
            ' keeping the original stack trace.
            ex.Data("SQL") = sql
            Throw
        Finally
            ' The command is disposed on every path; the connection stays open for the next call.
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Executes a SELECT SQL statement and returns the result set as a DataTable.
    ''' </summary>
    Friend Function ExecuteReader(ByVal sql As String, ByVal ParamArray parameters As Object()) As DataTable
        Dim startTime As Long = Now.Ticks
        LogSQL(sql, parameters)
        Dim returnValue As DataTable = InternalExecuteReader(sql, parameters)
        LogSQLTiming(startTime, sql, parameters)
        Return returnValue
    End Function

    ''' <summary>
    ''' Loads the whole result into a DataTable with invariant locale, so the reader is closed
    ''' before the table is returned and the connection is free for the next command.
    ''' </summary>
    Private Function InternalExecuteReader(ByVal sql As String, ByVal ParamArray parameters As Object()) As DataTable
        Dim cmd As IDbCommand = m_Connection.CreateCommand()

        cmd.CommandText = sql
        Dim paramIndex As Integer
        If parameters IsNot Nothing Then
            For Each param As Object In ReorderParameters(sql, parameters)
                ' Nothing is bound as DBNull, so each later value keeps its position.
                cmd.Parameters.Add(BuildParameter("param" & paramIndex, If(param, DBNull.Value)))
                paramIndex += 1
            Next
        End If

        Try
            Using reader As IDataReader = cmd.ExecuteReader()
                InternalExecuteReader = New DataTable()
                InternalExecuteReader.Locale = Globalization.CultureInfo.InvariantCulture
                InternalExecuteReader.Load(reader)
            End Using
        Catch ex As System.Exception
            ex.Data("SQL") = sql
            Throw
        Finally
            cmd.Dispose()
        End Try

    End Function

    Private Shared Function ReorderParameters(ByVal sql As String, ByVal ParamArray parameters As Object()) As Object()
        If parameters IsNot Nothing Then
            Dim retVal As New ArrayList()
            For Each match As System.Text.RegularExpressions.Match In c_ParameterRegex.Matches(sql)
                Dim index As Integer
                ' Substring(6) skips "@param" and leaves the digits, so "@param12" yields index
                ' 12.
                If Integer.TryParse(match.Value.Substring(6), index) Then
                    retVal.Add(parameters(index))
                End If
            Next
            Return retVal.ToArray()
        Else
            ' Without arguments, Nothing is returned; both callers test parameters for Nothing
            ' before they call this method.
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The duration is the tick difference since start, shown as a TimeSpan, and the parameters are
    ''' joined with semicolons; nothing is computed unless debug logging is on.
    ''' </summary>
    Private Shared Sub LogSQLTiming(ByVal start As Long, ByVal sql As String, ByVal ParamArray parameters As Object())
        If LogFacade.IsDebugEnabled Then
            LogFacade.LogDebug(c_TraceSource, String.Format(Globalization.CultureInfo.InvariantCulture, Resources.StorageHandler_Log_SQLTiming, sql, _
                Join(parameters, ";"), New TimeSpan(Now.Ticks - start).ToString()))
        End If
    End Sub

    ''' <summary>
    ''' Logs the statement and its semicolon-joined arguments before execution, at info level only.
    ''' </summary>
    Private Shared Sub LogSQL(ByVal sql As String, ByVal ParamArray parameters As Object())
        If LogFacade.IsInfoEnabled Then
            LogFacade.LogInfo(c_TraceSource, String.Format(Globalization.CultureInfo.InvariantCulture, Resources.StorageHandler_Log_SQL, sql, Join(parameters, ";")))
        End If
    End Sub

#End Region

#Region "Execute Subs"

    ''' <summary>
    ''' Combines the root id, the fixed segment 7, the absolute hash codes of the machine and user
    ''' names, and the current ticks, so ids from one machine and user differ by the time of the
    ''' call.
    ''' </summary>
    Private Shared Function GetNewDocumentId() As String
        Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0}.7.{1}.{2}.{3}", _
                            c_RootRennovexId, Math.Abs(My.Computer.Name.GetHashCode()), Math.Abs(My.User.Name.GetHashCode()), Now.Ticks)
    End Function

#End Region

#End Region

#Region "IStorage Implementation"

    Public Sub AddAnnex(ByVal profile As ProfileConfiguration, ByVal arch As Archive) Implements IStorage.AddAnnex
    End Sub

    Public Sub DeleteProfileConfiguration(ByVal name As String) Implements IStorage.DeleteProfileConfiguration
        If String.IsNullOrEmpty(name) Then
            Throw New ArgumentNullException("name")
        End If

        ExecuteSQL("DELETE FROM RENNOVEX_Profil WHERE (ProfilName = @param0)", name)
    End Sub

    Public Sub DeleteSetting(ByVal section As String, ByVal key As String) Implements IStorage.DeleteSetting
        If String.IsNullOrEmpty(section) Then
            Throw New ArgumentNullException("section")
        End If
        If String.IsNullOrEmpty(key) Then
            Throw New ArgumentNullException("key")
        End If

        ' Settings of this framework are kept under sections prefixed "rennovex.".
        section = "rennovex." & section
        ExecuteSQL("DELETE FROM Schalter WHERE (Sektion = @param0) AND (Schalter = @param1)", section, key)
    End Sub

    Public Sub InitializeNewArchive(ByVal profile As ProfileConfiguration, ByVal arch As Archive) Implements IStorage.InitializeNewArchive
        If profile Is Nothing Then
            Throw New ArgumentNullException("profile")
        End If
        If arch Is Nothing Then
            Throw New ArgumentNullException("arch")
        End If

        ' Every new archive gets language "DE" and a fresh id from GetNewDocumentId, with
        ' c_RootRennovexId as its generator id.
        arch.Language = "DE"
        arch.RennovexId = GetNewDocumentId()
        arch.GeneratorRennovexId = c_RootRennovexId

        ' Any non-empty value of Storage.DisableValidation, even "false", switches validation off;
        ' an empty or missing value leaves the archive's mode as it was.
        If Not String.IsNullOrEmpty(profile.Parameter(c_ParameterDisableValidation)) Then
            arch.Validation = ValidationMode.None
        End If
    End Sub

    Public Function ListProfileConfigurations() As String() Implements IStorage.ListProfileConfigurations
        ' Returns one name per stored profile row, taken from the first column.
        Return ToStringList(ExecuteReader("SELECT ProfilName FROM RENNOVEX_Profil")).ToArray()
    End Function

    Public Function ListSettings(ByVal section As String) As IList(Of String) Implements IStorage.ListSettings
        If String.IsNullOrEmpty(section) Then
            Throw New ArgumentNullException("section")
        End If

        section = "rennovex." & section
        Return ToStringList(ExecuteReader("SELECT Schalter FROM Schalter WHERE (Sektion = @param0)", section))
    End Function

    Public Sub StartExport(ByVal profile As ProfileConfiguration, ByVal arch As Archive) Implements IStorage.StartExport
        ' StartProtocoll throws on a Nothing profile before any table is cleared.
        StartProtocoll(profile, "EXPORT")
        ' Emptying RENNOVEX_Key restarts RennovexKey numbering at 1 for each run, since
        ' ExecuteSub_CheckRennovexKeys counts on from the current maximum.
        ExecuteSQL("DELETE FROM RENNOVEX_Key")
        ExecuteSQL("DELETE FROM RENNOVEX_Dokument")
        ExecuteSQL("DELETE FROM RENNOVEX_TempTabelle")
        ' Clearing m_Processed lets LoadData load every table again in the new run.
        m_Processed.Clear()
    End Sub

    Public Sub FinishExport(ByVal profile As ProfileConfiguration, ByVal arch As Archive, ByVal success As Boolean) Implements IStorage.FinishExport
        ' Closes the RENNOVEX_Protokoll row whose ID StartExport stored in the profile and records
        ' success.
        FinishProtocoll(profile, success)
        m_Processed.Clear()
    End Sub

    Public Function LoadData(ByVal profile As ProfileConfiguration, ByVal arch As Archive, ByVal tableDefinition As Table, _
                             ByVal currentData As DataTable, ByVal relationData As DataTable, ByVal sourceRelation As Relation) As DataTable Implements IStorage.LoadData
        If profile Is Nothing Then
            Throw New ArgumentNullException("profile")
        End If
        If arch Is Nothing Then
            Throw New ArgumentNullException("arch")
        End If
        If tableDefinition Is Nothing Then
            Throw New ArgumentNullException("tableDefinition")
        End If
        If currentData Is Nothing Then
            Throw New ArgumentNullException("currentData")
        End If

        Dim newData As DataTable = Nothing
        Dim data As ExportData = Nothing
        Dim currentSQL As String = Nothing
        ' Names are made valid first, so the SQL below is built from the renamed definition when
        ' Storage.ChangeNames is set.
        CheckNames(profile, tableDefinition, currentData)
        ' A definition already seen in this run skips all SQL and the annex step, and currentData
        ' is returned unchanged.
        If Not m_Processed.ContainsKey(tableDefinition.GetHashCode()) Then
            m_Processed.Add(tableDefinition.GetHashCode(), Nothing)

            'Add RennovexKey to each row in local database

            Dim sql As String = RennovexIdMapping.BuildSQL(Me, profile, tableDefinition)
            Try

                ' The built text is split at lines holding only GO between CRLFs, and empty pieces
                ' are dropped. Pieces that start with a brace are sub calls; all other pieces are
                ' run as queries.
                For Each currentSQL In sql.Split(New String() {vbCrLf & "GO" & vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                    If currentSQL.StartsWith("{", StringComparison.Ordinal) Then
                        ' One ExportData is created on the first sub call and shared by the later
                        ' ones; the Finally block disposes it.
                        If data Is Nothing Then
                            data = New ExportData(profile, arch, tableDefinition, currentData, relationData, sourceRelation)
                        End If
                        ExecuteSub(data, currentSQL)
                    Else
                        ' Every query receives the same mapping parameter values, and
                        ' ReorderParameters picks the ones its placeholders name.
                        newData = ExecuteReader(currentSQL, RennovexIdMapping.ParameterValues(profile))
                        If newData.Rows.Count > 0 Then
                            ' Types are aligned first so that Merge does not meet a column whose
                            ' type differs from currentData; AcceptChanges then marks the merged
                            ' rows unchanged.
                            ConvertDataTypes(currentData, newData)
                            currentData.Merge(newData)
                            currentData.AcceptChanges()
                        End If
                    End If
                Next

            Catch ex As ConstraintException
                ' currentSQL holds the statement that was running when the exception came, which
                ' is attached to help locate it.
                If Not String.IsNullOrEmpty(currentSQL) Then
                    ex.Data.Add("SQL", currentSQL)
                End If
                ' Row errors of both tables are attached as well; newData is still Nothing if no
                ' query has run yet, and AppendTableError skips a Nothing table.
                AppendTableError(ex, currentData)
                AppendTableError(ex, newData)
                Throw
            Finally
                If data IsNot Nothing Then
                    data.Dispose()
                End If
            End Try

            ' The annex step runs only after every statement has succeeded, with the filled
            ' currentData.
            RennovexIdMapping.AddAnnex(Me, profile, arch, tableDefinition, currentData)
        End If

        Return currentData
    End Function

    Public Function LoadProfileConfiguration(ByVal name As String) As String Implements IStorage.LoadProfileConfiguration
        If String.IsNullOrEmpty(name) Then
            Throw New ArgumentNullException("name")
        End If

        Dim dt As DataTable = ExecuteReader("SELECT ProfilDaten FROM RENNOVEX_Profil WHERE (ProfilName = @param0)", name)
        ' Anything other than exactly one row, whether none or duplicates, gives an empty string.
        If dt.Rows.Count = 1 Then
            Return Convert.ToString(dt.Rows(0).Item("ProfilDaten"), Globalization.CultureInfo.InvariantCulture)
        Else
            Return String.Empty
        End If
    End Function

    Public Function ReadSetting(ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String Implements IStorage.ReadSetting
        If String.IsNullOrEmpty(section) Then
            Throw New ArgumentNullException("section")
        End If
        If String.IsNullOrEmpty(key) Then
            Throw New ArgumentNullException("key")
        End If

        section = "rennovex." & section
        Dim dt As DataTable = ExecuteReader("SELECT Wert FROM Schalter WHERE (Sektion = @param0) AND (Schalter = @param1)", section, key)
        ' The default comes back when the key is missing or occurs more than once.
        If dt.Rows.Count = 1 Then
            Return Convert.ToString(dt.Rows(0).Item("Wert"), Globalization.CultureInfo.InvariantCulture)
        Else
            Return defaultValue
        End If
    End Function

    Public Sub SaveProfileConfiguration(ByVal name As String, ByVal data As String) Implements IStorage.SaveProfileConfiguration
        If String.IsNullOrEmpty(name) Then
            Throw New ArgumentNullException("name")
        End If
        If String.IsNullOrEmpty(data) Then
            Throw New ArgumentNullException("data")
        End If

        Dim sql As String
        ' An existing name is updated and a new one inserted. The argument order differs between
        ' the two statements so that each follows its own @param numbering.
        If Array.IndexOf(ListProfileConfigurations(), name) > -1 Then 'Update
            sql = "UPDATE RENNOVEX_Profil SET ProfilDaten = @param0, UpdateID = 'rennovex', UpdateDatum = Now() WHERE (ProfilName = @param1)"
            ExecuteSQL(sql, data, name)
        Else 'Insert
            sql = "INSERT INTO RENNOVEX_Profil (ProfilName, ProfilDaten, InsertID, InsertDatum) VALUES (@param0, @param1, 'rennovex', Now())"
            ExecuteSQL(sql, name, data)
        End If
    End Sub

    Public Sub SaveSetting(ByVal section As String, ByVal key As String, ByVal value As String) Implements IStorage.SaveSetting
        If String.IsNullOrEmpty(section) Then
            Throw New ArgumentNullException("section")
        End If
        If String.IsNullOrEmpty(key) Then
            Throw New ArgumentNullException("key")
        End If
        ' A Nothing value is stored as an empty string.
        If value Is Nothing Then
            value = String.Empty
        End If

        Dim sql As String
        ' ListSettings adds the "rennovex." prefix itself, so the section is prefixed only after
        ' that call. Prefixing first would look up "rennovex.rennovex.".
        If ListSettings(section).IndexOf(key) > -1 Then 'Update
            section = "rennovex." & section
            sql = "UPDATE Schalter SET Wert = @param0, UpdateID = 'rennovex', UpdateDatum = Now() WHERE (Sektion = @param1) AND (Schalter = @param2)"
            ExecuteSQL(sql, value, section, key)
        Else 'Insert
            section = "rennovex." & section
            sql = "INSERT INTO Schalter (Sektion, Schalter, Wert, InsertID, InsertDatum) VALUES (@param0, @param1, @param2, 'rennovex', Now())"
            ExecuteSQL(sql, section, key, value)
        End If
    End Sub

    ''' <summary>
    ''' Same preparation as StartExport, with IMPORT as the protocol action.
    ''' </summary>
    Public Sub StartImport(ByVal profile As ProfileConfiguration, ByVal arch As Archive) Implements IStorage.StartImport
        StartProtocoll(profile, "IMPORT")
        ExecuteSQL("DELETE FROM RENNOVEX_Key")
        ExecuteSQL("DELETE FROM RENNOVEX_Dokument")
        ExecuteSQL("DELETE FROM RENNOVEX_TempTabelle")
        m_Processed.Clear()
    End Sub

    Public Sub FinishImport(ByVal profile As ProfileConfiguration, ByVal arch As Archive, ByVal success As Boolean) Implements IStorage.FinishImport
        FinishProtocoll(profile, success)
        m_Processed.Clear()
    End Sub

    Public Sub StoreAnnex(ByVal profile As ProfileConfiguration, ByVal arch As Archive) Implements IStorage.StoreAnnex
    End Sub

    Public Sub StoreData(ByVal profile As ProfileConfiguration, ByVal arch As Archive, ByVal tableDefinition As Table, _
                         ByVal currentData As DataTable, ByVal parentData As DataTable, ByVal parentRelation As Relation) Implements IStorage.StoreData
        If profile Is Nothing Then
            Throw New ArgumentNullException("profile")
        End If
        If arch Is Nothing Then
            Throw New ArgumentNullException("arch")
        End If
        If tableDefinition Is Nothing Then
            Throw New ArgumentNullException("tableDefinition")
        End If
        If currentData Is Nothing Then
            Throw New ArgumentNullException("currentData")
        End If

        'Process data of tableName
        Dim checkSql As String = RennovexIdMapping.BuildCheckSQL(Me, profile, tableDefinition)
        ' The three statements are built once per call and reused for every row.
        Dim updateSql As String = RennovexIdMapping.BuildUpdateSQL(Me, profile, tableDefinition)
        Dim insertSql As String = RennovexIdMapping.BuildInsertSQL(Me, profile, tableDefinition)
        Dim countAffectedRows As Integer
        Dim targetDt As DataTable
        ' Each row is checked, then updated when exactly one match exists and inserted otherwise.
        ' A statement that affects no row stops the loop with a DataException, and rows stored
        ' before it stay stored.
        For Each dr As DataRow In currentData.Rows
            ' ItemArray is passed as the parameter array, so @paramN in the generated SQL
            ' picks column N of the row. The column order of currentData must therefore match
            ' what RennovexIdMapping built the statements for.
            targetDt = ExecuteReader(checkSql, dr.ItemArray)
            If targetDt.Rows.Count = 1 Then
                countAffectedRows = ExecuteSQL(updateSql, dr.ItemArray)
            Else
                countAffectedRows = ExecuteSQL(insertSql, dr.ItemArray)
            End If
            If countAffectedRows <= 0 Then
                Throw New DataException(Resources.StorageHandler_Exception_NoDataStored)
            End If
        Next
    End Sub

#End Region

#Region "Protocol Handling"

    Private Sub StartProtocoll(ByVal profile As ProfileConfiguration, ByVal action As String)
        If profile Is Nothing Then
            Throw New ArgumentNullException("profile")
        End If

        Const sql As String = "INSERT INTO RENNOVEX_Protokoll (Vorgang, Profil, Start) VALUES (@param0, @param1, Now())"
        ExecuteSQL(sql, action, profile.Name)

        ' The highest ID is read right after the insert, on the same connection, and taken as the
        ' new protocol row's ID.
        Dim dt As DataTable = ExecuteReader("SELECT MAX(ID) FROM RENNOVEX_Protokoll")
        ' The ID is kept in the profile so that FinishProtocoll can find the row to close.
        profile.Parameter(c_ProtocolParameter) = CInt(dt.Rows(0).Item(0))
    End Sub

    Private Sub FinishProtocoll(ByVal profile As ProfileConfiguration, ByVal success As Boolean)
        If profile Is Nothing Then
            Throw New ArgumentNullException("profile")
        End If

        ' Ende and Erfolgreich are set on the row from StartProtocoll, and the parameter is then
        ' cleared so that the ID is not reused.
        ExecuteSQL("UPDATE RENNOVEX_Protokoll SET Ende = Now(), Erfolgreich = @param0 WHERE (ID = @param1)", success, profile.Parameter(c_ProtocolParameter))
        profile.Parameter(c_ProtocolParameter) = Nothing
    End Sub

#End Region

#Region "Conversion Handling"

    ''' <summary>
    ''' Adds one entry for each row that has an error, keyed "table.index" with the zero-based
    ''' position among all rows; for example, the fourth row of Kunde gives "Kunde.3". An unnamed
    ''' table uses "tbl".
    ''' </summary>
    Private Shared Sub AppendTableError(ByVal ex As System.Exception, ByVal dt As DataTable)
        If dt IsNot Nothing Then
            Dim tableName As String = dt.TableName
            If String.IsNullOrEmpty(tableName) Then
                tableName = "tbl"
            End If

            Dim row As Integer
            For Each dr As DataRow In dt.Rows
                If dr.HasErrors Then
                    ex.Data.Add(String.Format(Globalization.CultureInfo.InvariantCulture, "{0}.{1}", tableName, row), dr.RowError)
                End If
                row += 1
            Next
        End If
    End Sub

#Region "Type Conversion"

    ''' <summary>
    ''' Replaces columns of a freshly loaded table whose type has to match currentData: a TimeSpan
    ''' target column gets the time of a DateTime, and a Boolean target column gets a converted
    ''' value. Other types, and columns missing from newTable, are left as loaded.
    ''' </summary>
    Private Shared Sub ConvertDataTypes(ByVal originalTable As DataTable, ByVal newTable As DataTable)
        If originalTable IsNot Nothing AndAlso newTable IsNot Nothing AndAlso newTable.Rows.Count > 0 _
                AndAlso Not originalTable Is newTable Then
            Dim newColumn As DataColumn
            Dim currentColumn As DataColumn
            For Each currentColumn In originalTable.Columns
                If newTable.Columns.Contains(currentColumn.ColumnName) Then
                    newColumn = Nothing
                    ' The target column's type decides the conversion; IsAssignableFrom with a
                    ' structure type matches only that exact type.
                    If GetType(TimeSpan).IsAssignableFrom(currentColumn.DataType) Then
                        newColumn = ConvertTimeSpan(currentColumn.ColumnName, newTable)
                    ElseIf GetType(Boolean).IsAssignableFrom(currentColumn.DataType) Then
                        newColumn = ConvertBoolean(currentColumn.ColumnName, newTable)
                    End If

                    If newColumn IsNot Nothing Then
                        ' The original column is removed and the converted one takes its name, so
                        ' Merge matches it to currentData's column.
                        newTable.Columns.Remove(currentColumn.ColumnName)
                        newColumn.ColumnName = currentColumn.ColumnName
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns a new TimeSpan column filled from the DateTime column, or Nothing when the loaded
    ''' column is not a DateTime. For example, a value of 14:30 on any date becomes 14:30:00.
    ''' </summary>
    Private Shared Function ConvertTimeSpan(ByVal columnName As String, ByVal newTable As DataTable) As DataColumn
        'Get column
        ConvertTimeSpan = Nothing
        Dim dtColumn As DataColumn = newTable.Columns(columnName)

        If GetType(DateTime).IsAssignableFrom(dtColumn.DataType) Then
            ' Added without a name, the column gets a generated name until ConvertDataTypes
            ' renames it.
            ConvertTimeSpan = newTable.Columns.Add(Nothing, GetType(TimeSpan))

            'Convert columns by iterating through the rows returned in the query
            For Each currentRow As DataRow In newTable.Rows

                'Convert only if data exists
                If Not DBNull.Value.Equals(currentRow.Item(dtColumn.Ordinal)) Then
                    ' Rows holding DBNull are skipped, so the new column keeps DBNull there.
                    currentRow.Item(ConvertTimeSpan.Ordinal) = CDate(currentRow.Item(dtColumn.Ordinal)).TimeOfDay
                End If

            Next

        End If
    End Function

    ''' <summary>
    ''' Returns a new Boolean column with each non-null value passed through CBool, so 0 becomes
    ''' False and -1 or 1 becomes True; it returns Nothing when the column already is Boolean.
    ''' </summary>
    Private Shared Function ConvertBoolean(ByVal columnName As String, ByVal newtable As DataTable) As DataColumn

        ConvertBoolean = Nothing
        Dim dtColumn As DataColumn = newtable.Columns(columnName)

        If Not GetType(Boolean).IsAssignableFrom(dtColumn.DataType) Then
            ConvertBoolean = newtable.Columns.Add(Nothing, GetType(Boolean))

            For Each currentRow As DataRow In newtable.Rows

                'Convert only if data exists
                If Not DBNull.Value.Equals(currentRow.Item(dtColumn.Ordinal)) Then
                    currentRow.Item(ConvertBoolean.Ordinal) = CBool(currentRow.Item(dtColumn.Ordinal))
                End If

            Next
        End If
    End Function

#End Region

#End Region

#Region "Sub Calls"

    ''' <summary>
    ''' Called through ExecuteSub with a table name and the key as text. The text "42" parses to 42
    ''' under the invariant culture, and text that is not an Int32 throws.
    ''' </summary>
    Private Sub ExecuteSub_RegisterRennovexKey(ByVal data As ExportData, ByVal ParamArray params As Object())
        If params Is Nothing Then
            Throw New ArgumentNullException("params")
        End If
        If params.Length < 2 Then
            Throw New ArgumentOutOfRangeException("params")
        End If

        Dim tableName As String = params(0)
        Dim dbKey As Int32 = Int32.Parse(params(1), Globalization.CultureInfo.InvariantCulture)

        ' The key is looked up as an integer within its own table.
        Dim dt As DataTable = ExecuteReader("SELECT DBKey FROM RENNOVEX_Key WHERE (Tabelle = @param0) AND (DBKey = @param1)", tableName, dbKey)
        ' A key is inserted only once per table. New keys are numbered at once, while existing
        ' ones keep their RennovexKey.
        If dt.Rows.Count = 0 Then
            ExecuteSQL("INSERT INTO RENNOVEX_Key (Tabelle, DBKey) VALUES (@param0, @param1)", tableName, dbKey)
            ExecuteSub_CheckRennovexKeys(data)
        End If
    End Sub

    ''' <summary>
    ''' Gives every RENNOVEX_Key row still lacking a RennovexKey the next number after the current
    ''' maximum. For example, with a maximum of 5 and three open rows, they get 6, 7 and 8; an
    ''' empty column starts at 1.
    ''' </summary>
    Private Sub ExecuteSub_CheckRennovexKeys(ByVal data As ExportData, ByVal ParamArray params As Object())
        ' Int32.MinValue marks that the current maximum has not been read yet. It is queried once,
        ' at the first open row, so no query runs when no row is open.
        Dim rennovexKey As Int32 = Int32.MinValue 'Max value if available

        'Get all keys that do not have a counterpart in Access yet
        Dim dt As DataTable = ExecuteReader("SELECT DBKey, Tabelle FROM RENNOVEX_Key WHERE (RennovexKey IS NULL)")

        'Generate new keys for each DBKey
        For Each dr As DataRow In dt.Rows
            Dim dbKey As Int32 = CInt(dr.Item("DBKey"))
            Dim dbTable As String = CStr(dr.Item("Tabelle"))

            'Get next RENNOVEX key
            If rennovexKey <> Int32.MinValue Then
                rennovexKey += 1
            Else
                ' Reassigning dt does not disturb the loop. For Each took dt.Rows once at its
                ' start and keeps walking the rows that had no RennovexKey.
                dt = ExecuteReader("SELECT MAX(RennovexKey) FROM RENNOVEX_Key")
                ' An empty table and a MAX taken over rows that have no key yet both give NULL,
                ' which starts numbering at 1.
                If dt.Rows.Count < 1 OrElse DBNull.Value.Equals(dt.Rows(0).Item(0)) Then
                    rennovexKey = 1
                Else
                    rennovexKey = CInt(dt.Rows(0).Item(0)) + 1
                End If
            End If

            'Update Rennovex-Key
            ExecuteSQL("UPDATE RENNOVEX_Key SET RennovexKey = @param0 WHERE (Tabelle = @param1) AND (DBKey = @param2)", rennovexKey, dbTable, dbKey)
        Next
    End Sub

#End Region

#Region "IDisposable Support"

    Private disposedValue As Boolean ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Only the first call with disposing True closes the connection and unregisters this
        ' listener; later calls change nothing here.
        If Not Me.disposedValue Then
            If disposing Then
                If m_Connection IsNot Nothing Then
                    m_Connection.Close()
                    m_Connection.Dispose()
                    m_Connection = Nothing
                End If
                LogFacade.Unregister(Me)
            End If
        End If
        Me.disposedValue = True

        ' The base TraceListener cleanup runs on every call.
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region "TraceListener Implementation"

    ''' <summary>
    ''' Writes one RENNOVEX_Log row, with the time stored as invariant general text of local time.
    ''' Exceptions are swallowed, so a failing log write does not reach the traced code.
    ''' </summary>
    Private Sub WriteLog(ByVal dateTime As Date, ByVal category As String, ByVal source As String, ByVal message As String, ByVal stackTrace As String)
        Const sql As String = "INSERT INTO RENNOVEX_Log ([DatumZeit], [Kategorie], [Quelle], [Meldung], [StackTrace]) VALUES (@param0, @param1, @param2, @param3, @param4)"
        Try
            InternalExecuteSQL(sql, dateTime.ToLocalTime().ToString("G", Globalization.CultureInfo.InvariantCulture), _
                category, source, message, stackTrace)
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Every Write and WriteLine overload ends in WriteLog with the current time; WriteLine adds no
    ''' line break, so each call becomes one row.
    ''' </summary>
    Public Overrides Sub Write(ByVal message As String)
        Me.Write(message, String.Empty)
    End Sub

    Public Overrides Sub Write(ByVal message As String, ByVal category As String)
        WriteLog(Date.Now, category, String.Empty, message, String.Empty)
    End Sub

    Public Overrides Sub WriteLine(ByVal message As String)
        Me.Write(message)
    End Sub

    Public Overrides Sub WriteLine(ByVal message As String, ByVal category As String)
        Me.Write(message, category)
    End Sub

    ''' <summary>
    ''' The Filter, if set, decides first. The data items are joined with ", " and a Nothing item
    ''' leaves an empty slot, so {1, Nothing, "x"} is logged as "1, , x".
    ''' </summary>
    Public Overrides Sub TraceData(ByVal eventCache As TraceEventCache, ByVal source As String, ByVal eventType As TraceEventType, ByVal id As Integer, ByVal ParamArray data() As Object)
        If eventCache Is Nothing Then
            Throw New ArgumentNullException("eventCache")
        End If

        If Filter Is Nothing OrElse Filter.ShouldTrace(eventCache, source, eventType, id, Nothing, Nothing, Nothing, data) Then
            Dim textBuilder As New Text.StringBuilder()
            If data IsNot Nothing Then
                For i As Integer = 0 To data.Length - 1 Step 1
                    If i <> 0 Then textBuilder.Append(", ")
                    If data(i) IsNot Nothing Then textBuilder.Append(data(i).ToString())
                Next
            End If

            ' The event type name becomes the category, and the call stack from eventCache fills
            ' the StackTrace column.
            WriteLog(eventCache.DateTime, eventType.ToString(), source, textBuilder.ToString(), eventCache.Callstack)
        End If
    End Sub

    Public Overrides Sub TraceData(ByVal eventCache As TraceEventCache, ByVal source As String, _
            ByVal eventType As TraceEventType, ByVal id As Integer, ByVal data As Object)
        If eventCache Is Nothing Then
            Throw New ArgumentNullException("eventCache")
        End If

        If Filter Is Nothing OrElse Filter.ShouldTrace(eventCache, source, eventType, id, Nothing, Nothing, data, Nothing) Then
            Dim message As String = String.Empty
            If data IsNot Nothing Then
                ' A Nothing data object is logged as an empty message.
                message = data.ToString()
            End If

            WriteLog(eventCache.DateTime, eventType.ToString(), source, message, eventCache.Callstack)
        End If
    End Sub

    Public Overrides Sub TraceEvent(ByVal eventCache As TraceEventCache, ByVal source As String, _
            ByVal eventType As TraceEventType, ByVal id As Integer, ByVal message As String)
        If eventCache Is Nothing Then
            Throw New ArgumentNullException("eventCache")
        End If

        If Filter Is Nothing OrElse Filter.ShouldTrace(eventCache, source, eventType, id, message, Nothing, Nothing, Nothing) Then
            ' The message is stored unchanged once the Filter, if any, lets it pass.
            WriteLog(eventCache.DateTime, eventType.ToString(), source, message, eventCache.Callstack)
        End If
    End Sub

    Public Overrides Sub TraceEvent(ByVal eventCache As TraceEventCache, ByVal source As String, _
        ByVal eventType As TraceEventType, ByVal id As Integer, ByVal format As String, ByVal ParamArray args() As Object)
        If eventCache Is Nothing Then
            Throw New ArgumentNullException("eventCache")
        End If

        If Filter Is Nothing OrElse Filter.ShouldTrace(eventCache, source, eventType, id, format, args, Nothing, Nothing) Then
            ' With args, the format is expanded under the invariant culture; without them, the
            ' format text is logged as it stands.
            If args IsNot Nothing Then
                format = String.Format(Globalization.CultureInfo.InvariantCulture, format, args)
            End If
            WriteLog(eventCache.DateTime, eventType.ToString(), source, format, eventCache.Callstack)
        End If
    End Sub

#End Region

#Region "ExportData class"

    ''' <summary>
    ''' Carries LoadData's arguments to the ExecuteSub_ methods invoked by reflection, which receive
    ''' it as their first argument.
    ''' </summary>
    Private Class ExportData
        Implements IDisposable

#Region "Constructor"

        Public Sub New(ByVal profile As ProfileConfiguration, ByVal arch As Archive, ByVal tableDefinition As Table, _
            ByVal currentData As DataTable, ByVal relationData As DataTable, ByVal sourceRelation As Relation)
            m_Profile = profile
            m_Archive = arch
            m_TableDefinition = tableDefinition
            m_CurrentData = currentData
            m_RelationData = relationData
            m_SourceRelation = sourceRelation
        End Sub

#End Region

#Region "Fields"

        Private m_Profile As ProfileConfiguration
        Private m_Archive As Archive
        Private m_TableDefinition As Table
        Private m_CurrentData As DataTable
        Private m_RelationData As DataTable
        Private m_SourceRelation As Relation

#End Region

#Region "Properties"

        Public ReadOnly Property Profile() As ProfileConfiguration
            Get
                Return m_Profile
            End Get
        End Property

        Public ReadOnly Property Archive() As Archive
            Get
                Return m_Archive
            End Get
        End Property

        Public ReadOnly Property TableDefinition() As Table
            Get
                Return m_TableDefinition
            End Get
        End Property

        Public ReadOnly Property CurrentData() As DataTable
            Get
                Return m_CurrentData
            End Get
        End Property

        Public ReadOnly Property RelationData() As DataTable
            Get
                Return m_RelationData
            End Get
        End Property

        Public ReadOnly Property SourceRelation() As Relation
            Get
                Return m_SourceRelation
            End Get
        End Property

#End Region

#Region "IDisposable Support"

        Private disposedValue As Boolean

        ' IDisposable
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            ' Disposing only drops the references; the tables and other objects stay intact for
            ' their owners.
            If Not Me.disposedValue Then
                If disposing Then
                    m_Profile = Nothing
                    m_Archive = Nothing
                    m_TableDefinition = Nothing
                    m_CurrentData = Nothing
                    m_RelationData = Nothing
                    m_SourceRelation = Nothing
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

#End Region

End Class
