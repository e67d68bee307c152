Namespace Common

''' <summary>
''' The three GUIDs are the class, interface and event IDs that COM clients see. Changing any of
''' them breaks clients already registered against the old values.
''' </summary>
<ComClass("c5d9c670-4099-4060-8435-e2ee861b0072", "1b6c6b92-f762-471a-ad46-0e6605ab0b45", "88ace8ee-e04f-4021-a2d3-c3e7c5e99b52")> _
Public NotInheritable Class Archive
    Inherits ComErrorProvider
    Implements IDisposable

#Region " Object implementation "

    'local variable to hold the wrapped framework archive
    Private m_Archive As Jalnoto.Rennovex.Framework.Common.Archive

    'local variable to hold reference to Tables collection
    Private m_Tables As TableCollection

    'local variable to hold reference to Relations collection
    Private m_Relations As RelationCollection

    'local variable to hold reference to entries collection
    Private m_Entries As ArchiveEntryCollection

    'flag for testing if object has been created
    Private m_ObjectCreated As Boolean

    ''' <summary>
    ''' Friend scope keeps the framework archive hidden from COM while other wrappers in this
    ''' assembly can still reach it.
    ''' </summary>
    Friend ReadOnly Property [Object]() As Jalnoto.Rennovex.Framework.Common.Archive
        Get
            'return the wrapped framework archive
            Return Me.m_Archive
        End Get
    End Property

#End Region

