Imports System.Collections.ObjectModel
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

#Region " Profile Configuration "

''' <summary>
''' Represents a framework profile.
''' </summary>
''' <remarks>A profile will always
''' refer to a data structure definition and defines the parameters for the different
''' plug-ins (e. g. import and exports).</remarks>
Public Class ProfileConfiguration
  Implements IDisposable

#Region " Public Constants "

  ''' <summary>
  ''' Public constants are compiled into calling assemblies. Changing a value here also requires
  ''' rebuilding those callers.
  ''' </summary>
  Public Const c_SectionGeneral As String = "General"
  Public Const c_KeyDataStructure As String = "DataStructure"
  Public Const c_KeyDataFilter As String = "DataFilter"
  Public Const c_KeyName As String = "Name"
  Public Const c_KeyDescription As String = "Description"
  Public Const c_KeyDate As String = "date"
  Public Const c_KeyAuthor As String = "author"
  Public Const c_KeyGeneratorRennovexId As String = "generatorId"
  Public Const c_KeyTemplateRennovexId As String = "templateId"
  Public Const c_KeyCommunicators As String = "Communicators"
  Public Const c_KeyTransformers As String = "Transformers"

#End Region

#Region " Fields "

  ''' <summary>
  ''' Two levels: the outer key is a section name such as c_SectionGeneral, and the inner
  ''' dictionary maps each key in that section to its string value.
  ''' </summary>
  Private m_Data As Dictionary(Of String, Dictionary(Of String, String))
  ''' <summary>
  ''' Values are typed as Object, so a parameter can hold any value and callers must cast on read.
  ''' </summary>
  Private m_Parameter As Dictionary(Of String, Object)
  Private m_Framework As RennovexFramework
  ''' <summary>
  ''' ReadOnlyCollection wraps its list, so callers cannot add or remove plug-ins through these
  ''' caches.
  ''' </summary>
  Private m_TransformerCache As ReadOnlyCollection(Of ITransformer)
  Private m_CommunicatorCache As ReadOnlyCollection(Of ICommunicator)
  Private m_ParameterCache As ReadOnlyCollection(Of IParameter)
  Private m_InvalidPlugIns As Collection(Of String)
  ''' <summary>
  ''' Resolved single plug-ins by key; a key that is present but maps to Nothing was resolved
  ''' without a valid plug-in.
  ''' </summary>
  Private m_PlugInCache As New Dictionary(Of String, IPlugIn)(StringComparer.OrdinalIgnoreCase)
  Private ReadOnly m_SyncRoot As New Object()

  ''' <summary>
  ''' Keys of the plug-in type names in the General section, and the section of the parameter
  ''' values saved with the profile.
  ''' </summary>
  Private Const c_KeyExportPlugIn As String = "ExportPlugIn"
  Private Const c_KeyImportPlugIn As String = "ImportPlugIn"
  Private Const c_KeyFilterPlugIn As String = "FilterPlugIn"
  Private Const c_SectionParameters As String = "Parameters"
  ''' <summary>
  ''' Separators of the type names in the Transformers and Communicators lists (never a comma,
  ''' which assembly-qualified names contain).
  ''' </summary>
  Private Shared ReadOnly c_ListSeparators As Char() = {";"c, ControlChars.Cr, ControlChars.Lf}

#End Region

#Region " Construction "

  ''' <summary>
  ''' Creates a new instance and detects the framework automatically.
  ''' </summary>
  ''' <remarks>This constructor will fail if no framework is set in the
  ''' current process.</remarks>
  Public Sub New()
    Me.New(GetCurrentFramework())
  End Sub

  ''' <summary>
  ''' Creates a new instance of the configuration object.
  ''' </summary>
  ''' <param name="framework">Framework to use.</param>
  Public Sub New(ByVal framework As RennovexFramework)
    m_Framework = framework
    m_Data = New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
    m_InvalidPlugIns = New Collection(Of String)
  End Sub

  Public Sub New(ByVal framework As RennovexFramework, ByVal data As String)
    Me.New(framework)
    m_Data = BuildDataCache(data)
  End Sub

#End Region

