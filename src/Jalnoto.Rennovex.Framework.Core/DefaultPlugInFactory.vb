Imports System.IO
Imports System.Reflection
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

''' <summary>
''' The default implementation of IPlugInFactory.
''' </summary>
''' <remarks>Loads all plugins that are placed in the same directory and
''' its subdirectories as the main application. Overwrite the SearchPlugIns
''' method to reconfigure the engine's behaviour.</remarks>
Public Class DefaultPlugInFactory
  Implements IPlugInFactory

#Region " Fields "

  Private m_PlugInList As IList(Of Type)
  ''' <summary>
  ''' Keys are unique, so at most one cached instance exists per plug-in type.
  ''' </summary>
  Private m_PlugInCache As IDictionary(Of Type, IPlugIn)
  ''' <summary>
  ''' Shared, so one probing path is used by every factory instance in the application domain.
  ''' </summary>
  Private Shared m_DefaultProbingPath As String
  Private ReadOnly m_SyncRoot As New Object()

#End Region

#Region " Construction "

  ''' <summary>
  ''' Plug-in assemblies bind to the framework assemblies that are already loaded.
  ''' </summary>
  Shared Sub New()
    AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf ResolvePlugInAssembly
  End Sub

  Public Sub New()
    m_PlugInCache = New Dictionary(Of Type, IPlugIn)
  End Sub

#End Region

#Region " Public Methods "

  ''' <summary>
  ''' Clears the internal default cache of all resolved plugins
  ''' </summary>
  Protected Overridable Sub ClearCache()
    SyncLock m_SyncRoot
      m_PlugInCache.Clear()
    End SyncLock
  End Sub

  ''' <summary>
  ''' Returns a list of all plug-ins used by the system.
  ''' </summary>
  ''' <remarks>Checks all dlls that are placed either in the same directory or subdirectories
  ''' and checks them for suitable plug-ins.
  ''' <para>Uses a caching in order to provide the same instance if later changed are made
  ''' by external modules (after a call to ClearCache).</para></remarks>
  Public Function GetPlugIns() As IList(Of IPlugIn) Implements IPlugInFactory.GetPlugIns
    CheckPlugInList()
    Dim result As New List(Of IPlugIn)
    For Each t As Type In m_PlugInList
      Dim plugIn As IPlugIn = GetCachedInstance(t)
      If plugIn IsNot Nothing Then result.Add(plugIn)
    Next
    Return result
  End Function

  ''' <summary>
  ''' Returns the plug-ins of a specific <paramref name="plugInType">type</paramref>.
  ''' </summary>
  Public Function GetPlugIns(ByVal plugInType As Type) As IList(Of IPlugIn) Implements IPlugInFactory.GetPlugIns
    If plugInType Is Nothing Then Throw New ArgumentNullException("plugInType")
    Return GetPlugIns().Where(Function(p) plugInType.IsInstanceOfType(p)).ToList()
  End Function

  ''' <summary>
  ''' Returns an instance for a specific <paramref name="typeName">type name</paramref>.
  ''' </summary>
  ''' <remarks>If multiple instances are resolved, only the
  ''' first one is used.</remarks>
  Public Function GetPlugIn(ByVal typeName As String) As IPlugIn Implements IPlugInFactory.GetPlugIn
    If String.IsNullOrEmpty(typeName) Then Return Nothing
    CheckPlugInList()
    ' The full name is compared first, then the assembly-qualified name (without version) and
    ' the simple name.
    Dim simpleName As String = typeName.Split(","c)(0).Trim()
    Dim found As Type = m_PlugInList.FirstOrDefault(Function(t) String.Equals(t.FullName, typeName, StringComparison.Ordinal))
    If found Is Nothing Then found = m_PlugInList.FirstOrDefault(Function(t) String.Equals(t.AssemblyQualifiedName, typeName, StringComparison.Ordinal))
    If found Is Nothing Then found = m_PlugInList.FirstOrDefault(Function(t) String.Equals(t.FullName, simpleName, StringComparison.Ordinal))
    If found Is Nothing Then found = m_PlugInList.FirstOrDefault(Function(t) String.Equals(t.Name, simpleName, StringComparison.Ordinal))
    If found Is Nothing Then Return Nothing
    Return GetCachedInstance(found)
  End Function

#End Region

#Region " Protected Methods "

  ''' <summary>
  ''' Checks the initializer items of the current process context and caches the
  ''' result for faster access.
  ''' </summary>
  ''' <remarks>This method should not be overriden by derived classes. If you
  ''' want to override the plug-in detection and placement logic, consider overriding
  ''' SearchPlugins.</remarks>
  Protected Overridable Sub CheckPlugInList()
    SyncLock m_SyncRoot
      If m_PlugInList IsNot Nothing Then Exit Sub
      m_PlugInList = New List(Of Type)(SearchPlugIns())
      CheckStaticInitializers()
    End SyncLock
  End Sub

  ''' <summary>
  ''' Checks the static initializers for plug-ins.
  ''' </summary>
  Protected Overridable Sub CheckStaticInitializers()
    ' The framework's own plug-ins and those of already loaded assemblies are always available,
    ' even if their files are not in the probed directory tree (e. g. when hosted by COM).
    Dim types As New List(Of Type) From {GetType(DefaultExport), GetType(DefaultImport), GetType(DefaultDataFilter)}
    For Each ass As Assembly In AppDomain.CurrentDomain.GetAssemblies()
      If ass.IsDynamic OrElse IsSystemAssembly(ass.GetName()) Then Continue For
      If Not ass.GetReferencedAssemblies().Any(Function(n) String.Equals(n.Name, GetType(IPlugIn).Assembly.GetName().Name, StringComparison.OrdinalIgnoreCase)) _
         AndAlso ass IsNot GetType(IPlugIn).Assembly Then Continue For
      types.AddRange(SearchPlugIns(ass))
    Next
    For Each t As Type In types
      If Not m_PlugInList.Contains(t) Then m_PlugInList.Add(t)
    Next
  End Sub

  ''' <summary>
  ''' Returns a list of the plug-ins that are loaded automatically by
  ''' the engine.
  ''' </summary>
  ''' <remarks>This module retrieves every type in the application's directory tree
  ''' (including all subdirectories) except types contained in the System and Microsoft
  ''' namespace and types of Microsoft or System assemblies. Overwride this method to
  ''' modify the detection of application plug-ins.</remarks>
  Protected Overridable Function SearchPlugIns() As IList(Of Type)
    Return SearchPlugIns(PlugInProbingPath)
  End Function

  ''' <summary>
  ''' Overridable, so a derived factory can point the search at a different directory.
  ''' </summary>
  Protected Overridable ReadOnly Property PlugInProbingPath As String
    Get
      If m_DefaultProbingPath Is Nothing Then
        ' The framework's own directory holds the plug-ins (also when a COM host runs elsewhere).
        Dim location As String = GetType(DefaultPlugInFactory).Assembly.Location
        m_DefaultProbingPath = If(String.IsNullOrEmpty(location), AppDomain.CurrentDomain.BaseDirectory, Path.GetDirectoryName(location))
      End If
      Return m_DefaultProbingPath
    End Get
  End Property

  ''' <summary>
  ''' Returns a list of all plug-in types that are placed in the specified directory.
  ''' </summary>
  Protected Overridable Function SearchPlugIns(ByVal dir As String) As IList(Of Type)
    Dim result As New List(Of Type)
    If String.IsNullOrEmpty(dir) OrElse Not Directory.Exists(dir) Then Return result
    For Each file As String In Directory.GetFiles(dir, "*.dll", SearchOption.AllDirectories)
      Try
        Dim name As AssemblyName = AssemblyName.GetAssemblyName(file)
        If IsSystemAssembly(name) OrElse Not AcceptAssembly(name) Then Continue For
        Dim ass As Assembly = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(Function(a) String.Equals(a.FullName, name.FullName, StringComparison.OrdinalIgnoreCase))
        If ass Is Nothing Then ass = Assembly.LoadFrom(file)
        For Each t As Type In SearchPlugIns(ass)
          If Not result.Contains(t) Then result.Add(t)
        Next
      Catch ex As BadImageFormatException
        ' Native DLLs are no plug-in assemblies.
      Catch ex As FileLoadException
      Catch ex As FileNotFoundException
      End Try
    Next
    Return result
  End Function

  ''' <summary>
  ''' Returns a list of plug-ins defined in the specified assembly.
  ''' </summary>
  ''' <param name="ass">Assembly to check.</param>
  Protected Overridable Function SearchPlugIns(ByVal ass As Assembly) As IList(Of Type)
    Dim types As Type()
    Try
      types = ass.GetTypes()
    Catch ex As ReflectionTypeLoadException
      types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
    End Try
    Return types.Where(Function(t) t.IsPublic AndAlso t.IsClass AndAlso Not t.IsAbstract AndAlso Not t.ContainsGenericParameters _
                                   AndAlso GetType(IPlugIn).IsAssignableFrom(t) _
                                   AndAlso t.GetConstructor(Type.EmptyTypes) IsNot Nothing _
                                   AndAlso Not IsSystemName(t.Namespace)).ToList()
  End Function

  ''' <summary>
  ''' Checks whether the specified assembly should be checked or not.
  ''' </summary>
  ''' <remarks>If true, the assembly is probed. Otherwise the assembly is ignored.</remarks>
  Protected Overridable Function AcceptAssembly(ByVal assName As AssemblyName) As Boolean
    ' Every assembly is probed. Override and return False to exclude an assembly from the
    ' plug-in search.
    Return True
  End Function

  ''' <summary>
  ''' Creates a new instance of the specified plug-in.
  ''' </summary>
  Protected Overridable Function GetInstance(ByVal plugInType As Type) As IPlugIn
    RennovexCounters.PlugInCount.Increment()
    Return DirectCast(Activator.CreateInstance(plugInType), IPlugIn)
  End Function

  ''' <summary>
  ''' Returns the cached instance of the plug-in type, creating it on first use.
  ''' </summary>
  Private Function GetCachedInstance(ByVal plugInType As Type) As IPlugIn
    SyncLock m_SyncRoot
      Dim plugIn As IPlugIn = Nothing
      If Not m_PlugInCache.TryGetValue(plugInType, plugIn) Then
        Try
          plugIn = GetInstance(plugInType)
        Catch ex As TargetInvocationException
          ' A plug-in whose constructor fails is left out.
          Trace.TraceWarning("Plug-in {0} cannot be created: {1}", plugInType.FullName, ex.InnerException)
          Return Nothing
        End Try
        m_PlugInCache.Add(plugInType, plugIn)
      End If
      Return plugIn
    End SyncLock
  End Function

  Private Shared Function IsSystemAssembly(ByVal name As AssemblyName) As Boolean
    Return IsSystemName(name.Name) OrElse name.Name.StartsWith("mscorlib", StringComparison.OrdinalIgnoreCase) _
      OrElse name.Name.StartsWith("Mono", StringComparison.OrdinalIgnoreCase) _
      OrElse name.Name.StartsWith("xunit", StringComparison.OrdinalIgnoreCase)
  End Function

  Private Shared Function IsSystemName(ByVal name As String) As Boolean
    If name Is Nothing Then Return False
    Return name = "System" OrElse name.StartsWith("System.", StringComparison.Ordinal) _
      OrElse name = "Microsoft" OrElse name.StartsWith("Microsoft.", StringComparison.Ordinal)
  End Function

  ''' <summary>
  ''' The signature matches System.ResolveEventHandler, so this can be attached to
  ''' AppDomain.AssemblyResolve. Being Shared, the handler holds no reference to a factory
  ''' instance.
  ''' </summary>
  Private Shared Function ResolvePlugInAssembly(ByVal sender As Object, ByVal e As System.ResolveEventArgs) As Assembly
    Return ResolveFrameworkAssembly(New AssemblyName(e.Name))
  End Function

  Private Shared Function ResolveFrameworkAssembly(ByVal name As AssemblyName) As Assembly
    ' A loaded assembly of the same simple name is used, so plug-ins share the framework's
    ' types (otherwise "TypeOf x Is IPlugIn" fails).
    Dim loaded As Assembly = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(Function(a) String.Equals(a.GetName().Name, name.Name, StringComparison.OrdinalIgnoreCase))
    If loaded IsNot Nothing Then Return loaded
    Dim dir As String = If(m_DefaultProbingPath, AppDomain.CurrentDomain.BaseDirectory)
    For Each ext As String In New String() {".dll", ".exe"}
      Dim file As String = Path.Combine(dir, name.Name & ext)
      If System.IO.File.Exists(file) Then Return Assembly.LoadFrom(file)
    Next
    Return Nothing
  End Function

#End Region

End Class