#Region " Methods and properties list "

    ''' <summary>
    ''' COM clients can create archives only through this parameterless constructor. The new
    ''' framework archive it makes is owned by this wrapper.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.m_Archive = New Jalnoto.Rennovex.Framework.Common.Archive
        Me.m_ObjectCreated = True
    End Sub

    ''' <summary>
    ''' Wraps an archive returned by the framework, as FromDirectory does. This wrapper then
    ''' disposes that archive when it is disposed.
    ''' </summary>
    Friend Sub New(ByVal arch As Jalnoto.Rennovex.Framework.Common.Archive)
        MyBase.New()
        Me.m_Archive = arch
        Me.m_ObjectCreated = True
    End Sub

    'returns the archive file path
    Public ReadOnly Property Path() As String
        <DebuggerStepThrough()> Get
            Return Me.m_Archive.Path
        End Get
    End Property

    'retrieves/sets the database author
    Public Property Author() As String
        <DebuggerStepThrough()> Get
            Return Me.m_Archive.Author
        End Get
        <DebuggerStepThrough()> Set(ByVal Value As String)
            Me.m_Archive.Author = Value
        End Set
    End Property

    'retrieves/sets the database date
    Public Property [Date]() As Date
        <DebuggerStepThrough()> Get
            Return Me.m_Archive.Date
        End Get
        <DebuggerStepThrough()> Set(ByVal Value As Date)
            Me.m_Archive.Date = Value
        End Set
    End Property

    'retrieves/sets the RennovexId associated with the generator tool
    'i.e.: rennovex.apps.jalnoto.smm1.generator@1.0.0.0
    Public Property GeneratorRennovexId() As String
        <DebuggerStepThrough()> Get
            Return Me.m_Archive.GeneratorRennovexId
        End Get
        <DebuggerStepThrough()> Set(ByVal Value As String)
            Me.m_Archive.GeneratorRennovexId = Value
        End Set
    End Property

    'retrieves/sets the RennovexId of this archive
    'i.e.: rennovex.apps.jalnoto.smm.archive@1.0.0.0
    Public Property RennovexId() As String
        <DebuggerStepThrough()> Get
            Return Me.m_Archive.RennovexId
        End Get
        <DebuggerStepThrough()> Set(ByVal Value As String)
            Me.m_Archive.RennovexId = Value
        End Set
    End Property

    'retrieves/sets the database language
    Public Property Language() As String
        <DebuggerStepThrough()> Get
            Return Me.m_Archive.Language
        End Get
        <DebuggerStepThrough()> Set(ByVal Value As String)
            Me.m_Archive.Language = Value
        End Set
    End Property

    'retrieves/sets the author's email
    Public Property Email() As String
        <DebuggerStepThrough()> Get
            Return Me.m_Archive.Email
        End Get
        <DebuggerStepThrough()> Set(ByVal Value As String)
            Me.m_Archive.Email = Value
        End Set
    End Property

    'retrieves/sets the author's phone number
    Public Property Phone() As String
        <DebuggerStepThrough()> Get
            Return Me.m_Archive.Phone
        End Get
        <DebuggerStepThrough()> Set(ByVal Value As String)
            Me.m_Archive.Phone = Value
        End Set
    End Property

    'retrieves/sets the template RennovexId
    Public Property TemplateRennovexId() As String
        <DebuggerStepThrough()> Get
            Return Me.m_Archive.TemplateRennovexId
        End Get
        <DebuggerStepThrough()> Set(ByVal Value As String)
            Me.m_Archive.TemplateRennovexId = Value
        End Set
    End Property

    'retrieves/sets the template url
    Public Property TemplateUrl() As String
        <DebuggerStepThrough()> Get
            Return Me.m_Archive.TemplateUrl
        End Get
        <DebuggerStepThrough()> Set(ByVal Value As String)
            Me.m_Archive.TemplateUrl = Value
        End Set
    End Property

    'retrieves/sets the title of the database
    Public Property Title() As String
        <DebuggerStepThrough()> Get
            Return Me.m_Archive.Title
        End Get
        <DebuggerStepThrough()> Set(ByVal Value As String)
            Me.m_Archive.Title = Value
        End Set
    End Property

    'retrieves/sets the validation mode on the database
    Public Property Validation() As GlobalDeclarations.ValidationMode
        <DebuggerStepThrough()> Get
            Return Me.m_Archive.Validation
        End Get
        <DebuggerStepThrough()> Set(ByVal Value As GlobalDeclarations.ValidationMode)
            Me.m_Archive.Validation = Value
        End Set
    End Property

    'collection of structure tables
    Public ReadOnly Property Tables() As TableCollection
        <DebuggerStepThrough()> Get
            ' The collection is built on first use and kept, so every call returns the same
            ' instance bound to m_Archive. Reset and ResetFromFile act on that same m_Archive, so
            ' the cached collection stays in place.
            If Me.m_Tables Is Nothing Then
                Me.m_Tables = New TableCollection(Me.m_Archive.Tables)
            End If
            Return Me.m_Tables
        End Get
    End Property

    'collection of data entries
    Public ReadOnly Property Entries() As ArchiveEntryCollection
        <DebuggerStepThrough()> Get
            ' Cached the same way as Tables: one collection per wrapper, created on first access.
            If Me.m_Entries Is Nothing Then
                Me.m_Entries = New ArchiveEntryCollection(Me.m_Archive)
            End If
            Return Me.m_Entries
        End Get
    End Property

    'collection of table relationships
    Public ReadOnly Property Relations() As RelationCollection
        <DebuggerStepThrough()> Get
            ' Cached the same way as Tables: one collection per wrapper, created on first access.
            If Me.m_Relations Is Nothing Then
                Me.m_Relations = New RelationCollection(Me.m_Archive.Relations)
            End If
            Return Me.m_Relations
        End Get
    End Property

    'returns the property field associated with the provided key
    Public Property Item(ByVal key As String) As String
        <DebuggerStepThrough()> Get
            Return Me.m_Archive.Item(key)
        End Get

        <DebuggerStepThrough()> Set(ByVal value As String)
            Me.m_Archive.Item(key) = value
        End Set
    End Property

    'returns the number of stored user defined fields
    Public ReadOnly Property ItemCount() As Integer
        <DebuggerStepThrough()> Get
            Return Me.m_Archive.ItemCount
        End Get
    End Property

    'retrieves the list of keys
    Public ReadOnly Property Keys() As String()
        <DebuggerStepThrough()> Get
            Return Me.m_Archive.Keys
        End Get
    End Property

    'determines if this object is valid
    Public ReadOnly Property IsValid() As Boolean
        <DebuggerStepThrough()> Get
            Return Me.m_Archive.IsValid
        End Get
    End Property

    'retrieves the validation errors by entry
    Public ReadOnly Property ValidationErrors() As String()
        <DebuggerStepThrough()> Get
            Return Me.m_Archive.ValidationErrors
        End Get
    End Property

    'returns the temporary path this object is using
    Public ReadOnly Property TempPath() As String
        <DebuggerStepThrough()> Get
            Return Me.m_Archive.TempPath
        End Get
    End Property

    'resets this object from a directory
    Public Function FromDirectory(ByVal dir As String) As Archive
        ' The result is placed in a new Archive wrapper, and this wrapper is left as it is. The
        ' caller has to dispose the returned wrapper separately.
        Return New Archive(Me.m_Archive.FromDirectory(dir))
    End Function

    'clears all properties saved in this object
    Public Sub ClearItems()
        Me.m_Archive.ClearItems()
    End Sub

    'resets this object
    Public Sub Reset()
        Me.m_Archive.Reset()
    End Sub

    'resets this object using the specified file
    Public Sub ResetFromFile(ByVal file As String)
        Me.m_Archive.ResetFromFile(file)
    End Sub

    'saves this archive
    Public Sub Save()
        Me.m_Archive.Save()
    End Sub

    'saves the archive to the specific file
    Public Sub SaveToFile(ByVal file As String)
        Me.m_Archive.SaveToFile(file)
    End Sub

    'loads the archive structure
    Public Sub LoadStructure(ByVal data As String)
        Me.m_Archive.LoadStructure(data)
    End Sub

    'exports the xml schema for this archive
    Public Sub ExportXsd(ByVal file As String)
        Me.m_Archive.ExportXsd(file)
    End Sub

    'validates the data in this archive
    Public Function ValidateData() As Boolean
        Return Me.m_Archive.ValidateData()
    End Function

    'validates an entry
    Public Function ValidateDataByEntry(ByVal dataEntry As ArchiveEntry) As Boolean
        ' dataEntry must not be Nothing. Reading its Object property raises a
        ' NullReferenceException before the archive is called.
        Return Me.m_Archive.ValidateData(dataEntry.Object)
    End Function

    'adds a data chunk to the archive
    Public Function AddData(ByVal data As String, ByVal name As String) As ArchiveEntry
        ' Every Add method returns a new wrapper around the entry the archive created. Disposing
        ' that wrapper disposes the entry itself.
        Return New ArchiveEntry(Me.m_Archive.AddData(data, name))
    End Function

    'adds a data chunk to the archive (with extended information)
    Public Function AddDataEx(ByVal data As String, ByVal name As String, ByVal friendlyName As String) As ArchiveEntry
        Return New ArchiveEntry(Me.m_Archive.AddDataEx(data, name, friendlyName))
    End Function

    'adds a file to the archive
    Public Function AddDataFile(ByVal file As String) As ArchiveEntry
        Return New ArchiveEntry(Me.m_Archive.AddDataFile(file))
    End Function

    'adds a file to the archive (with extended information)
    Public Function AddDataFileEx(ByVal file As String, ByVal friendlyName As String) As ArchiveEntry
        Return New ArchiveEntry(Me.m_Archive.AddDataFileEx(file, friendlyName))
    End Function

    'adds an annexed file to the archive
    Public Function AddAnnexFile(ByVal file As String) As ArchiveEntry
        Return New ArchiveEntry(Me.m_Archive.AddAnnexFile(file))
    End Function

    'adds an annexed file to the archive (with extended information)
    Public Function AddAnnexFileEx(ByVal file As String, ByVal friendlyName As String) As ArchiveEntry
        Return New ArchiveEntry(Me.m_Archive.AddAnnexFileEx(file, friendlyName))
    End Function

    'adds a stream to the archive
    Public Function AddAnnexStream(ByVal file As String, ByVal name As String) As ArchiveEntry
        Return New ArchiveEntry(Me.m_Archive.AddAnnexStream(file, name))
    End Function

    'adds a stream to the archive (with extended information)
    Public Function AddAnnexStreamEx(ByVal file As String, ByVal name As String, ByVal friendlyName As String) As ArchiveEntry
        Return New ArchiveEntry(Me.m_Archive.AddAnnexStreamEx(file, name, friendlyName))
    End Function

    'returns a data chunk
    Public Function GetData(ByVal entry As ArchiveEntry) As String
        ' A Nothing entry fails here with a NullReferenceException, for the same reason as in
        ' ValidateDataByEntry.
        Return Me.m_Archive.GetData(entry.Object)
    End Function

    'saves a data chunk to a file
    Public Sub GetEntryFile(ByVal entry As ArchiveEntry, ByVal file As String)
        ' entry must not be Nothing, for the same reason as in GetData.
        Me.m_Archive.GetEntryFile(entry.Object, file)
    End Sub

    'returns the last exception information
    Public Overrides Function GetLastExceptionInformation() As String
        Return Me.m_Archive.GetLastExceptionInformation()
    End Function

#End Region

#Region " IDisposable implementation "

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Sub Dispose(ByVal disposing As Boolean)
        ' Only the first call disposes the framework archive. The cached Tables, Entries and
        ' Relations collections are not disposed here and still refer to it.
        If Not Me.disposedValue Then
            If Me.m_ObjectCreated Then
                Me.m_Archive.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.

        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class

End Namespace
