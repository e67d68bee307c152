#Region "Imports Statements"

Imports System.IO.Compression
Imports System.Xml

#End Region

'''<summary>
'''An archive file (.smx): a zip container holding an index entry (metadata, user fields,
'''structure and entry list), one XML data entry per table and annex files. The entries are kept
'''unpacked in TempPath, which is deleted when the archive is disposed.
'''</summary>
Partial Public Class Archive
    Implements IDisposable

#Region "Constants"

    '''<summary>Name of the index entry in the container.</summary>
    Public Const IndexEntryName As String = "index.xml"
    ''' <summary>
    ''' Folder names inside the container. GetEntryPath puts data entries under "data/" and annex
    ''' entries under "annex/", and the same layout, with the platform's directory separator, is
    ''' used for the unpacked files in TempPath.
    ''' </summary>
    Private Const c_DataFolder As String = "data"
    Private Const c_AnnexFolder As String = "annex"

#End Region

#Region "Fields"

    ''' <summary>
    ''' Empty until ResetFromFile succeeds or SaveToFile runs while it is still empty. Save needs it
    ''' to be set, and Name and File fall back when it is empty.
    ''' </summary>
    Private m_Path As String = String.Empty
    Private m_Author As String = String.Empty
    ''' <summary>
    ''' Set to the time of construction, and again by Reset. ReadIndex replaces it only when the
    ''' index has a non-empty date element.
    ''' </summary>
    Private m_Date As Date = Date.Now
    Private m_Language As String = String.Empty
    Private m_Email As String = String.Empty
    Private m_Phone As String = String.Empty
    Private m_Title As String = String.Empty
    Private m_RennovexId As String = String.Empty
    Private m_GeneratorRennovexId As String = String.Empty
    Private m_TemplateRennovexId As String = String.Empty
    Private m_TemplateUrl As String = String.Empty
    Private m_Validation As ValidationMode
    ''' <summary>
    ''' Ordinal comparison makes user field keys case-sensitive, so "Key" and "key" are two
    ''' different fields, both written as separate item elements by WriteIndex.
    ''' </summary>
    Private ReadOnly m_Items As New Dictionary(Of String, String)(StringComparer.Ordinal)
    Private ReadOnly m_Tables As TableCollection
    Private ReadOnly m_Relations As New RelationCollection
    Private ReadOnly m_Entries As New ArchiveEntryCollection
    ''' <summary>
    ''' Extra files or folders added through RegisterTempPath. They are deleted only on Dispose;
    ''' Reset leaves this list alone.
    ''' </summary>
    Private ReadOnly m_TempPaths As New List(Of String)
    ''' <summary>
    ''' Created lazily by the TempPath property. Set back to Nothing after the folder is deleted, so
    ''' the next access creates a new, empty folder.
    ''' </summary>
    Private m_TempPath As String
    ''' <summary>
    ''' Holds the exception most recently passed through Fail. It is never cleared, so it can refer
    ''' to an older call after later calls succeed.
    ''' </summary>
    Private m_LastException As Exception
    Private m_Articles As ArchiveArticles
    ''' <summary>
    ''' Placeholder entries that GetArchiveEntry creates for reference tables that have no data
    ''' entry, kept one per table value. They are not in m_Entries, so they are neither saved nor
    ''' listed in the index.
    ''' </summary>
    Private ReadOnly m_ViewEntries As New Dictionary(Of Global.Jalnoto.Rennovex.Tables.RennovexTable, ArchiveEntry)
    ''' <summary>
    ''' Guard that makes a second Dispose, including one from the finalizer, do nothing.
    ''' </summary>
    Private m_Disposed As Boolean

#End Region

#Region "Constructors"

    Public Sub New()
        ' The table collection is built with a reference to this archive. The other collections
        ' are created by their field initializers.
        Me.m_Tables = New TableCollection(Me)
    End Sub

#End Region

#Region "Metadata"

    '''<summary>Path of the archive file.</summary>
    Public Property Path() As String
        Get
            Return Me.m_Path
        End Get
        Set(ByVal value As String)
            Me.m_Path = value
        End Set
    End Property

    '''<summary>The archive file.</summary>
    Public ReadOnly Property File() As IO.FileInfo
        Get
            ' Nothing while no Path is set. Otherwise a FileInfo for Path, whether or not that
            ' file exists yet.
            If String.IsNullOrEmpty(Me.m_Path) Then Return Nothing
            Return New IO.FileInfo(Me.m_Path)
        End Get
    End Property

    '''<summary>Name of the archive: the file name without extension, else the title.</summary>
    Public ReadOnly Property Name() As String
        Get
            ' Example: a Path of "C:\x\report.smx" gives "report". With no Path, the Title is
            ' returned, which may itself be empty.
            If String.IsNullOrEmpty(Me.m_Path) Then Return Me.m_Title
            Return IO.Path.GetFileNameWithoutExtension(Me.m_Path)
        End Get
    End Property

    '''<summary>The index entry (metadata and structure) as unpacked in TempPath; written on access.</summary>
    Public ReadOnly Property ConfigurationFile() As IO.FileInfo
        Get
            ' The index is rewritten on every access, so the returned file always reflects the
            ' current metadata, structure and entry list. This also creates TempPath when it does
            ' not exist yet.
            Me.WriteIndex()
            Return New IO.FileInfo(IO.Path.Combine(Me.TempPath, IndexEntryName))
        End Get
    End Property

    Public Property Author() As String
        Get
            Return Me.m_Author
        End Get
        Set(ByVal value As String)
            Me.m_Author = value
        End Set
    End Property

    Public Property [Date]() As Date
        Get
            Return Me.m_Date
        End Get
        Set(ByVal value As Date)
            Me.m_Date = value
        End Set
    End Property

    Public Property Language() As String
        Get
            Return Me.m_Language
        End Get
        Set(ByVal value As String)
            Me.m_Language = value
        End Set
    End Property

    Public Property Email() As String
        Get
            Return Me.m_Email
        End Get
        Set(ByVal value As String)
            Me.m_Email = value
        End Set
    End Property

    Public Property Phone() As String
        Get
            Return Me.m_Phone
        End Get
        Set(ByVal value As String)
            Me.m_Phone = value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return Me.m_Title
        End Get
        Set(ByVal value As String)
            Me.m_Title = value
        End Set
    End Property

    '''<summary>RennovexId (OID) of this archive (document).</summary>
    Public Property RennovexId() As String
        Get
            Return Me.m_RennovexId
        End Get
        Set(ByVal value As String)
            Me.m_RennovexId = value
        End Set
    End Property

    '''<summary>RennovexId of the program that made the archive.</summary>
    Public Property GeneratorRennovexId() As String
        Get
            Return Me.m_GeneratorRennovexId
        End Get
        Set(ByVal value As String)
            Me.m_GeneratorRennovexId = value
        End Set
    End Property

    '''<summary>RennovexId of the template (structure) of the archive.</summary>
    Public Property TemplateRennovexId() As String
        Get
            Return Me.m_TemplateRennovexId
        End Get
        Set(ByVal value As String)
            Me.m_TemplateRennovexId = value
        End Set
    End Property

    Public Property TemplateUrl() As String
        Get
            Return Me.m_TemplateUrl
        End Get
        Set(ByVal value As String)
            Me.m_TemplateUrl = value
        End Set
    End Property

    '''<summary>When data entries are validated on their own: None never, NewData when added, All when added and on save.</summary>
    Public Property Validation() As ValidationMode
        Get
            Return Me.m_Validation
        End Get
        Set(ByVal value As ValidationMode)
            Me.m_Validation = value
        End Set
    End Property

    '''<summary>User defined field.</summary>
    Public Property Item(ByVal key As String) As String
        Get
            ' Reading never throws: a Nothing key or a key that is not stored both give Nothing.
            Dim value As String = Nothing
            If key IsNot Nothing AndAlso Me.m_Items.TryGetValue(key, value) Then Return value
            Return Nothing
        End Get
        Set(ByVal value As String)
            ' Assigning Nothing removes the field, so a stored value is never Nothing. The key
            ' itself must not be Nothing, because the dictionary rejects null keys on both Remove
            ' and assignment.
            If value Is Nothing Then
                Me.m_Items.Remove(key)
            Else
                Me.m_Items(key) = value
            End If
        End Set
    End Property

    '''<summary>Number of user defined fields.</summary>
    Public ReadOnly Property ItemCount() As Integer
        Get
            Return Me.m_Items.Count
        End Get
    End Property

    '''<summary>Keys of the user defined fields.</summary>
    Public ReadOnly Property Keys() As String()
        Get
            ' The array is a snapshot of the keys, so changing the fields afterwards does not
            ' change an array already returned.
            Return Me.m_Items.Keys.ToArray()
        End Get
    End Property

    '''<summary>Removes all user defined fields.</summary>
    Public Sub ClearItems()
        Me.m_Items.Clear()
    End Sub

    '''<summary>Temporary folder holding the unpacked entries (created on first use).</summary>
    Public ReadOnly Property TempPath() As String
        Get
            ' Each archive gets its own folder below the system temp folder, named "archive-"
            ' followed by 32 hex digits from a new Guid, so several archives can be unpacked side
            ' by side without clashing.
            If Me.m_TempPath Is Nothing Then
                Me.m_TempPath = IO.Path.Combine(IO.Path.Combine(IO.Path.GetTempPath(), "rennovex"), "archive-" & Guid.NewGuid().ToString("N"))
                IO.Directory.CreateDirectory(Me.m_TempPath)
            End If
            Return Me.m_TempPath
        End Get
    End Property

#End Region

#Region "Collections"

    '''<summary>Table definitions in definition order.</summary>
    Public ReadOnly Property Tables() As TableCollection
        Get
            Return Me.m_Tables
        End Get
    End Property

    '''<summary>Relations between the tables.</summary>
    Public ReadOnly Property Relations() As RelationCollection
        Get
            Return Me.m_Relations
        End Get
    End Property

    '''<summary>Data and annex entries.</summary>
    Public ReadOnly Property Entries() As ArchiveEntryCollection
        Get
            Return Me.m_Entries
        End Get
    End Property

    '''<summary>Entry view for a viewer.</summary>
    Public ReadOnly Property View() As ArchiveView
        Get
            ' A new view object is created on every access; nothing is cached here.
            Return New ArchiveView(Me)
        End Get
    End Property

    '''<summary>The columns of the tables read by FromDB, for a table browser.</summary>
    Public ReadOnly Property Articles() As ArchiveArticles
        Get
            ' Created on first access and then reused for the lifetime of the archive.
            If Me.m_Articles Is Nothing Then Me.m_Articles = New ArchiveArticles(Me)
            Return Me.m_Articles
        End Get
    End Property

    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return Me.m_Disposed
        End Get
    End Property

#End Region

#Region "IDisposable"

    '''<summary>Deletes the temporary folder and the registered temporary files.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The finalizer is suppressed because Dispose(True) has already done all the cleanup it
        ' would do.
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag is set before any cleanup runs, so a failing entry Dispose does not cause
        ' cleanup to repeat on a later call.
        If Me.m_Disposed Then Return
        Me.m_Disposed = True
        ' Entries are managed objects, so they are disposed only on an explicit Dispose and not
        ' from the finalizer. The temp files below are removed in both cases.
        If disposing Then
            For Each entry As ArchiveEntry In Me.m_Entries
                entry.Dispose()
            Next
        End If
        ' DeletePath swallows IO and access errors, so a locked file does not stop the remaining
        ' paths or the temp folder from being deleted.
        For Each p As String In Me.m_TempPaths
            Archive.DeletePath(p)
        Next
        Me.m_TempPaths.Clear()
        If Me.m_TempPath IsNot Nothing Then
            Archive.DeletePath(Me.m_TempPath)
            Me.m_TempPath = Nothing
        End If
    End Sub

    Protected Overrides Sub Finalize()
        ' Runs when Dispose was never called, so the temporary files are still removed once the
        ' archive is collected.
        Me.Dispose(False)
        MyBase.Finalize()
    End Sub

    '''<summary>Registers a file or folder to delete on Dispose.</summary>
    Friend Sub RegisterTempPath(ByVal path As String)
        ' A duplicate path is added only once, so Dispose tries to delete it only once.
        If Not Me.m_TempPaths.Contains(path) Then Me.m_TempPaths.Add(path)
    End Sub

    Private Shared Sub DeletePath(ByVal path As String)
        ' Handles folders (deleted recursively) and single files alike. A path that no longer
        ' exists is ignored, and IO or access errors are swallowed, so cleanup never throws.
        Try
            If IO.Directory.Exists(path) Then
                IO.Directory.Delete(path, True)
            ElseIf IO.File.Exists(path) Then
                IO.File.Delete(path)
            End If
        Catch ex As IO.IOException
        Catch ex As UnauthorizedAccessException
        End Try
    End Sub

#End Region

#Region "Errors"

    '''<summary>Text of the last exception a method of this archive threw ("" when none).</summary>
    Public Function GetLastExceptionInformation() As String
        ' Returns the full ToString of the exception, including its stack trace, rather than just
        ' its message.
        If Me.m_LastException Is Nothing Then Return String.Empty
        Return Me.m_LastException.ToString()
    End Function

    Private Function Fail(ByVal ex As Exception) As Exception
        ' Records the exception and returns the same object, so callers can write Throw
        ' Me.Fail(ex) and keep GetLastExceptionInformation up to date in a single statement.
        Me.m_LastException = ex
        Return ex
    End Function

#End Region

#Region "Persistence"

    '''<summary>Empties this archive: metadata, user fields, structure and entries.</summary>
    Public Sub Reset()
        ' Restores every field to its construction value, except that Date becomes the current
        ' time again and registered temp paths are kept until Dispose.
        Me.m_Path = String.Empty
        Me.m_Author = String.Empty
        Me.m_Date = Date.Now
        Me.m_Language = String.Empty
        Me.m_Email = String.Empty
        Me.m_Phone = String.Empty
        Me.m_Title = String.Empty
        Me.m_RennovexId = String.Empty
        Me.m_GeneratorRennovexId = String.Empty
        Me.m_TemplateRennovexId = String.Empty
        Me.m_TemplateUrl = String.Empty
        Me.m_Validation = ValidationMode.None
        Me.m_Items.Clear()
        Me.m_Tables.Clear()
        Me.m_Relations.Clear()
        ' Entries are disposed before the list is cleared, and the temp folder that holds their
        ' files is deleted just below. Entry objects held by callers must not be used after a
        ' Reset.
        For Each entry As ArchiveEntry In Me.m_Entries
            entry.Dispose()
        Next
        Me.m_Entries.Clear()
        Me.m_ViewEntries.Clear()
        ' Deleting the folder and clearing the field means the next TempPath access creates a
        ' fresh, empty folder. ResetFromFile depends on this for a clean extraction.
        If Me.m_TempPath IsNot Nothing Then
            Archive.DeletePath(Me.m_TempPath)
            Me.m_TempPath = Nothing
        End If
    End Sub

    '''<summary>Empties this archive and loads the archive file; Path becomes that file.</summary>
    Public Sub ResetFromFile(ByVal file As String)
        Try
            ' The full path is resolved first so that Path ends up absolute. Reset runs before the
            ' extraction, so a failed load leaves an empty archive with no Path.
            Dim fullName As String = IO.Path.GetFullPath(file)
            Me.Reset()
            ' Extraction goes into a new, empty folder, because ExtractToDirectory refuses to
            ' overwrite files that already exist.
            ZipFile.ExtractToDirectory(fullName, Me.TempPath)
            Me.ReadIndex(Me.TempPath)
            ' Path is set only after the index has been read successfully.
            Me.m_Path = fullName
        Catch ex As Exception
            Throw Me.Fail(ex)
        End Try
    End Sub

    '''<summary>Saves this archive to Path.</summary>
    Public Sub Save()
        ' The check fails before any file is touched. The exception is recorded through Fail like
        ' all other errors.
        If String.IsNullOrEmpty(Me.m_Path) Then Throw Me.Fail(New InvalidOperationException("The archive has no Path."))
        Me.SaveToFile(Me.m_Path)
    End Sub

    '''<summary>Saves this archive to a file (an existing file is replaced). Path is set when it is empty.</summary>
    Public Sub SaveToFile(ByVal file As String)
        Try
            Dim fullName As String = IO.Path.GetFullPath(file)
            ' The Boolean result is ignored: the archive is saved even with invalid data, and the
            ' errors remain readable in ValidationErrors.
            If Me.m_Validation = ValidationMode.All Then Me.ValidateData()
            ' The index is rewritten first so that the container gets the current metadata,
            ' structure and entry sizes.
            Me.WriteIndex()
            Dim dir As String = IO.Path.GetDirectoryName(fullName)
            If Not String.IsNullOrEmpty(dir) Then IO.Directory.CreateDirectory(dir)
            ' The zip is written to a ".tmp" file beside the target. If writing fails, an existing
            ' archive at the target stays untouched, and only a completed zip replaces it.
            Dim tmp As String = fullName & ".tmp"
            Using fs As New IO.FileStream(tmp, IO.FileMode.Create, IO.FileAccess.Write)
                Using zip As New ZipArchive(fs, ZipArchiveMode.Create)
                    zip.CreateEntryFromFile(IO.Path.Combine(Me.TempPath, IndexEntryName), IndexEntryName)
                    For Each entry As ArchiveEntry In Me.m_Entries
                        zip.CreateEntryFromFile(entry.FilePath, Archive.GetEntryPath(entry.EntryType, entry.Name))
                    Next
                End Using
            End Using
            ' File.Move cannot overwrite, so the old file is deleted first.
            If IO.File.Exists(fullName) Then IO.File.Delete(fullName)
            IO.File.Move(tmp, fullName)
            ' Saving to another file while Path is already set acts as "save a copy": Path keeps
            ' pointing to the original file.
            If String.IsNullOrEmpty(Me.m_Path) Then Me.m_Path = fullName
        Catch ex As Exception
            Throw Me.Fail(ex)
        End Try
    End Sub

    '''<summary>New archive from a directory holding an unpacked archive (index.xml, data\, annex\).</summary>
    Public Shared Function FromDirectory(ByVal dir As String) As Archive
        ' Every file below dir, including subfolders, is copied into the new archive's TempPath
        ' with the same relative path, and then the index is read. The copied folder is therefore
        ' expected to have the index.xml, data and annex layout.
        Dim arch As New Archive
        Try
            Dim source As New IO.DirectoryInfo(dir)
            For Each f As IO.FileInfo In source.GetFiles("*", IO.SearchOption.AllDirectories)
                ' Example: dir "C:\a\" gives the FullName "C:\a\", which is trimmed to "C:\a"
                ' (length 4). The file "C:\a\data\t.xml" then yields Substring(5) = "data\t.xml";
                ' the +1 skips the separator.
                Dim relative As String = f.FullName.Substring(source.FullName.TrimEnd(IO.Path.DirectorySeparatorChar).Length + 1)
                Dim target As String = IO.Path.Combine(arch.TempPath, relative)
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(target))
                f.CopyTo(target, True)
            Next
            arch.ReadIndex(arch.TempPath)
        Catch ex As Exception
            ' On failure the half-built archive is disposed so that its temp folder is deleted,
            ' and the original exception is rethrown to the caller.
            arch.Dispose()
            Throw
        End Try
        Return arch
    End Function

    '''<summary>
    '''Loads the structure (tables, columns, relations) from a DataStructure XML; it replaces the
    '''present one. Nothing or "" leaves an empty structure.
    '''</summary>
    Public Sub LoadStructure(ByVal data As String)
        Try
            ' The old structure is dropped before parsing. Invalid XML therefore leaves an empty
            ' structure, and a failure inside ReadStructure leaves the tables read up to that
            ' point.
            Me.m_Tables.Clear()
            Me.m_Relations.Clear()
            ' Input that is only whitespace counts as empty too. Example: "  " returns with no
            ' tables and no relations.
            If String.IsNullOrEmpty(data) OrElse data.Trim().Length = 0 Then Return
            Dim doc As XDocument = XDocument.Parse(data)
            Dim root As XElement = doc.Root
            ' Accepts a bare structure root as well as a document that has a structure element
            ' somewhere inside, such as a whole index.xml with its archive root.
            If root.Name.LocalName <> "structure" Then
                root = doc.Descendants().FirstOrDefault(Function(e) e.Name.LocalName = "structure")
                If root Is Nothing Then Throw New FormatException("The data structure has no <structure> element.")
            End If
            ' Only the first structure element found is read.
            Me.ReadStructure(root)
        Catch ex As Exception
            Throw Me.Fail(ex)
        End Try
    End Sub

    '''<summary>Writes an XML schema of the structure: one element per table with its columns in order.</summary>
    Public Sub ExportXsd(ByVal file As String)
        Try
            Dim xs As XNamespace = "http://www.w3.org/2001/XMLSchema"
            ' One choice with maxOccurs unbounded lets rows of any table appear in any order and
            ' any number below the root element.
            Dim choice As New XElement(xs + "choice", New XAttribute("minOccurs", "0"), New XAttribute("maxOccurs", "unbounded"))
            For Each tbl As Table In Me.m_Tables
                Dim sequence As New XElement(xs + "sequence")
                For Each col As Column In tbl.Columns
                    ' A column that does not allow null becomes a required element (minOccurs 1);
                    ' a column that allows null may be left out.
                    Dim el As New XElement(xs + "element", New XAttribute("name", col.Name), New XAttribute("minOccurs", If(col.AllowNull, "0", "1")))
                    Dim xsdType As String = Archive.GetXsdType(col.Type)
                    ' String columns with a positive Length get an inline restriction instead of a
                    ' type attribute. Example: Length 40 gives maxLength 40. Length 0 maps to a
                    ' plain xs:string.
                    If col.Type = ColumnType.String AndAlso col.Length > 0 Then
                        el.Add(New XElement(xs + "simpleType", New XElement(xs + "restriction", New XAttribute("base", "xs:string"),
                                                                               New XElement(xs + "maxLength", New XAttribute("value", col.Length)))))
                    Else
                        el.Add(New XAttribute("type", "xs:" & xsdType))
                    End If
                    sequence.Add(el)
                Next
                choice.Add(New XElement(xs + "element", New XAttribute("name", tbl.Name), New XElement(xs + "complexType", sequence)))
            Next
            ' The root element is named after the archive. EncodeLocalName makes any name a legal
            ' XML name, for example turning a space into "_x0020_". An unnamed archive uses
            ' "NewDataSet".
            Dim rootName As String = If(String.IsNullOrEmpty(Me.Name), "NewDataSet", XmlConvert.EncodeLocalName(Me.Name))
            Dim schema As New XElement(xs + "schema", New XAttribute(XNamespace.Xmlns + "xs", xs.NamespaceName),
                                       New XElement(xs + "element", New XAttribute("name", rootName), New XElement(xs + "complexType", choice)))
            ' An existing file is overwritten by XElement.Save.
            schema.Save(file)
        Catch ex As Exception
            Throw Me.Fail(ex)
        End Try
    End Sub

    Private Shared Function GetXsdType(ByVal type As ColumnType) As String
        ' Every other column type, String included, maps to "string". ExportXsd handles
        ' length-limited strings separately.
        Select Case type
            Case ColumnType.Base64Binary : Return "base64Binary"
            Case ColumnType.Boolean : Return "boolean"
            Case ColumnType.Byte : Return "unsignedByte"
            Case ColumnType.DateTime : Return "dateTime"
            Case ColumnType.Decimal : Return "decimal"
            Case ColumnType.Double : Return "double"
            Case ColumnType.Duration : Return "duration"
            Case ColumnType.Float : Return "float"
            Case ColumnType.Int : Return "int"
            Case ColumnType.Long : Return "long"
            Case ColumnType.Short : Return "short"
            Case Else : Return "string"
        End Select
    End Function

    '''<summary>Path of an entry inside the container.</summary>
    Private Shared Function GetEntryPath(ByVal type As EntryType, ByVal name As String) As String
        ' The forward slash is the separator inside the zip. Callers that build paths on disk
        ' replace it with the platform separator. Index entries sit at the container root.
        Select Case type
            Case EntryType.Index : Return name
            Case EntryType.Annex : Return c_AnnexFolder & "/" & name
            Case Else : Return c_DataFolder & "/" & name
        End Select
    End Function

    '''<summary>Writes the index entry (metadata, user fields, structure, entry list) into TempPath.</summary>
    Private Sub WriteIndex()
        ' The date is written in round-trip form so that ReadIndex restores the same value and
        ' DateTimeKind.
        Dim metadata As New XElement("metadata",
            New XElement("author", Me.m_Author),
            New XElement("date", XmlConvert.ToString(Me.m_Date, XmlDateTimeSerializationMode.RoundtripKind)),
            New XElement("language", Me.m_Language),
            New XElement("email", Me.m_Email),
            New XElement("phone", Me.m_Phone),
            New XElement("title", Me.m_Title),
            New XElement("rennovexId", Me.m_RennovexId),
            New XElement("generatorRennovexId", Me.m_GeneratorRennovexId),
            New XElement("templateRennovexId", Me.m_TemplateRennovexId),
            New XElement("templateUrl", Me.m_TemplateUrl),
            New XElement("validation", Me.m_Validation.ToString()))
        Dim items As New XElement("items")
        For Each kv As KeyValuePair(Of String, String) In Me.m_Items
            items.Add(New XElement("item", New XAttribute("key", kv.Key), kv.Value))
        Next
        Dim entries As New XElement("entries")
        For Each entry As ArchiveEntry In Me.m_Entries
            ' The size written here is the value stored in the entry when it was added or read. It
            ' is not measured again at this point.
            entries.Add(New XElement("entry", New XAttribute("name", entry.Name), New XAttribute("friendlyName", If(entry.FriendlyName, String.Empty)),
                                     New XAttribute("type", entry.EntryType.ToString()), New XAttribute("size", entry.Size)))
        Next
        ' Element order is metadata, items, structure, entries. ReadIndex looks each one up by
        ' name, so the order itself is not required when reading.
        Dim root As New XElement("archive", New XAttribute("version", "1.0"), metadata, items, Me.WriteStructure(), entries)
        root.Save(IO.Path.Combine(Me.TempPath, IndexEntryName))
    End Sub

    '''<summary>Reads the index entry of an unpacked archive in dir (TempPath).</summary>
    Private Sub ReadIndex(ByVal dir As String)
        ' Throws when index.xml is missing or is not well-formed XML. Callers either wrap this
        ' through Fail or dispose the archive.
        Dim root As XElement = XDocument.Load(IO.Path.Combine(dir, IndexEntryName)).Root
        Dim metadata As XElement = root.Element("metadata")
        If metadata IsNot Nothing Then
            ' CStr of a missing element gives Nothing, so metadata absent from the index leaves
            ' these fields as Nothing rather than "".
            Me.m_Author = CStr(metadata.Element("author"))
            Dim d As String = CStr(metadata.Element("date"))
            If Not String.IsNullOrEmpty(d) Then Me.m_Date = XmlConvert.ToDateTime(d, XmlDateTimeSerializationMode.RoundtripKind)
            Me.m_Language = CStr(metadata.Element("language"))
            Me.m_Email = CStr(metadata.Element("email"))
            Me.m_Phone = CStr(metadata.Element("phone"))
            Me.m_Title = CStr(metadata.Element("title"))
            Me.m_RennovexId = CStr(metadata.Element("rennovexId"))
            Me.m_GeneratorRennovexId = CStr(metadata.Element("generatorRennovexId"))
            Me.m_TemplateRennovexId = CStr(metadata.Element("templateRennovexId"))
            Me.m_TemplateUrl = CStr(metadata.Element("templateUrl"))
            Dim v As String = CStr(metadata.Element("validation"))
            ' The parse is case-sensitive and throws on an unknown name. A missing or empty
            ' element keeps the current mode.
            If Not String.IsNullOrEmpty(v) Then Me.m_Validation = CType([Enum].Parse(GetType(ValidationMode), v), ValidationMode)
        End If
        Me.m_Items.Clear()
        If root.Element("items") IsNot Nothing Then
            For Each item As XElement In root.Element("items").Elements("item")
                ' A later item with the same key overwrites an earlier one.
                Me.m_Items(CStr(item.Attribute("key"))) = item.Value
            Next
        End If
        ' The structure is cleared even when the index has no structure element, so a previous
        ' structure never survives a load.
        Me.m_Tables.Clear()
        Me.m_Relations.Clear()
        If root.Element("structure") IsNot Nothing Then Me.ReadStructure(root.Element("structure"))
        Me.m_Entries.Clear()
        If root.Element("entries") IsNot Nothing Then
            For Each el As XElement In root.Element("entries").Elements("entry")
                Dim entry As New ArchiveEntry
                entry.Name = CStr(el.Attribute("name"))
                entry.FriendlyName = CStr(el.Attribute("friendlyName"))
                ' The parse is case-sensitive. An unknown or missing type attribute throws, and
                ' the whole load fails.
                entry.EntryType = CType([Enum].Parse(GetType(EntryType), CStr(el.Attribute("type"))), EntryType)
                entry.FilePath = IO.Path.Combine(dir, Archive.GetEntryPath(entry.EntryType, entry.Name).Replace("/"c, IO.Path.DirectorySeparatorChar))
                ' The size is taken from the unpacked file, not from the size attribute. A listed
                ' entry whose file is missing makes the load throw.
                entry.Size = CInt(New IO.FileInfo(entry.FilePath).Length)
                entry.Owner = Me
                Me.m_Entries.Add(entry)
            Next
        End If
    End Sub

    '''<summary>The structure as DataStructure XML (see LoadStructure).</summary>
    Private Function WriteStructure() As XElement
        ' Tables come first, then relations, the order that ReadStructure needs to resolve
        ' relation table names.
        Dim root As New XElement("structure")
        For Each tbl As Table In Me.m_Tables
            Dim t As New XElement("table", New XAttribute("name", tbl.Name), New XAttribute("friendlyName", If(tbl.FriendlyName, String.Empty)),
                                  New XAttribute("rennovexId", If(tbl.RennovexId, String.Empty)))
            If Not String.IsNullOrEmpty(tbl.Id) Then t.Add(New XAttribute("id", tbl.Id))
            If Not String.IsNullOrEmpty(tbl.Comment) Then t.Add(New XAttribute("comment", tbl.Comment))
            For Each col As Column In tbl.Columns
                Dim c As New XElement("column", New XAttribute("name", col.Name), New XAttribute("friendlyName", If(col.FriendlyName, String.Empty)),
                                      New XAttribute("rennovexId", If(col.RennovexId, String.Empty)), New XAttribute("type", col.Type.ToString()),
                                      New XAttribute("length", col.Length), New XAttribute("allowNull", XmlConvert.ToString(col.AllowNull)))
                If Not String.IsNullOrEmpty(col.Id) Then c.Add(New XAttribute("id", col.Id))
                If Not String.IsNullOrEmpty(col.Comment) Then c.Add(New XAttribute("comment", col.Comment))
                t.Add(c)
            Next
            root.Add(t)
        Next
        For Each rel As Relation In Me.m_Relations
            Dim r As New XElement("relation", New XAttribute("name", If(rel.Name, String.Empty)),
                                  New XAttribute("parent", If(rel.ParentTable Is Nothing, String.Empty, rel.ParentTable.Name)),
                                  New XAttribute("child", If(rel.ChildTable Is Nothing, String.Empty, rel.ChildTable.Name)),
                                  New XAttribute("type", rel.Type.ToString()), New XAttribute("dependencyParent", XmlConvert.ToString(rel.DependencyParent)))
            ' Keys are written in pairs up to the shorter column list. Example: 2 parent columns
            ' and 1 child column give a single key element.
            For i As Integer = 0 To Math.Min(rel.ParentColumns.Count, rel.ChildColumns.Count) - 1
                r.Add(New XElement("key", New XAttribute("parent", rel.ParentColumns(i).Name), New XAttribute("child", rel.ChildColumns(i).Name)))
            Next
            root.Add(r)
        Next
        Return root
    End Function

    '''<summary>Reads tables, columns (in order) and relations from a structure element.</summary>
    Private Sub ReadStructure(ByVal root As XElement)
        ' All tables are read before any relation, because each relation looks up its tables by
        ' name.
        For Each t As XElement In root.Elements("table")
            Dim tbl As New Table(CStr(t.Attribute("name")))
            tbl.FriendlyName = If(CStr(t.Attribute("friendlyName")), String.Empty)
            tbl.RennovexId = If(CStr(t.Attribute("rennovexId")), String.Empty)
            tbl.Id = If(CStr(t.Attribute("id")), String.Empty)
            tbl.Comment = If(CStr(t.Attribute("comment")), String.Empty)
            For Each c As XElement In t.Elements("column")
                ' String is the default type, used when the column element has no type attribute.
                Dim col As New Column(CStr(c.Attribute("name")), ColumnType.String)
                col.FriendlyName = If(CStr(c.Attribute("friendlyName")), String.Empty)
                col.RennovexId = If(CStr(c.Attribute("rennovexId")), String.Empty)
                col.Id = If(CStr(c.Attribute("id")), String.Empty)
                col.Comment = If(CStr(c.Attribute("comment")), String.Empty)
                ' The type name is matched case-insensitively. An unknown name throws
                ' ArgumentException.
                If c.Attribute("type") IsNot Nothing Then col.Type = CType([Enum].Parse(GetType(ColumnType), CStr(c.Attribute("type")), True), ColumnType)
                If c.Attribute("length") IsNot Nothing Then col.Length = XmlConvert.ToInt32(CStr(c.Attribute("length")))
                If c.Attribute("allowNull") IsNot Nothing Then col.AllowNull = XmlConvert.ToBoolean(CStr(c.Attribute("allowNull")))
                tbl.Columns.Add(col)
            Next
            Me.m_Tables.Add(tbl)
        Next
        ' Relations are resolved against the tables just read, so every relation must name tables
        ' declared in the same structure.
        For Each r As XElement In root.Elements("relation")
            Dim rel As New Relation
            rel.Name = If(CStr(r.Attribute("name")), String.Empty)
            rel.ParentTable = Me.m_Tables.Find(CStr(r.Attribute("parent")))
            rel.ChildTable = Me.m_Tables.Find(CStr(r.Attribute("child")))
            ' An unknown parent or child table stops the load with a FormatException that carries
            ' the relation's name.
            If rel.ParentTable Is Nothing OrElse rel.ChildTable Is Nothing Then
                Throw New FormatException(String.Format("Relation '{0}' names an unknown table.", rel.Name))
            End If
            If r.Attribute("type") IsNot Nothing Then rel.Type = CType([Enum].Parse(GetType(RelationType), CStr(r.Attribute("type")), True), RelationType)
            If r.Attribute("dependencyParent") IsNot Nothing Then rel.DependencyParent = XmlConvert.ToBoolean(CStr(r.Attribute("dependencyParent")))
            ' Each key adds one column pair, so the parent and child lists stay the same length
            ' and keep matching positions.
            For Each k As XElement In r.Elements("key")
                Dim pc As Column = rel.ParentTable.GetColumn(CStr(k.Attribute("parent")))
                Dim cc As Column = rel.ChildTable.GetColumn(CStr(k.Attribute("child")))
                If pc Is Nothing OrElse cc Is Nothing Then
                    Throw New FormatException(String.Format("Relation '{0}' names an unknown column.", rel.Name))
                End If
                rel.ParentColumns.Add(pc)
                rel.ChildColumns.Add(cc)
            Next
            Me.m_Relations.Add(rel)
        Next
    End Sub

#End Region

#Region "Entries"

    '''<summary>Adds (or replaces) a data entry: XML text of a DataSet/DataTable, named after its table.</summary>
    Public Function AddData(ByVal data As String, ByVal name As String) As ArchiveEntry
        ' The name serves as both the entry name and the friendly name.
        Return Me.AddDataEx(data, name, name)
    End Function

    Public Function AddDataEx(ByVal data As String, ByVal name As String, ByVal friendlyName As String) As ArchiveEntry
        Try
            Dim entry As ArchiveEntry = Me.CreateEntry(EntryType.Data, name, friendlyName)
            ' The text is written as UTF-8 without a byte-order mark, replacing any content an
            ' earlier entry of the same name had.
            IO.File.WriteAllText(entry.FilePath, data, New Text.UTF8Encoding(False))
            Return Me.CompleteEntry(entry)
        Catch ex As Exception
            Throw Me.Fail(ex)
        End Try
    End Function

    '''<summary>Adds an XML data file as data entry named after the file.</summary>
    Public Function AddDataFile(ByVal file As String) As ArchiveEntry
        ' The friendly name drops the extension, while the entry name keeps it. Example:
        ' "C:\x\Patient.xml" gives the entry "Patient.xml" with friendly name "Patient".
        Return Me.AddDataFileEx(file, IO.Path.GetFileNameWithoutExtension(file))
    End Function

    Public Function AddDataFileEx(ByVal file As String, ByVal friendlyName As String) As ArchiveEntry
        ' The entry is named after the file's name including its extension. GetEntryTable still
        ' finds the table "Patient" for the entry "Patient.xml".
        Return Me.AddFile(EntryType.Data, file, IO.Path.GetFileName(file), friendlyName)
    End Function

    '''<summary>Adds a file as annex entry named after the file.</summary>
    Public Function AddAnnexFile(ByVal file As String) As ArchiveEntry
        ' Entry name and friendly name are both the file name with its extension.
        Return Me.AddAnnexFileEx(file, IO.Path.GetFileName(file))
    End Function

    Public Function AddAnnexFileEx(ByVal file As String, ByVal friendlyName As String) As ArchiveEntry
        Return Me.AddFile(EntryType.Annex, file, IO.Path.GetFileName(file), friendlyName)
    End Function

    '''<summary>Adds the content of a file as annex entry of another name.</summary>
    Public Function AddAnnexStream(ByVal file As String, ByVal name As String) As ArchiveEntry
        ' The bytes of file are stored under name, so the entry's name can differ from the source
        ' file's name.
        Return Me.AddAnnexStreamEx(file, name, name)
    End Function

    Public Function AddAnnexStreamEx(ByVal file As String, ByVal name As String, ByVal friendlyName As String) As ArchiveEntry
        Return Me.AddFile(EntryType.Annex, file, name, friendlyName)
    End Function

    '''<summary>Adds a file as annex entry named after the file, with name as friendly name.</summary>
    Public Function AddAnnex(ByVal file As IO.FileInfo, ByVal name As String) As ArchiveEntry
        ' Unlike AddAnnexFileEx, the caller provides a FileInfo, and the second argument becomes
        ' only the friendly name.
        Return Me.AddFile(EntryType.Annex, file.FullName, file.Name, name)
    End Function

    Private Function AddFile(ByVal type As EntryType, ByVal file As String, ByVal name As String, ByVal friendlyName As String) As ArchiveEntry
        Try
            Dim entry As ArchiveEntry = Me.CreateEntry(type, name, friendlyName)
            ' The source file is copied into TempPath, so later changes to the source do not
            ' affect the archive.
            IO.File.Copy(file, entry.FilePath, True)
            Return Me.CompleteEntry(entry)
        Catch ex As Exception
            Throw Me.Fail(ex)
        End Try
    End Function

    '''<summary>Entry of that kind and name (an existing one is reused) with its file path in TempPath.</summary>
    Private Function CreateEntry(ByVal type As EntryType, ByVal name As String, ByVal friendlyName As String) As ArchiveEntry
        ' Rejecting invalid file name characters also rules out path separators. An entry file
        ' therefore always stays directly inside the data or annex folder.
        If String.IsNullOrEmpty(name) OrElse name.IndexOfAny(IO.Path.GetInvalidFileNameChars()) >= 0 Then
            Throw New ArgumentException(String.Format("Invalid entry name '{0}'.", name), "name")
        End If
        ' Data and annex entries are looked up separately, so a data entry and an annex entry may
        ' share a name. A match is reused, which makes adding the same name twice a replacement.
        Dim entry As ArchiveEntry = Me.m_Entries.Find(name, type)
        If entry Is Nothing Then
            entry = New ArchiveEntry
            entry.Name = name
            entry.EntryType = type
            entry.Owner = Me
            Me.m_Entries.Add(entry)
        End If
        ' A reused entry drops its cached data and earlier validation errors before its file is
        ' overwritten, so nothing from the old content survives.
        entry.FriendlyName = friendlyName
        entry.ResetData()
        entry.SetValidationErrors(New List(Of String))
        ' The path is recomputed even for a reused entry, so an entry read from an index now
        ' points to the same layout inside TempPath.
        entry.FilePath = IO.Path.Combine(Me.TempPath, Archive.GetEntryPath(type, name).Replace("/"c, IO.Path.DirectorySeparatorChar))
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(entry.FilePath))
        Return entry
    End Function

    Private Function CompleteEntry(ByVal entry As ArchiveEntry) As ArchiveEntry
        ' The size is the file length in bytes converted to Integer. A file longer than
        ' Integer.MaxValue makes CInt throw OverflowException, which the caller records through
        ' Fail.
        entry.Size = CInt(New IO.FileInfo(entry.FilePath).Length)
        ' Under NewData or All, every added data entry is validated right away. Annex entries are
        ' never validated.
        If entry.EntryType = EntryType.Data AndAlso Me.m_Validation <> ValidationMode.None Then Me.ValidateData(entry)
        Return entry
    End Function

    '''<summary>Text of an entry (XML of a data entry).</summary>
    Public Function GetData(ByVal entry As ArchiveEntry) As String
        Try
            ' The file is read with ReadAllText's default encoding detection, so the UTF-8 text
            ' written by AddDataEx reads back unchanged.
            Return IO.File.ReadAllText(Me.GetEntryFilePath(entry))
        Catch ex As Exception
            Throw Me.Fail(ex)
        End Try
    End Function

    '''<summary>Copies an entry to a file (an existing file is replaced).</summary>
    Public Sub GetEntryFile(ByVal entry As ArchiveEntry, ByVal file As String)
        Try
            ' An existing target file is overwritten.
            IO.File.Copy(Me.GetEntryFilePath(entry), file, True)
        Catch ex As Exception
            Throw Me.Fail(ex)
        End Try
    End Sub

    Private Function GetEntryFilePath(ByVal entry As ArchiveEntry) As String
        ' Index entries are written fresh on each request, so they can be read or copied without
        ' being stored in TempPath beforehand.
        If entry Is Nothing Then Throw New ArgumentNullException("entry")
        If entry.EntryType = EntryType.Index Then
            Me.WriteIndex()
            Return IO.Path.Combine(Me.TempPath, IndexEntryName)
        End If
        ' Rejects entries owned by another archive and entries that have no file yet, such as the
        ' placeholders made by GetArchiveEntry.
        If entry.Owner IsNot Me OrElse String.IsNullOrEmpty(entry.FilePath) Then
            Throw New ArgumentException(String.Format("The entry '{0}' is not part of this archive.", entry.Name), "entry")
        End If
        Return entry.FilePath
    End Function

    '''<summary>Table definition of a data entry: the table named like the entry (without extension).</summary>
    Private Function GetEntryTable(ByVal entry As ArchiveEntry) As Table
        ' Looks up the table named like the entry first, then the name without extension. Example:
        ' "Patient.xml" first searches for "Patient.xml", then for "Patient".
        Dim tbl As Table = Me.m_Tables.Find(entry.Name)
        If tbl Is Nothing Then tbl = Me.m_Tables.Find(IO.Path.GetFileNameWithoutExtension(entry.Name))
        Return tbl
    End Function

    '''<summary>Data of a data entry as DataSet, typed by its table definition when there is one.</summary>
    Friend Function ReadDataSet(ByVal entry As ArchiveEntry) As DataSet
        ' A missing file gives Nothing instead of an exception.
        If String.IsNullOrEmpty(entry.FilePath) OrElse Not IO.File.Exists(entry.FilePath) Then Return Nothing
        Dim ds As New DataSet
        Dim tbl As Table = Me.GetEntryTable(entry)
        Using reader As XmlReader = XmlReader.Create(entry.FilePath)
            ' With a table definition, the typed DataTable is added first and IgnoreSchema loads
            ' only elements that match it, so columns get their defined types. Without one,
            ' ReadXml infers a schema from the XML, or uses an inline one when present.
            If tbl IsNot Nothing Then
                ds.Tables.Add(tbl.CreateDataTable())
                ds.ReadXml(reader, XmlReadMode.IgnoreSchema)
            Else
                ds.ReadXml(reader)
            End If
        End Using
        ' Marks all loaded rows as Unchanged, so later edits show up as real changes.
        ds.AcceptChanges()
        Return ds
    End Function

#End Region

#Region "Validation"

    '''<summary>Validates every data entry against its table definition; True when all fit.</summary>
    Public Function ValidateData() As Boolean
        Dim valid As Boolean = True
        ' Validation does not stop at the first invalid entry. Every data entry gets its error
        ' list refreshed.
        For Each entry As ArchiveEntry In Me.m_Entries
            If entry.EntryType = EntryType.Data AndAlso Not Me.ValidateData(entry) Then valid = False
        Next
        Return valid
    End Function

    '''<summary>
    '''Validates a data entry: well-formed XML; every row element is a table of the structure (the
    '''entry's own table when it is named after one); every field is a column of it with a value of
    '''the column type and length; no non-null column is missing. The errors are kept in the entry.
    '''</summary>
    Public Function ValidateData(ByVal entry As ArchiveEntry) As Boolean
        Dim errors As New List(Of String)
        Try
            Dim doc As XDocument = XDocument.Load(Me.GetEntryFilePath(entry))
            Dim own As Table = Me.GetEntryTable(entry)
            ' With no tables defined, only well-formedness is checked, and any loaded XML counts
            ' as valid.
            If Me.m_Tables.Count > 0 Then
                For Each row As XElement In doc.Root.Elements()
                    ' Skips an inline schema written at the start of DataSet XML, so it is not
                    ' reported as an unknown table.
                    If row.Name.LocalName = "schema" Then Continue For
                    Dim tbl As Table = Me.m_Tables.Find(row.Name.LocalName)
                    If tbl Is Nothing Then
                        errors.Add(String.Format("Unknown table '{0}'.", row.Name.LocalName))
                        Continue For
                    End If
                    ' A row of a known but different table is reported, and it is still checked
                    ' against its own table's columns.
                    If own IsNot Nothing AndAlso tbl IsNot own Then
                        errors.Add(String.Format("Row of table '{0}' in the entry of table '{1}'.", tbl.Name, own.Name))
                    End If
                    Archive.ValidateRow(tbl, row, errors)
                Next
            End If
        Catch ex As XmlException
            ' Only malformed XML becomes a validation error. Other failures, such as a foreign
            ' entry or a missing file, propagate to the caller.
            errors.Add(ex.Message)
        End Try
        ' Each message is prefixed with the entry name. Example: "Patient.xml: Unknown table
        ' 'X'.". The list replaces the errors from the previous validation.
        entry.SetValidationErrors(errors.Select(Function(e) String.Concat(entry.Name, ": ", e)).ToList())
        Return errors.Count = 0
    End Function

    Private Shared Sub ValidateRow(ByVal tbl As Table, ByVal row As XElement, ByVal errors As List(Of String))
        ' Unknown columns and bad values are reported per field, so a row can add several errors.
        For Each field As XElement In row.Elements()
            Dim col As Column = tbl.GetColumn(field.Name.LocalName)
            If col Is Nothing Then
                errors.Add(String.Format("Unknown column '{0}' in table '{1}'.", field.Name.LocalName, tbl.Name))
                Continue For
            End If
            If Not Archive.IsValidValue(col, field.Value) Then
                errors.Add(String.Format("Value '{0}' does not fit column '{1}' ({2}) of table '{3}'.", field.Value, col.Name, col.Type, tbl.Name))
            End If
        Next
        For Each col As Column In tbl.Columns
            ' The name comparison ignores case. Example: a non-null column "Name" counts as
            ' present when the row has a "NAME" field.
            If Not col.AllowNull AndAlso row.Elements().All(Function(f) Not String.Equals(f.Name.LocalName, col.Name, StringComparison.OrdinalIgnoreCase)) Then
                errors.Add(String.Format("Column '{0}' of table '{1}' is missing.", col.Name, tbl.Name))
            End If
        Next
    End Sub

    Private Shared Function IsValidValue(ByVal col As Column, ByVal value As String) As Boolean
        Try
            ' Each converter throws FormatException or OverflowException on a bad value, and the
            ' catches below turn that into False. Example: "300" for a Byte column overflows;
            ' "abc" for Int fails to parse.
            Select Case col.Type
                Case ColumnType.Base64Binary : Convert.FromBase64String(value)
                Case ColumnType.Boolean : XmlConvert.ToBoolean(value)
                Case ColumnType.Byte : XmlConvert.ToByte(value)
                Case ColumnType.DateTime : XmlConvert.ToDateTime(value, XmlDateTimeSerializationMode.RoundtripKind)
                Case ColumnType.Decimal : XmlConvert.ToDecimal(value)
                Case ColumnType.Double : XmlConvert.ToDouble(value)
                Case ColumnType.Duration : XmlConvert.ToTimeSpan(value)
                Case ColumnType.Float : XmlConvert.ToSingle(value)
                Case ColumnType.Int : XmlConvert.ToInt32(value)
                Case ColumnType.Long : XmlConvert.ToInt64(value)
                Case ColumnType.Short : XmlConvert.ToInt16(value)
                ' Applies to strings and any other type not listed. A Length of 0 or less means no
                ' limit. Example: Length 5 rejects "abcdef" and accepts "abc".
                Case Else : Return col.Length <= 0 OrElse value.Length <= col.Length
            End Select
            Return True
        Catch ex As FormatException
            Return False
        Catch ex As OverflowException
            Return False
        End Try
    End Function

    '''<summary>True when no data entry had errors at its last validation.</summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            ' True for an archive without entries, and true when no entry kept errors from its
            ' last validation.
            Return Me.m_Entries.All(Function(e) e.IsValid)
        End Get
    End Property

    '''<summary>Errors of the last validation of every entry ("entry: error").</summary>
    Public ReadOnly Property ValidationErrors() As String()
        Get
            ' The lists of all entries are flattened in entry order. Entries that were never
            ' validated contribute none.
            Return Me.m_Entries.SelectMany(Function(e) e.ValidationErrors).ToArray()
        End Get
    End Property

#End Region

#Region "Database schema"

    '''<summary>
    '''New archive holding the tables (catalog, schema, type and columns) of a database. The
    '''schema is read with the connection's GetSchema("Tables"/"Columns") when it has one.
    '''</summary>
    Public Shared Function FromDB(ByVal con As IDbConnection) As Archive
        Dim arch As New Archive
        ' A Nothing connection gives an empty archive and no exception.
        If con Is Nothing Then Return arch
        Dim opened As Boolean = False
        ' The connection is opened only when it is not open already, and the Finally block closes
        ' it only in that case. A connection passed in open stays open.
        If con.State <> ConnectionState.Open Then
            con.Open()
            opened = True
        End If
        Try
            Dim tables As DataTable = Archive.GetSchema(con, "Tables")
            If tables Is Nothing Then Return arch
            For Each row As DataRow In tables.Rows
                Dim tbl As New Table(Archive.SchemaValue(row, "TABLE_NAME"))
                ' SchemaValue tries the first column name, then the second, so providers that name
                ' these columns differently are read the same way.
                tbl.CatalogName = Archive.SchemaValue(row, "TABLE_CATALOG", "TABLE_CAT")
                tbl.Schema = Archive.SchemaValue(row, "TABLE_SCHEMA", "TABLE_SCHEM")
                tbl.TableType = Archive.SchemaValue(row, "TABLE_TYPE")
                tbl.Comment = Archive.SchemaValue(row, "DESCRIPTION", "REMARKS")
                arch.Tables.Add(tbl)
            Next
            Dim columns As DataTable = Archive.GetSchema(con, "Columns")
            If columns IsNot Nothing Then
                Dim rows As IEnumerable(Of DataRow) = columns.Rows.Cast(Of DataRow)()
                ' When ordinal positions are present, columns are sorted by them, and a null
                ' position counts as 0. OrderBy is stable, so rows with equal positions keep their
                ' provider order.
                If columns.Columns.Contains("ORDINAL_POSITION") Then
                    rows = rows.OrderBy(Function(r) If(r.IsNull("ORDINAL_POSITION"), 0, Convert.ToInt32(r("ORDINAL_POSITION"))))
                End If
                For Each row As DataRow In rows
                    ' Name, schema and catalog must all match. SchemaValue gives "" for a missing
                    ' value, so a provider without schemas matches tables whose schema is also "".
                    Dim tbl As Table = arch.Tables.Find(Function(t) t.Name = Archive.SchemaValue(row, "TABLE_NAME") AndAlso
                                                           t.Schema = Archive.SchemaValue(row, "TABLE_SCHEMA", "TABLE_SCHEM") AndAlso
                                                           t.CatalogName = Archive.SchemaValue(row, "TABLE_CATALOG", "TABLE_CAT"))
                    If tbl Is Nothing Then Continue For
                    Dim col As New Column(Archive.SchemaValue(row, "COLUMN_NAME"), Archive.GetColumnType(Archive.SchemaValue(row, "DATA_TYPE")))
                    Dim nullable As String = Archive.SchemaValue(row, "IS_NULLABLE")
                    ' Only "NO" or "False", in any case, make a column non-null. An empty or
                    ' unknown value allows null.
                    col.AllowNull = Not (nullable.Equals("NO", StringComparison.OrdinalIgnoreCase) OrElse nullable.Equals("False", StringComparison.OrdinalIgnoreCase))
                    Dim length As Integer
                    ' The length is taken only for string columns whose maximum length parses as
                    ' an integer. Example: "50" gives Length 50, and "" leaves the default.
                    If col.Type = ColumnType.String AndAlso Integer.TryParse(Archive.SchemaValue(row, "CHARACTER_MAXIMUM_LENGTH"), length) Then col.Length = length
                    col.Comment = Archive.SchemaValue(row, "DESCRIPTION")
                    tbl.Columns.Add(col)
                Next
            End If
        Finally
            ' Closes only a connection opened above, even when reading the schema failed.
            If opened Then con.Close()
        End Try
        Return arch
    End Function

    '''<summary>Schema collection of a connection; Nothing when the connection has none.</summary>
    Private Shared Function GetSchema(ByVal con As IDbConnection, ByVal collection As String) As DataTable
        Try
            ' DbConnection offers GetSchema directly. Any other IDbConnection is called late-bound
            ' through Object.
            If TypeOf con Is System.Data.Common.DbConnection Then Return DirectCast(con, System.Data.Common.DbConnection).GetSchema(collection)
            Dim connection As Object = con
            ' A connection type without a GetSchema member makes the late-bound call throw
            ' MissingMemberException, which becomes Nothing below.
            Return CType(connection.GetSchema(collection), DataTable)
        Catch ex As MissingMemberException
            Return Nothing
        Catch ex As NotSupportedException
            Return Nothing
        Catch ex As NotImplementedException
            Return Nothing
        Catch ex As ArgumentException
            Return Nothing
        End Try
    End Function

    '''<summary>Column type of a schema DATA_TYPE: a type name or an OLE DB type number; String when unknown.</summary>
    Private Shared Function GetColumnType(ByVal dataType As String) As ColumnType
        ' Matching is case-insensitive through lowercasing. Example: "INT" gives Int, while
        ' "VARCHAR" has no case and gives String.
        Select Case dataType.ToLowerInvariant()
            Case "3", "int", "integer", "counter", "autoincrement" : Return ColumnType.Int
            Case "2", "smallint", "short" : Return ColumnType.Short
            Case "20", "bigint", "long" : Return ColumnType.Long
            Case "17", "16", "tinyint", "byte" : Return ColumnType.Byte
            Case "11", "bit", "bool", "boolean", "yesno", "logical" : Return ColumnType.Boolean
            Case "7", "133", "134", "135", "date", "time", "datetime", "timestamp" : Return ColumnType.DateTime
            Case "4", "real", "single", "float4" : Return ColumnType.Float
            Case "5", "double", "float", "float8" : Return ColumnType.Double
            Case "6", "131", "decimal", "numeric", "currency", "money" : Return ColumnType.Decimal
            Case "128", "204", "205", "blob", "binary", "varbinary", "image", "longbinary" : Return ColumnType.Base64Binary
            Case Else : Return ColumnType.String
        End Select
    End Function

    Private Shared Function SchemaValue(ByVal row As DataRow, ByVal ParamArray names() As String) As String
        For Each n As String In names
            ' The first of the given columns that exists and is not DBNull wins. If none
            ' qualifies, the result is "".
            If row.Table.Columns.Contains(n) AndAlso Not row.IsNull(n) Then Return CStr(row(n))
        Next
        Return String.Empty
    End Function

    '''<summary>Adds the table browser columns TABLE_NAME, TABLE_CAT, TABLE_TYPE and TABLE_SCHEMA.</summary>
    Public Shared Sub BuildDataTable(ByVal dt As DataTable)
        BuildDataTable(dt, False)
    End Sub

    '''<summary>Adds the table browser columns; for the articles table (see Articles) it is named ARTICLES.</summary>
    Public Shared Sub BuildDataTable(ByVal dt As DataTable, ByVal articles As Boolean)
        ' The table is renamed only for the articles variant. The column set is the same in both
        ' variants.
        If articles Then dt.TableName = "ARTICLES"
        For Each name As String In New String() {"TABLE_NAME", "TABLE_CAT", "TABLE_TYPE", "TABLE_SCHEMA"}
            ' Columns that already exist are left as they are, so calling this again on the same
            ' table adds nothing. New columns default to "".
            If Not dt.Columns.Contains(name) Then dt.Columns.Add(New DataColumn(name, GetType(String)) With {.DefaultValue = String.Empty})
        Next
    End Sub

#End Region

#Region "Viewer"

    '''<summary>
    '''Data entry of a reference table (named like the table); an entry with an empty table
    '''(REFERENCE_TEXT, REFERENCE_ID) when the archive has none.
    '''</summary>
    Public Function GetArchiveEntry(ByVal t As Global.Jalnoto.Rennovex.Tables.RennovexTable) As ArchiveEntry
        ' The entry is looked up by the table's name, first without and then with ".xml", among
        ' data entries only.
        Dim entry As ArchiveEntry = Me.m_Entries.Find(t.ToString, EntryType.Data)
        If entry Is Nothing Then entry = Me.m_Entries.Find(t.ToString & ".xml", EntryType.Data)
        ' A placeholder is created once per table value and then reused, so a selection stored on
        ' it survives later calls.
        If entry Is Nothing AndAlso Not Me.m_ViewEntries.TryGetValue(t, entry) Then
            ' The placeholder has no file and no owner, so GetData and GetEntryFile reject it.
            entry = New ArchiveEntry With {.Name = t.ToString, .FriendlyName = t.ToString, .EntryType = EntryType.Data}
            Me.m_ViewEntries.Add(t, entry)
            Dim ds As New DataSet
            Dim dt As DataTable = ds.Tables.Add(t.ToString)
            dt.Columns.Add(Global.Jalnoto.Rennovex.Tables.RennovexSchema.REFERENCE_TEXT, GetType(String))
            dt.Columns.Add(Global.Jalnoto.Rennovex.Tables.RennovexSchema.REFERENCE_ID, GetType(Integer))
            ' The DataSet holds one empty table with the two reference columns, ready for a viewer
            ' to show or fill.
            entry.DataSet = ds
        End If
        Return entry
    End Function

    '''<summary>
    '''Pairs (child, parent) of reference tables joined by a relation of the structure.
    '''</summary>
    Public ReadOnly Property AvailableEntries() As List(Of Tuple(Of Global.Jalnoto.Rennovex.Tables.RennovexTable, Global.Jalnoto.Rennovex.Tables.RennovexTable))
        Get
            Dim result As New List(Of Tuple(Of Global.Jalnoto.Rennovex.Tables.RennovexTable, Global.Jalnoto.Rennovex.Tables.RennovexTable))
            For Each rel As Relation In Me.m_Relations
                Dim child, parent As Global.Jalnoto.Rennovex.Tables.RennovexTable
                ' Relations whose table names are not names of the reference table enum are
                ' skipped silently.
                If rel.ChildTable IsNot Nothing AndAlso rel.ParentTable IsNot Nothing AndAlso
                   [Enum].TryParse(rel.ChildTable.Name, child) AndAlso [Enum].TryParse(rel.ParentTable.Name, parent) Then
                    result.Add(Tuple.Create(child, parent))
                End If
            Next
            Return result
        End Get
    End Property

    '''<summary>Marks a reference id as selected in the entry of a reference table.</summary>
    Public Sub SetSelectedReference(ByVal id As Integer, ByVal t As Global.Jalnoto.Rennovex.Tables.RennovexTable)
        ' When the archive has no data entry for this table, this goes through GetArchiveEntry and
        ' may create the placeholder entry.
        Me.GetArchiveEntry(t).Selected = id
    End Sub

#End Region

End Class