#Region " Standard Properties "

  Public Overridable ReadOnly Property Framework As RennovexFramework
    Get
      Return m_Framework
    End Get
  End Property

  Public Overridable Property Name As String
    Get
      Return Item(c_SectionGeneral, c_KeyName)
    End Get
    Set(ByVal value As String)
      Item(c_SectionGeneral, c_KeyName) = value
    End Set
  End Property

  Public Overridable Property Description As String
    Get
      Return Item(c_SectionGeneral, c_KeyDescription)
    End Get
    Set(ByVal value As String)
      Item(c_SectionGeneral, c_KeyDescription) = value
    End Set
  End Property

  ''' <summary>
  ''' Returns a list of keys that are available in the specified section.
  ''' </summary>
  ''' <remarks>Returns an empty collection if no mapping is found.</remarks>
  Public Overridable Default ReadOnly Property ItemKeys(ByVal section As String) As IList(Of String)
    Get
      SyncLock m_SyncRoot
        Dim d As Dictionary(Of String, String) = SearchSectionDictionary(section)
        If d Is Nothing Then d = m_EmptySection
        Return New List(Of String)(d.Keys)
      End SyncLock
    End Get
  End Property

  ''' <summary>
  ''' Gets or sets new mapping values for the specified item.
  ''' </summary>
  ''' <remarks>Setting a new item, for which the caller has no modificaiton rights throws an exception.
  ''' Setting a item value to an empty string or Nothing removes the mapping.</remarks>
  Public Overridable Property Item(ByVal section As String, ByVal key As String) As String
    Get
      SyncLock m_SyncRoot
        Dim d As Dictionary(Of String, String) = SearchSectionDictionary(section)
        Dim value As String = Nothing
        If d IsNot Nothing AndAlso key IsNot Nothing Then d.TryGetValue(key, value)
        Return value
      End SyncLock
    End Get
    Set(ByVal value As String)
      If section Is Nothing Then Throw New ArgumentNullException("section")
      If key Is Nothing Then Throw New ArgumentNullException("key")
      SyncLock m_SyncRoot
        Dim d As Dictionary(Of String, String) = SearchSectionDictionary(section)
        If String.IsNullOrEmpty(value) Then
          If d IsNot Nothing Then
            d.Remove(key)
            If d.Count = 0 Then m_Data.Remove(section)
          End If
        Else
          If d Is Nothing Then
            d = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            m_Data.Add(section, d)
          End If
          d(key) = value
        End If
        ' Plug-in lists and plug-in type names are resolved again on the next access.
        If String.Equals(section, c_SectionGeneral, StringComparison.OrdinalIgnoreCase) AndAlso _
           (String.Equals(key, c_KeyTransformers, StringComparison.OrdinalIgnoreCase) OrElse _
            String.Equals(key, c_KeyCommunicators, StringComparison.OrdinalIgnoreCase) OrElse _
            String.Equals(key, c_KeyFilterPlugIn, StringComparison.OrdinalIgnoreCase) OrElse _
            String.Equals(key, c_KeyExportPlugIn, StringComparison.OrdinalIgnoreCase) OrElse _
            String.Equals(key, c_KeyImportPlugIn, StringComparison.OrdinalIgnoreCase)) Then
          ClearPlugInCache()
        End If
      End SyncLock
    End Set
  End Property

  ''' <summary>
  ''' Returns a list of supported parameters.
  ''' </summary>
  ''' <remarks>Each profile defines its parameters, that may occur in...
  '''   ...export/import file IO
  '''   ...queries for data source
  '''   ...user interface</remarks>
  Public Overridable ReadOnly Property SupportedParameters As ReadOnlyCollection(Of IParameter)
    Get
      SyncLock m_SyncRoot
        If m_ParameterCache Is Nothing Then m_ParameterCache = BuildParameterCache()
        Return m_ParameterCache
      End SyncLock
    End Get
  End Property

  ''' <summary>
  ''' Gets a list of parameter keys of the current profile containing all parameters that are not assigned to a plugin interface type.
  ''' </summary>
  Public Overridable ReadOnly Property ParameterKeys As IList(Of String)
    Get
      SyncLock m_SyncRoot
        InitializeParameters()
        Return New List(Of String)(m_Parameter.Keys)
      End SyncLock
    End Get
  End Property

  ''' <summary>
  ''' Gets or sets the value of the specified parameter. If no value object is assigned
  ''' for the specified parameter key, the ValueSource attribute of the associated
  ''' IParameter metadata is used to resolve the value.
  ''' </summary>
  ''' <param name="key">Parameter key to get/set</param>
  ''' <value>Value to set.</value>
  ''' <returns>Value of the parameter (either it's mapped value or the value of 
  ''' the value source or the value of the default instance.)</returns>
  ''' <remarks>The key is either a string containing the name of the parameter, or
  ''' the IParameter instance that describes the parameter. If the key is a string
  ''' object, the parameter is resolved dynamically, using the 
  ''' SupportedParameters collection. If a key for a parameter object is set, an
  ''' InvalidParameterKey exception is thrown. If the parameter object is invalid (outside
  ''' the assembly), the framework performs an automatic resolution of the parameter
  ''' by searching a legal instance (using object comparison and emptying the invalid
  ''' parameters in the supported parameter list).
  ''' Default values are returned instead of string mapping values.<para>
  ''' If no source is specified, an empty string is returned instead of Nothing the
  ''' as parameter value.</para>
  ''' <para>Note, that the caller has no rights to modify the parameter's value in
  '''  the following cases:</para>
  ''' <list>
  ''' <item>A source mapping is defined.</item>
  ''' <item>A value provider object is specified.</item>
  ''' <item>The default value is returned</item>
  ''' </list></remarks>
  Public Overridable Property Parameter(ByVal key As String) As Object
    Get
      If key Is Nothing Then Throw New ArgumentNullException("key")
      SyncLock m_SyncRoot
        InitializeParameters()
        Dim value As Object = Nothing
        If m_Parameter.TryGetValue(key, value) Then Return value
      End SyncLock
      ' Declared but unassigned parameters give their default value (an empty string if
      ' there is none); unknown keys give Nothing.
      Dim p As IParameter = SearchParameter(SupportedParameters, key)
      If p Is Nothing Then Return Nothing
      If p.DefaultValue Is Nothing Then Return String.Empty
      Return p.DefaultValue
    End Get
    Set(ByVal value As Object)
      If key Is Nothing Then Throw New ArgumentNullException("key")
      SyncLock m_SyncRoot
        InitializeParameters()
        If value Is Nothing Then
          m_Parameter.Remove(key)
        Else
          m_Parameter(key) = value
        End If
      End SyncLock
    End Set
  End Property

  ''' <summary>
  ''' Overload keyed by the parameter descriptor rather than its name. The remarks on the string
  ''' overload describe how keys are resolved.
  ''' </summary>
  Public Overridable Property Parameter(ByVal key As IParameter) As Object
    Get
      Return Parameter(ResolveParameterName(key))
    End Get
    Set(ByVal value As Object)
      Parameter(ResolveParameterName(key)) = value
    End Set
  End Property


