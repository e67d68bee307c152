Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core

''' <summary>
''' Provides functionality for mapping between Rennovex IDs and DemoDB elements.
''' </summary>
''' <remarks>
''' Rennovex IDs are based on a hierarchical structure of Object Identifiers (OID).
''' A OID consists of a serie of dot seperated numbers; each number represents a level in the hierarchy.
''' 
''' Currently, Rennovex identifies tables based on the following levels:
''' - 2.16.756.5.30.1.106:         Organisation
''' - 2.16.756.5.30.1.106.1:       Anwendungsname Rennovex
''' - 2.16.756.5.30.1.106.1.1:     Anwendungs-Konfiguration
''' - 2.16.756.5.30.1.106.1.1.1:   Verfahren eines SysOP melden(à 1 Profil pro Verfahren)
''' - 2.16.756.5.30.1.106.1.1.2:   Daten eines SysOP an Server melden(à Anzahl Tabellen im Verfahren)
''' - 2.16.756.5.30.1.106.1.2:     Kommunikation 
''' - 2.16.756.5.30.1.106.1.3:     Meldewesen
''' - 2.16.756.5.30.1.106.1.4:     Administration
''' - 2.16.756.5.30.1.106.1.5:     Patient-Center
''' - 2.16.756.5.30.1.106.1.6:     TerminPlaner
''' - 2.16.756.5.30.1.106.1.7:     Wartezimmer
''' - 2.16.756.5.30.1.106.1.8:     Tagesplanung
''' - 2.16.756.5.30.1.106.1.9:     Fallzentrum
''' - 2.16.756.5.30.1.106.1.10:    Demo-Datenbank
''' - 2.16.756.5.30.1.777:         Lokale Identifikatoren
''' </remarks>
Friend NotInheritable Class RennovexIdMapping

#Region " Constants "

    Public Const c_JalnotoRoot As String = "2.16.756.5.30.1.106"
    Public Const c_RennovexRoot As String = "2.16.756.5.30.1.106.1"

    'For the DemoDB only these two levels are relevant
    Public Const c_ProfileConfiguration As String = "2.16.756.5.30.1.106.1.1"
    Public Const c_ProfileName As String = "2.16.756.5.30.1.106.1.1.1"
    Public Const c_ProfileData As String = "2.16.756.5.30.1.106.1.1.2"

#End Region

