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

#End Region

#Region " Construction "

#End Region

#Region " Public Methods "

  ''' <summary>
  ''' Clears the internal default cache of all resolved plugins
  ''' </summary>
  Protected Overridable Sub ClearCache()
  End Sub

  ''' <summary>
  ''' Returns a list of all plug-ins used by the system.
  ''' </summary>
  ''' <remarks>Checks all dlls that are placed either in the same directory or subdirectories
  ''' and checks them for suitable plug-ins.
  ''' <para>Uses a caching in order to provide the same instance if later changed are made
  ''' by external modules (after a call to ClearCache).</para></remarks>
  Public Function GetPlugIns() As IList(Of IPlugIn) Implements IPlugInFactory.GetPlugIns
  End Function

  ''' <summary>
  ''' Returns the plug-ins of a specific <paramref name="plugInType">type</paramref>.
  ''' </summary>
  Public Function GetPlugIns(ByVal plugInType As Type) As IList(Of IPlugIn) Implements IPlugInFactory.GetPlugIns
  End Function

  ''' <summary>
  ''' Returns an instance for a specific <paramref name="typeName">type name</paramref>.
  ''' </summary>
  ''' <remarks>If multiple instances are resolved, only the
  ''' first one is used.</remarks>
  Public Function GetPlugIn(ByVal typeName As String) As IPlugIn Implements IPlugInFactory.GetPlugIn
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
  End Sub

  ''' <summary>
  ''' Checks the static initializers for plug-ins.
  ''' </summary>
  Protected Overridable Sub CheckStaticInitializers()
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
  End Function

  ''' <summary>
  ''' Overridable, so a derived factory can point the search at a different directory.
  ''' </summary>
  Protected Overridable ReadOnly Property PlugInProbingPath As String
    Get
    End Get
  End Property

  ''' <summary>
  ''' Returns a list of all plug-in types that are placed in the specified directory.
  ''' </summary>
  Protected Overridable Function SearchPlugIns(ByVal dir As String) As IList(Of Type)

  End Function

  ''' <summary>
  ''' Returns a list of plug-ins defined in the specified assembly.
  ''' </summary>
  ''' <param name="ass">Assembly to check.</param>
  Protected Overridable Function SearchPlugIns(ByVal ass As Assembly) As IList(Of Type)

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
  End Function

  ''' <summary>
  ''' The signature matches System.ResolveEventHandler, so this can be attached to
  ''' AppDomain.AssemblyResolve. Being Shared, the handler holds no reference to a factory
  ''' instance.
  ''' </summary>
  Private Shared Function ResolvePlugInAssembly(ByVal sender As Object, ByVal e As System.ResolveEventArgs) As Assembly

  End Function

  Private Shared Function ResolveFrameworkAssembly(ByVal name As AssemblyName) As Assembly

  End Function

#End Region

End Class