#End Region

#Region " Profile Properties "

  ''' <summary>
  ''' Gets or sets the configuration data as string.
  ''' </summary>
  ''' <remarks>This property is thread-safe. If both the profile configuration data
  ''' and the associated profile are changed, this may result in unexpected behaviour.
  ''' </remarks>
  Public Overridable Property ConfigurationData As String
    Get
      SyncLock m_SyncRoot
        Return SaveDataCache(m_Data)
      End SyncLock
    End Get
    Set(ByVal value As String)
      Dim data As Dictionary(Of String, Dictionary(Of String, String)) = BuildDataCache(value)
      SyncLock m_SyncRoot
        m_Data = data
        ClearPlugInCache()
        m_Parameter = Nothing
      End SyncLock
    End Set
  End Property

#End Region

#Region " Plug In Properties "

  ''' <summary>
  ''' Gets or sets the current context export plugin.
  ''' </summary>
  ''' <remarks>If the context does not refer to an export-plug-in, then
  ''' the property is set to Nothing (default).
  ''' <para>If the plug-in has set parameters that match its attributes
  ''' in the configuration parameters of the container profile, then these values
  ''' are imported automatically.</para>
  ''' <para>The plug-in is validated with the interface defined in the container profile.</para>
  ''' <para>When exporting a data, the export parameters are reread, so that you
  ''' do not have to care about the settings of the import process.</para>
  ''' <para>This property is thread-safe.</para></remarks>
  Public Overridable Property ExportPlugIn As IExport
    Get
      Return DirectCast(GetPlugIn(c_KeyExportPlugIn, GetType(IExport)), IExport)
    End Get
    Set(ByVal value As IExport)
      SetPlugIn(c_KeyExportPlugIn, value)
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the current context import plugin.
  ''' </summary>
  ''' <remarks>If the context does not refer to export-capable plugin, then
  ''' the property is set to Nothing (Default).
  ''' <para>If the plug-in has set parameters that match its attributes in the
  ''' configuration parameters of the container profile, then these values
  ''' are imported automatically.</para>
  ''' <para>The plug-in is validated with the interface defined in the container profile.</para>
  ''' <para>When exporting a data, the export parameters are reread, so that you
  ''' do not have to care about the settings of the import process.</para>
  ''' </remarks>
  Public Overridable Property ImportPlugIn As IImport
    Get
      Return DirectCast(GetPlugIn(c_KeyImportPlugIn, GetType(IImport)), IImport)
    End Get
    Set(ByVal value As IImport)
      SetPlugIn(c_KeyImportPlugIn, value)
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the data filter plug-in.
  ''' </summary>
  ''' <remarks>The plug-in is validated with the interface defined in the container profile.</remarks>
  Public Overridable Property FilterPlugIn As IDataFilter
    Get
      Return DirectCast(GetPlugIn(c_KeyFilterPlugIn, GetType(IDataFilter)), IDataFilter)
    End Get
    Set(ByVal value As IDataFilter)
      SetPlugIn(c_KeyFilterPlugIn, value)
    End Set
  End Property

  Public Overridable ReadOnly Property Transformers As IList(Of ITransformer)
    Get
      SyncLock m_SyncRoot
        If m_TransformerCache Is Nothing Then
          m_TransformerCache = New ReadOnlyCollection(Of ITransformer)(ResolvePlugInList(Of ITransformer)(c_KeyTransformers))
        End If
        Return m_TransformerCache
      End SyncLock
    End Get
  End Property

  Public Overridable ReadOnly Property Communicators As IList(Of ICommunicator)
    Get
      SyncLock m_SyncRoot
        If m_CommunicatorCache Is Nothing Then
          m_CommunicatorCache = New ReadOnlyCollection(Of ICommunicator)(ResolvePlugInList(Of ICommunicator)(c_KeyCommunicators))
        End If
        Return m_CommunicatorCache
      End SyncLock
    End Get
  End Property

  Public Overridable ReadOnly Property InvalidPlugIns As ICollection(Of String)
    Get
      ' Every plug-in entry is resolved first, so the collection lists all names that fail.
      Dim plugIn As Object = ExportPlugIn
      plugIn = ImportPlugIn
      plugIn = FilterPlugIn
      plugIn = Transformers
      plugIn = Communicators
      Return m_InvalidPlugIns
    End Get
  End Property