#Region " Member fields "

    ''' <summary>
    ''' Contains the complete ID mapping dictionary.
    ''' </summary>
    Private Shared m_RennovexIdCache As IDictionary(Of String, RennovexIdStructure)

#End Region

#Region " Constructor "

    Private Sub New()
    End Sub

#End Region

#Region " Helper classes "

    ''' <summary>
    ''' Structure containing the rennovex ID and the element name.
    ''' </summary>
    ''' <remarks>Additionally contains switching information.</remarks>
    Private Class RennovexIdStructure

#Region " Member fields "

        Private m_RennovexId As String
        Private m_ElementName As String
        Private m_ElementJoin As String
        Private m_SQLBefore As String
        Private m_SQLAfter As String
        Private m_SQLCheck As String
        Private m_SQLInsert As String
        Private m_SQLUpdate As String

#End Region

#Region " Constructor "

        Public Sub New(ByVal rennovexId As String, ByVal elementName As String, _
                       ByVal elementJoin As String, ByVal sqlBefore As String, _
                       ByVal sqlAfter As String, ByVal sqlCheck As String, _
                       ByVal sqlInsert As String, ByVal sqlUpdate As String)

            m_RennovexId = rennovexId
            m_ElementName = elementName
            m_ElementJoin = elementJoin
            m_SQLBefore = sqlBefore
            m_SQLAfter = sqlAfter
            m_SQLCheck = sqlCheck
            m_SQLInsert = sqlInsert
            m_SQLUpdate = sqlUpdate
        End Sub

#End Region

#Region " Properties "

        Public ReadOnly Property RennovexId() As String
            Get
                Return m_RennovexId
            End Get
        End Property

        Public ReadOnly Property ElementName() As String
            Get
                Return m_ElementName
            End Get
        End Property

        Public ReadOnly Property ElementJoin() As String
            Get
                Return m_ElementJoin
            End Get
        End Property

        Public ReadOnly Property SQLBefore() As String
            Get
                Return m_SQLBefore
            End Get
        End Property

        Public ReadOnly Property SQLAfter() As String
            Get
                Return m_SQLAfter
            End Get
        End Property

        Public ReadOnly Property SQLCheck() As String
            Get
                Return m_SQLCheck
            End Get
        End Property

        Public ReadOnly Property SQLInsert() As String
            Get
                Return m_SQLInsert
            End Get
        End Property

        Public ReadOnly Property SQLUpdate() As String
            Get
                Return m_SQLUpdate
            End Get
        End Property

#End Region

    End Class

#End Region

#Region " API "

    ''' <summary>
    ''' Build SQL statement for the element defined by the given rennovexId table.
    ''' And replaces all parameters.
    ''' </summary>
    Public Shared Function BuildSQL(ByVal storage As StorageHandler, ByVal profile As ProfileConfiguration, ByVal tbl As Table) As String

        CheckCommonParameters(storage, profile, tbl)

        Dim sbWhere As New System.Text.StringBuilder

        'Build SQL statement
        Dim sb As New System.Text.StringBuilder("SELECT ")
        Dim sElementName As String
        For Each Column As Framework.Common.Column In tbl.Columns
            If String.Equals(Column.RennovexId, tbl.RennovexId, StringComparison.Ordinal) Then
                'Primary Key. Replace with internal key and build where clause
                sElementName = "ID"
            Else
                sElementName = MapRennovexId(storage, Column.RennovexId)
            End If
            sb.Append(sElementName).Append(" AS ").Append(Column.Name).Append(", ")

            'If Parameter defined add it to the where clause
            If Not profile.Parameter(Column.RennovexId) Is Nothing Then
                If sbWhere.Length > 0 Then
                    sbWhere.Append(" AND ")
                End If
                sbWhere.Append("(").Append(sElementName).Append(" = {").Append(Column.RennovexId).Append("})")
            End If
        Next
        sb.Remove(sb.Length - 2, 2) 'Remove last ", "

        'FROM element
        Dim sElement As String = MapRennovexId(storage, tbl.RennovexId)
        sb.Append(" FROM ").Append(sElement).Append(" AS ").Append(tbl.Name)

        'JOIN
        sElementName = ElementJoin(storage, tbl.RennovexId)
        If Not String.IsNullOrEmpty(sElementName) Then
            sElementName = sElementName.Replace(sElement & ".", tbl.Name & ".") 'Anpassung
            sb.Append(" ").Append(sElementName)
        End If

        'WHERE parameter(s)
        If sbWhere.Length > 0 Then
            sbWhere.Insert(0, " WHERE ")
            sb.Append(sbWhere)
        End If

        'Build the SQLBefore based statement
        If Not String.IsNullOrEmpty(SQLBefore(storage, tbl.RennovexId)) Then
            sb.Insert(0, SQLBefore(storage, tbl.RennovexId) & ControlChars.CrLf & "GO" & ControlChars.CrLf)
        End If

        'Build the SQLAfter based statement
        If Not String.IsNullOrEmpty(SQLAfter(storage, tbl.RennovexId)) Then
            sb.Append(ControlChars.CrLf & "GO" & ControlChars.CrLf & SQLAfter(storage, tbl.RennovexId))
        End If

        'Replace parameter names in sql (e.g. {2.16.756.5.30.1.106.1.10.10.103.100} ==> @param)
        Return ReplaceParameterNames(sb.ToString(), profile, tbl)
    End Function

    Public Shared Sub ClearCache()
        m_RennovexIdCache = Nothing
    End Sub

    ''' <summary>
    ''' Adds annexes for the given table definition and conatained data.
    ''' </summary>
    Public Shared Sub AddAnnex(ByVal storage As StorageHandler, ByVal profile As ProfileConfiguration, _
                ByVal arch As Archive, ByVal tableDefinition As Table, ByVal currentData As DataTable)
        CheckCommonParameters(storage, profile, tableDefinition)
        If arch Is Nothing Then Throw New ArgumentNullException("arch")
        If currentData Is Nothing Then Throw New ArgumentNullException("currentData")

        If tableDefinition.RennovexId = "0.0.0.0" Then 'Personen
            Dim sKey As String = tableDefinition.Columns("0.0.0.0.0").Name
            Dim sDefinedBean As String = tableDefinition.Columns("0.0.0.0.13").Name

            For Each drData As DataRow In currentData.Rows
                If String.Equals("p", CType(drData(sDefinedBean), String), StringComparison.OrdinalIgnoreCase) Then

                    '=>Add Annex
                    AddAnnex(storage, arch, MapRennovexId(storage, "0.0.0.0"), MapRennovexId(storage, "0.0.0.0.0"), CType(drData(sKey), String))
                End If
            Next

        ElseIf tableDefinition.RennovexId = "2.16.756.5.30.1.106.1.10.10.103.108" Then
            'Patienten mit Image
            Dim dt As DataTable = storage.ExecuteReader("SELECT DISTINCT ID FROM RENNOVEX_TempTabelle")
            For Each dr As DataRow In dt.Rows
                AddAnnex(storage, arch, "Patient", "PatientNr", CType(dr(0), String))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Build check statement for the element defined by the given rennovexId table.
    ''' </summary>
    ''' <remarks>
    ''' The generation of the SQL statement is done in the XML file.
    ''' </remarks>
    Public Shared Function BuildCheckSQL(ByVal storage As StorageHandler, ByVal profile As ProfileConfiguration, ByVal tbl As Table) As String

        CheckCommonParameters(storage, profile, tbl)

        'Replace parameters in sql (Values from database)
        Return ReplaceParameterValues(m_RennovexIdCache(tbl.RennovexId).SQLCheck, tbl)
    End Function

    ''' <summary>
    ''' Build insert statement for the element defined by the given rennovexId table.
    ''' </summary>
    ''' <remarks>
    ''' The generation of the SQL statement is done in the XML file.
    ''' </remarks>
    Public Shared Function BuildInsertSQL(ByVal storage As StorageHandler, ByVal profile As ProfileConfiguration, ByVal tbl As Table) As String

        CheckCommonParameters(storage, profile, tbl)

        'Replace parameters in sql (Values from database)
        Return ReplaceParameterValues(m_RennovexIdCache(tbl.RennovexId).SQLInsert, tbl)
    End Function

    ''' <summary>
    ''' Build update statement for the element defined by the given rennovexId table.
    ''' </summary>
    ''' <remarks>
    ''' The generation of the SQL statement is done in the XML file.
    ''' </remarks>
    Public Shared Function BuildUpdateSQL(ByVal storage As StorageHandler, ByVal profile As ProfileConfiguration, ByVal tbl As Table) As String

        CheckCommonParameters(storage, profile, tbl)

        'Replace parameters in sql (Values from database)
        Return ReplaceParameterValues(m_RennovexIdCache(tbl.RennovexId).SQLUpdate, tbl)
    End Function

