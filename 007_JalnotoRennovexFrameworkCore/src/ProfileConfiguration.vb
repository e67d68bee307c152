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
  Public Const c_KeyTemlateRennovexId As String = "templateId"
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

#End Region

#Region " Construction "

  ''' <summary>
  ''' Creates a new instance and detects the framework automatically.
  ''' </summary>
  ''' <remarks>This constructor will fail if no framework is set in the
  ''' current process.</remarks>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' Creates a new instance of the configuration object.
  ''' </summary>
  ''' <param name="framework">Framework to use.</param>
  Public Sub New(ByVal framework As RennovexFramework)
  End Sub

  Public Sub New(ByVal framework As RennovexFramework, ByVal data As String)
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
    End Get
    Set(ByVal value As String)
    End Set
  End Property

  Public Overridable Property Description As String
    Get
    End Get
    Set(ByVal value As String)
    End Set
  End Property

  ''' <summary>
  ''' Returns a list of keys that are available in the specified section.
  ''' </summary>
  ''' <remarks>Returns an empty collection if no mapping is found.</remarks>
  Public Overridable Default ReadOnly Property ItemKeys(ByVal section As String) As IList(Of String)
    Get
    End Get
  End Property

  ''' <summary>
  ''' Gets or sets new mapping values for the specified item.
  ''' </summary>
  ''' <remarks>Setting a new item, for which the caller has no modificaiton rights throws an exception.
  ''' Setting a item value to an empty string or Nothing removes the mapping.</remarks>
  Public Overridable Property Item(ByVal section As String, ByVal key As String) As String
    Get
    End Get
    Set(ByVal value As String)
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
    End Get
  End Property

  ''' <summary>
  ''' Gets a list of parameter keys of the current profile containing all parameters that are not assigned to a plugin interface type.
  ''' </summary>
  Public Overridable ReadOnly Property ParameterKeys As IList(Of String)
    Get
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
    End Get
    Set(ByVal value As Object)
    End Set
  End Property

  ''' <summary>
  ''' Overload keyed by the parameter descriptor rather than its name. The remarks on the string
  ''' overload describe how keys are resolved.
  ''' </summary>
  Public Overridable Property Parameter(ByVal key As IParameter) As Object
    Get
    End Get
    Set(ByVal value As Object)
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
    End Get
    Set(ByVal value As String)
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
    End Get
    Set(ByVal value As IExport)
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
    End Get
    Set(ByVal value As IImport)
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the data filter plug-in.
  ''' </summary>
  ''' <remarks>The plug-in is validated with the interface defined in the container profile.</remarks>
  Public Overridable Property FilterPlugIn As IDataFilter
    Get
    End Get
    Set(ByVal value As IDataFilter)
    End Set
  End Property

  Public Overridable ReadOnly Property Transformers As IList(Of ITransformer)
    Get
    End Get
  End Property

  Public Overridable ReadOnly Property Communicators As IList(Of ICommunicator)
    Get
    End Get
  End Property

  Public Overridable ReadOnly Property InvalidPlugIns As ICollection(Of String)
    Get
    End Get
  End Property

#End Region

#Region " Public Methods "

#End Region

#Region " Protected Methods "

  ''' <summary>
  ''' Fills the data dictionary containing all framework configuration data
  ''' indexed by section name.
  ''' </summary>
  ''' <remarks>If section and keys are provided, it reads the configuration data
  ''' into the instance data</remarks>
  Private Shared Function BuildDataCache(ByVal value As String) As Dictionary(Of String, Dictionary(Of String, String))

  End Function

  Private Shared Function SaveDataCache(ByVal data As Dictionary(Of String, Dictionary(Of String, String))) As String

  End Function

  ''' <summary>
  ''' Builds the information cache for valid parameters.
  ''' </summary>
  Private Function BuildParameterCache() As ReadOnlyCollection(Of IParameter)

  End Function

  ''' <summary>
  ''' Searches the specified parameter using name-based comparison.
  ''' </summary>
  ''' <remarks>Used to "repair" processor instances.</remarks>
  Private Shared Function SearchParameter(ByVal list As IList(Of IParameter), ByVal name As String) As IParameter

  End Function

  Private Sub ClearPlugInCache()

  End Sub


  ''' <summary>
  ''' Preinitialize the parameter collection
  ''' </summary>
  Private Sub InitializeParameters()
    ' The early exit makes initialization run once; a later call leaves existing parameter
    ' values in place.
    If Me.m_Parameter IsNot Nothing Then Exit Sub
  End Sub

  ''' <summary>
  ''' Finds the specified SECTION Dictionary in the data dictionary.
  ''' </summary>
  ''' <remarks>Returns the SECTION dictionary with the specified section name or
  ''' Nothing if no dictionary exists. If no dictionary with the specified name is
  ''' found, then the function returns Nothing.</remarks>
  Private Function SearchSectionDictionary(ByVal section As String) As Dictionary(Of String, String)

  End Function

  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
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

  End Function

End Class

#End Region