#End Region

#Region " Public Methods "

  ''' <summary>
  ''' Returns the value of the specified parameter as string (Nothing when it is unknown).
  ''' </summary>
  Public Function [Get](ByVal key As String) As String
    Dim value As Object = Parameter(key)
    If value Is Nothing Then Return Nothing
    Return value.ToString()
  End Function

  ''' <summary>
  ''' Sets the specified parameter and saves its value with the profile configuration data.
  ''' </summary>
  ''' <remarks>A value set later through Parameter (e. g. from the command line) overrides it for one run.</remarks>
  Public Sub Add(ByVal key As String, ByVal value As String)
    Item(c_SectionParameters, key) = value
    Parameter(key) = If(String.IsNullOrEmpty(value), Nothing, value)
  End Sub

  ''' <summary>
  ''' Returns the connection source of the framework's storage.
  ''' </summary>
  Public Function GetConnection() As ProfileConnection
    Return New ProfileConnection(Me)
  End Function

  ''' <summary>
  ''' Gets the data filter settings saved with the profile (General/DataFilter).
  ''' </summary>
  Public ReadOnly Property DataFilter As DataFilterSettings
    Get
      Return New DataFilterSettings(Me)
    End Get
  End Property

#End Region

#Region " Protected Methods "

  ''' <summary>
  ''' Fills the data dictionary containing all framework configuration data
  ''' indexed by section name.
  ''' </summary>
  ''' <remarks>If section and keys are provided, it reads the configuration data
  ''' into the instance data</remarks>
  Private Shared Function BuildDataCache(ByVal value As String) As Dictionary(Of String, Dictionary(Of String, String))
    Dim data As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
    If String.IsNullOrEmpty(value) OrElse value.Trim().Length = 0 Then Return data

    ' <ProfileConfiguration><Section name="..."><Item key="...">value</Item></Section></ProfileConfiguration>
    Dim root As XElement = XElement.Parse(value, LoadOptions.PreserveWhitespace)
    For Each sectionElement As XElement In root.Elements("Section")
      Dim sectionName As String = CStr(sectionElement.Attribute("name"))
      If sectionName Is Nothing Then Throw New FormatException("Section without name in profile configuration data.")
      Dim section As Dictionary(Of String, String) = Nothing
      If Not data.TryGetValue(sectionName, section) Then
        section = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        data.Add(sectionName, section)
      End If
      For Each itemElement As XElement In sectionElement.Elements("Item")
        Dim key As String = CStr(itemElement.Attribute("key"))
        If key Is Nothing Then Throw New FormatException("Item without key in profile configuration data.")
        If itemElement.Value.Length > 0 Then section(key) = itemElement.Value
      Next
      If section.Count = 0 Then data.Remove(sectionName)
    Next
    Return data
  End Function

  Private Shared Function SaveDataCache(ByVal data As Dictionary(Of String, Dictionary(Of String, String))) As String
    Dim root As New XElement("ProfileConfiguration")
    If data IsNot Nothing Then
      For Each section As KeyValuePair(Of String, Dictionary(Of String, String)) In data
        Dim sectionElement As New XElement("Section", New XAttribute("name", section.Key))
        For Each item As KeyValuePair(Of String, String) In section.Value
          sectionElement.Add(New XElement("Item", New XAttribute("key", item.Key), item.Value))
        Next
        root.Add(sectionElement)
      Next
    End If
    Return root.ToString(SaveOptions.DisableFormatting)
  End Function

  ''' <summary>
  ''' Builds the information cache for valid parameters.
  ''' </summary>
  Private Function BuildParameterCache() As ReadOnlyCollection(Of IParameter)
    Dim plugIns As New List(Of Object)
    plugIns.Add(ExportPlugIn)
    plugIns.Add(ImportPlugIn)
    plugIns.Add(FilterPlugIn)
    plugIns.AddRange(Transformers)
    plugIns.AddRange(Communicators)

    ' Parameters with one name declared by several plug-ins are joined into a SharedParameter.
    Dim result As New List(Of IParameter)
    For Each declaration As IParameterDeclaration In plugIns.OfType(Of IParameterDeclaration)()
      If declaration.Parameters Is Nothing Then Continue For
      For Each p As IParameter In declaration.Parameters
        If p Is Nothing Then Continue For
        Dim index As Integer = result.FindIndex(Function(x) String.Equals(x.Name, p.Name, StringComparison.Ordinal))
        If index < 0 Then
          result.Add(p)
        ElseIf TypeOf result(index) Is SharedParameter Then
          DirectCast(result(index), SharedParameter).Parameters.Add(p)
        Else
          Dim joined As New SharedParameter(result(index))
          joined.Parameters.Add(p)
          result(index) = joined
        End If
      Next
    Next
    Return New ReadOnlyCollection(Of IParameter)(result)
  End Function

  ''' <summary>
  ''' Searches the specified parameter using name-based comparison.
  ''' </summary>
  ''' <remarks>Used to "repair" processor instances.</remarks>
  Private Shared Function SearchParameter(ByVal list As IList(Of IParameter), ByVal name As String) As IParameter
    If list Is Nothing Then Return Nothing
    For Each p As IParameter In list
      If p IsNot Nothing AndAlso String.Equals(p.Name, name, StringComparison.Ordinal) Then Return p
    Next
    Return Nothing
  End Function

  Private Sub ClearPlugInCache()
    SyncLock m_SyncRoot
      m_TransformerCache = Nothing
      m_CommunicatorCache = Nothing
      m_ParameterCache = Nothing
      m_PlugInCache.Clear()
      If m_InvalidPlugIns IsNot Nothing Then m_InvalidPlugIns.Clear()
    End SyncLock
  End Sub

  ''' <summary>
  ''' Resolves the plug-in type name stored under the specified key of the General section.
  ''' </summary>
  ''' <remarks>Nothing if no plug-in is configured; names that do not resolve to the
  ''' interface are added to InvalidPlugIns.</remarks>
  Private Function GetPlugIn(ByVal key As String, ByVal plugInType As Type) As IPlugIn
    SyncLock m_SyncRoot
      Dim plugIn As IPlugIn = Nothing
      If m_PlugInCache.TryGetValue(key, plugIn) Then Return plugIn
      Dim typeName As String = Item(c_SectionGeneral, key)
      If Not String.IsNullOrEmpty(typeName) Then
        plugIn = PlugInFactory.Singleton.GetPlugIn(typeName)
        If plugIn Is Nothing OrElse Not plugInType.IsInstanceOfType(plugIn) Then
          plugIn = Nothing
          If Not m_InvalidPlugIns.Contains(typeName) Then m_InvalidPlugIns.Add(typeName)
        End If
      End If
      m_PlugInCache(key) = plugIn
      Return plugIn
    End SyncLock
  End Function

  Private Sub SetPlugIn(ByVal key As String, ByVal value As IPlugIn)
    SyncLock m_SyncRoot
      If value Is Nothing Then
        Item(c_SectionGeneral, key) = Nothing
      Else
        Item(c_SectionGeneral, key) = value.GetType().FullName
      End If
      ClearPlugInCache()
    End SyncLock
  End Sub

  ''' <summary>
  ''' Resolves the ordered list of plug-in type names stored under the specified key.
  ''' </summary>
  Private Function ResolvePlugInList(Of T As IPlugIn)(ByVal key As String) As IList(Of T)
    Dim result As New List(Of T)
    Dim names As String = Item(c_SectionGeneral, key)
    If String.IsNullOrEmpty(names) Then Return result
    For Each typeName As String In names.Split(c_ListSeparators, StringSplitOptions.RemoveEmptyEntries)
      typeName = typeName.Trim()
      If typeName.Length = 0 Then Continue For
      Dim plugIn As IPlugIn = PlugInFactory.Singleton.GetPlugIn(typeName)
      If TypeOf plugIn Is T Then
        result.Add(DirectCast(plugIn, T))
      ElseIf Not m_InvalidPlugIns.Contains(typeName) Then
        m_InvalidPlugIns.Add(typeName)
      End If
    Next
    Return result
  End Function

  ''' <summary>
  ''' Returns the name of a parameter key, resolved against SupportedParameters.
  ''' </summary>
  Private Function ResolveParameterName(ByVal key As IParameter) As String
    If key Is Nothing Then Throw New ArgumentNullException("key")
    If key.Name Is Nothing Then Throw New ArgumentException("The parameter has no name.", "key")
    Dim p As IParameter = SearchParameter(SupportedParameters, key.Name)
    If p IsNot Nothing Then Return p.Name
    Return key.Name
  End Function

  ''' <summary>
  ''' Returns the framework of the current process (the last one created).
  ''' </summary>
  Private Shared Function GetCurrentFramework() As RennovexFramework
    Dim framework As RennovexFramework = CurrentFramework
    If framework Is Nothing Then
      Throw New InvalidOperationException("No framework is set in the current process.")
    End If
    Return framework
  End Function


  ''' <summary>
  ''' Preinitialize the parameter collection
  ''' </summary>
  Private Sub InitializeParameters()
    ' The early exit makes initialization run once; a later call leaves existing parameter
    ' values in place.
    If Me.m_Parameter IsNot Nothing Then Exit Sub
    Me.m_Parameter = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    ' Parameter values saved with the profile are the initial values of a run.
    Dim section As Dictionary(Of String, String) = SearchSectionDictionary(c_SectionParameters)
    If section IsNot Nothing Then
      For Each item As KeyValuePair(Of String, String) In section
        Me.m_Parameter(item.Key) = item.Value
      Next
    End If
  End Sub

  ''' <summary>
  ''' Finds the specified SECTION Dictionary in the data dictionary.
  ''' </summary>
  ''' <remarks>Returns the SECTION dictionary with the specified section name or
  ''' Nothing if no dictionary exists. If no dictionary with the specified name is
  ''' found, then the function returns Nothing.</remarks>
  Private Function SearchSectionDictionary(ByVal section As String) As Dictionary(Of String, String)
    Dim d As Dictionary(Of String, String) = Nothing
    If section Is Nothing OrElse m_Data Is Nothing Then Return Nothing
    If m_Data.TryGetValue(section, d) Then Return d
    Return Nothing
  End Function

  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not Me.disposedValue Then
      If disposing Then
        ClearPlugInCache()
        m_Parameter = Nothing
        m_Data = Nothing
        m_Framework = Nothing
      End If
    End If
    Me.disposedValue = True
  End Sub

  ''' <summary>
  ''' Standard dispose pattern: release through the overridable method, then skip finalization.
  ''' </summary>
  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub


#End Region

#Region " Shared "

  ''' <summary>
  ''' Shared by every profile instance. An entry added here would be visible to all profiles, so
  ''' it must stay empty.
  ''' </summary>
  Private Shared m_EmptySection As New Dictionary(Of String, String)

#End Region

#Region " IDisposable Support "

  ''' <summary>
  ''' Tracks whether Dispose has already run for this instance.
  ''' </summary>
  Private disposedValue As Boolean

#End Region

End Class

#End Region

#Region " Profile Events Arguments "

''' <summary>
''' Represents generic profile events arguments.
''' </summary>
Public Class ProfileEventArgs
  Inherits EventArgs

#Region " Fields "

  Private m_Profile As ProfileConfiguration

#End Region

#Region " Construction "

  ''' <summary>
  ''' Creates a new event argument of the specified process information.
  ''' </summary>
  Public Sub New(ByVal profile As ProfileConfiguration)
    ' Stored as given; Nothing is accepted.
    m_Profile = profile
  End Sub

#End Region

#Region " Public Properties "

  ''' <summary>
  ''' Read-only, so handlers can read the profile but not swap it.
  ''' </summary>
  Public ReadOnly Property Profile As ProfileConfiguration
    Get
      Return m_Profile
    End Get
  End Property

#End Region