#End Region

#Region " Helper method "

    ''' <summary>
    ''' Maps the local rennovex ID to the associated element name.
    ''' </summary>
    ''' <param name="rennovexId">The local rennovex ID.</param>
    ''' <returns>The element name.</returns>
    Private Shared Function MapRennovexId(ByVal storage As StorageHandler, ByVal rennovexId As String) As String
        If m_RennovexIdCache Is Nothing Then
            m_RennovexIdCache = BuildRennovexIdCache(storage)
        End If
        If Not String.IsNullOrEmpty(rennovexId) AndAlso m_RennovexIdCache.ContainsKey(rennovexId) Then
            Return m_RennovexIdCache(rennovexId).ElementName
        End If
        Throw New NotSupportedException(String.Format(Globalization.CultureInfo.InvariantCulture, My.Resources.RennovexIdMapping_Exception_RennovexIdNotSupported, rennovexId))
    End Function

    ''' <summary>
    ''' Returns the element join for the given Rennovex ID.
    ''' </summary>
    ''' <param name="rennovexId">The Rennovex ID.</param>
    ''' <returns>The element join or nothing.</returns>
    Public Shared Function ElementJoin(ByVal storage As StorageHandler, ByVal rennovexId As String) As String
        If m_RennovexIdCache Is Nothing Then
            m_RennovexIdCache = BuildRennovexIdCache(storage)
        End If
        If Not String.IsNullOrEmpty(rennovexId) AndAlso m_RennovexIdCache.ContainsKey(rennovexId) Then
            Return m_RennovexIdCache(rennovexId).ElementJoin
        End If
        Throw New NotSupportedException(String.Format(Globalization.CultureInfo.InvariantCulture, My.Resources.RennovexIdMapping_Exception_RennovexIdNotSupported, rennovexId))
    End Function

    ''' <summary>
    ''' Returns the sql statement which should be called before the main statement.
    ''' </summary>
    ''' <param name="rennovexId">The Rennovex ID.</param>
    ''' <returns>The sql statement or nothing.</returns>
    Public Shared Function SQLBefore(ByVal storage As StorageHandler, ByVal rennovexId As String) As String
        If m_RennovexIdCache Is Nothing Then
            m_RennovexIdCache = BuildRennovexIdCache(storage)
        End If
        If Not String.IsNullOrEmpty(rennovexId) AndAlso m_RennovexIdCache.ContainsKey(rennovexId) Then
            Return m_RennovexIdCache(rennovexId).SQLBefore
        End If
        Throw New NotSupportedException(String.Format(Globalization.CultureInfo.InvariantCulture, My.Resources.RennovexIdMapping_Exception_RennovexIdNotSupported, rennovexId))
    End Function

    ''' <summary>
    ''' Returns the sql statement which should be called after the main statement.
    ''' </summary>
    ''' <param name="rennovexId">The Rennovex ID.</param>
    ''' <returns>The sql statement or nothing.</returns>
    Public Shared Function SQLAfter(ByVal storage As StorageHandler, ByVal rennovexId As String) As String
        If m_RennovexIdCache Is Nothing Then
            m_RennovexIdCache = BuildRennovexIdCache(storage)
        End If
        If Not String.IsNullOrEmpty(rennovexId) AndAlso m_RennovexIdCache.ContainsKey(rennovexId) Then
            Return m_RennovexIdCache(rennovexId).SQLAfter
        End If
        Throw New NotSupportedException(String.Format(Globalization.CultureInfo.InvariantCulture, My.Resources.RennovexIdMapping_Exception_RennovexIdNotSupported, rennovexId))
    End Function

    ''' <summary>
    ''' Replaces all parameter named in the given SQL with the names of the
    ''' elements used in ToProcessing.
    ''' </summary>
    ''' <param name="sql">The SQL to process.</param>
    ''' <param name="tbl">This table configuration node.</param>
    ''' <returns>The processed SQL.</returns>
    Private Shared Function ReplaceParameterNames(ByVal sql As String, ByVal profile As ProfileConfiguration, ByVal tbl As Table) As String
        'Parameters: {rennovexId} becomes @paramN, N the key's index in ParameterValues
        Dim iIndex As Integer
        For Each rennovexId As String In profile.ParameterKeys
            If Not profile.Parameter(rennovexId) Is Nothing Then
                sql = sql.Replace("{" & rennovexId & "}", "@param" & iIndex)
            End If
            iIndex += 1
        Next

        'Columns
        For Each Column As Framework.Common.Column In tbl.Columns
            'Replace RennovexId with column names
            sql = sql.Replace("[" & Column.RennovexId & "]", Column.Name)
        Next
        'Primary key
        sql = sql.Replace("[" & tbl.RennovexId & "]", tbl.Name)

        Return sql
    End Function

    ''' <summary>
    ''' The values of the profile's parameters in the order of ParameterKeys, bound to the
    ''' @paramN placeholders that ReplaceParameterNames writes.
    ''' </summary>
    Friend Shared Function ParameterValues(ByVal profile As ProfileConfiguration) As Object()
        Return profile.ParameterKeys.Select(Function(key) profile.Parameter(key)).ToArray()
    End Function

    ''' <summary>
    ''' Replaces all parameters with the values from genereated table.
    ''' </summary>
    ''' <param name="sql">The SQL to process.</param>
    ''' <param name="tbl">This table configuration node.</param>
    ''' <returns>The processed SQL.</returns>
    Private Shared Function ReplaceParameterValues(ByVal sql As String, ByVal tbl As Table) As String
        sql = IsNull(sql, String.Empty)

        Dim iIndex As Integer
        For Each Column As Framework.Common.Column In tbl.Columns
            sql = sql.Replace("[" & Column.RennovexId & "]", "@param" & iIndex)
            iIndex += 1
        Next

        Return sql
    End Function

    ''' <summary>
    ''' Builds the mapping table.
    ''' </summary>
    Private Shared Function BuildRennovexIdCache(ByVal storage As StorageHandler) As IDictionary(Of String, RennovexIdStructure)
        Dim RennovexIds As IDictionary(Of String, RennovexIdStructure) = New Dictionary(Of String, RennovexIdStructure)
        Dim dt As DataTable = storage.ExecuteReader("SELECT RennovexId, ElementName, ElementJoin, SQLVorher, SQLNachher, SQLCheck, SQLInsert, SQLUpdate FROM RENNOVEX_IDMapping")
        For Each dr As DataRow In dt.Rows
            RennovexIds.Add(CStr(dr("RennovexId")), New RennovexIdStructure(CStr(dr("RennovexId")), CStr(dr("ElementName")), IsNull(dr("ElementJoin"), ""), IsNull(dr("SQLVorher"), ""), IsNull(dr("SQLNachher"), ""), IsNull(dr("SQLCheck"), ""), IsNull(dr("SQLInsert"), ""), IsNull(dr("SQLUpdate"), "")))
        Next

        Return RennovexIds
    End Function

    ''' <summary>
    ''' Replaces System.DBNull.Value with the given default value.
    ''' </summary>
    Private Shared Function IsNull(ByVal obj As Object, ByVal defaultValue As String) As String
        If obj Is Nothing OrElse System.DBNull.Value.Equals(obj) Then
            obj = defaultValue
        End If
        Return CType(obj, String)
    End Function

    ''' <summary>
    ''' Adds image files as annex.
    ''' </summary>
    Private Shared Sub AddAnnex(ByVal storage As StorageHandler, ByVal arch As Archive, _
            ByVal table As String, ByVal keyName As String, ByVal keyValue As String)
        Dim sSQL As String = String.Format(Globalization.CultureInfo.InvariantCulture, _
                "SELECT Bild.FileName, Bild.FileData FROM {0} WHERE ({1} = @param0) AND (NOT Bild.FileName IS NULL)", _
                table, keyName)

        Using dt As DataTable = storage.ExecuteReader(sSQL, keyValue)
            Dim imageInDatabase As Byte()
            Dim image As Byte()
            For Each dr As DataRow In dt.Rows
                'Patient Image
                imageInDatabase = CType(dr("Bild.FileData"), Byte())
                ReDim image(imageInDatabase.Length - imageInDatabase(0) - 1)
                Array.Copy(imageInDatabase, imageInDatabase(0), image, 0, image.Length)

                AddSingleAnnex(storage, arch, table, keyName, keyValue, image, CStr(dr("Bild.FileName")))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Adds image file as annex.
    ''' </summary>
    Private Shared Sub AddSingleAnnex(ByVal storage As StorageHandler, ByVal arch As Archive, _
            ByVal table As String, ByVal keyName As String, ByVal keyValue As String, _
            ByVal image As Byte(), ByVal name As String)
        'Musterpfad angeben
        Dim sDirectory As String = System.IO.Path.Combine(System.IO.Path.Combine(System.IO.Path.GetTempPath(), "rennovex"), "DemoDB")

        If Not System.IO.Directory.Exists(sDirectory) Then
            System.IO.Directory.CreateDirectory(sDirectory)
        End If

        Dim fiOriginal As New System.IO.FileInfo(name)
        Dim sExtension As String = fiOriginal.Extension

        storage.ExecuteSQL("INSERT INTO RENNOVEX_Dokument (Name, MimeType, Groesse, Herkunft, HerkunftID) VALUES (@param0, @param1, @param2, @param3, @param4)", _
                    name, FileHelper.GetMimeType(sExtension), image.Length, table, keyValue)
        Dim dt As DataTable = storage.ExecuteReader("SELECT CStr(MAX(IdentId)) FROM RENNOVEX_Dokument")
        Dim fiFile As New System.IO.FileInfo( _
                            System.IO.Path.Combine(sDirectory, _
                            String.Format(Globalization.CultureInfo.InvariantCulture, "{0}{1}", dt.Rows(0)(0), sExtension)))

        My.Computer.FileSystem.WriteAllBytes(fiFile.FullName, image, False)
        FileHelper.RegisterTempPath(arch, fiFile.FullName)

        If Not fiFile.Exists Then
            fiFile = New System.IO.FileInfo(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(storage.Database), fiFile.Name))
        End If

        If Not arch.Entries.Contains(fiFile.Name, EntryType.Annex) AndAlso fiFile.Exists Then
            arch.AddAnnex(fiFile, name)
        End If
    End Sub

    ''' <summary>
    ''' Check parameters.
    ''' </summary>
    ''' <param name="profile">The profile containing the related table.</param>
    ''' <param name="tbl">The Rennovex table.</param>
    Private Shared Sub CheckCommonParameters(ByVal storage As StorageHandler, ByVal profile As ProfileConfiguration, ByVal tbl As Table)
        If storage Is Nothing Then Throw New ArgumentNullException("storage")
        If profile Is Nothing Then Throw New ArgumentNullException("profile")
        If tbl Is Nothing Then Throw New ArgumentNullException("tbl")
        If String.IsNullOrEmpty(tbl.RennovexId) Then
            Throw New NotSupportedException(String.Format(Globalization.CultureInfo.InvariantCulture, My.Resources.RennovexIdMapping_Exception_RennovexIdNotSupported, tbl.RennovexId))
        End If

        If m_RennovexIdCache Is Nothing Then
            m_RennovexIdCache = BuildRennovexIdCache(storage)
        End If
        If Not m_RennovexIdCache.ContainsKey(tbl.RennovexId) Then
            Throw New NotSupportedException(String.Format(Globalization.CultureInfo.InvariantCulture, My.Resources.RennovexIdMapping_Exception_RennovexIdNotSupported, tbl.RennovexId))
        End If
    End Sub

#End Region

End Class