End Class

''' <summary>
''' Represents information about the current state of process and related
''' context.
''' </summary>
Public Class ProgressState

  Private m_Profile As ProfileConfiguration
  Private m_Message As String

  ''' <summary>
  ''' Creates a new progress state argument of the specified context.
  ''' </summary>
  ''' <param name="profile">Active context if any.</param>
  ''' <param name="message">Progress event message.</param>
  Public Sub New(ByVal profile As ProfileConfiguration, ByVal message As String)
    ' Both values are stored unchanged. Nothing is allowed for profile and means no context is
    ' assigned.
    m_Profile = profile
    m_Message = message
  End Sub

  ''' <summary>
  ''' The active process context.
  ''' </summary>
  ''' <remarks>Value Nothing indicates that no context is assigned.</remarks>
  Public ReadOnly Property Profile As ProfileConfiguration
    Get
      Return m_Profile
    End Get
  End Property

  ''' <summary>
  ''' Represents the status message.
  ''' </summary>
  Public ReadOnly Property Message As String
    Get
      Return m_Message
    End Get
  End Property

  Public Overrides Function ToString() As String
    If m_Profile Is Nothing Then Return m_Message
    Return String.Format(Globalization.CultureInfo.CurrentCulture, "{0}: {1}", m_Profile.Name, m_Message)
  End Function

End Class

#End Region
