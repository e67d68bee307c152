Imports System.Runtime.InteropServices

''' <summary>
''' The class a COM client creates to run the framework on a storage it implements
''' (<see cref="Core.IStorage" />). It is initialised once with that storage; the framework then
''' reaches the storage through <see cref="Core.StorageAdapter" />.
''' </summary>
<ComClass(RennovexFramework.ClassId, RennovexFramework.InterfaceId, RennovexFramework.EventsId)> _
<ComVisible(True)> _
Public NotInheritable Class RennovexFramework
    Inherits ComErrorProvider
    Implements IDisposable

#Region "COM GUIDs"
    ''' <summary>
    ''' COM clients bind to these three GUIDs; keep them unchanged.
    ''' </summary>
    Public Const ClassId As String = "e7e3b7ce-e3c6-4842-b9ce-de76fc87103a"
    Public Const InterfaceId As String = "6a5f2c4b-f32d-4503-b536-8171bb621825"
    Public Const EventsId As String = "de070b2d-f631-4f9b-b62c-4d1b24bf5fa9"
#End Region

    Private m_Framework As Framework.Core.RennovexFramework
    Private m_Storage As Core.StorageAdapter

    ''' <summary>
    ''' COM can only create this class through a public parameterless constructor; Initialize
    ''' then hands over the storage.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Initialises the framework with the client's storage.
    ''' </summary>
    ''' <param name="storage">The storage the COM client implements.</param>
    ''' <exception cref="InvalidOperationException">if the framework is already initialised</exception>
    Public Sub Initialize(ByVal storage As Core.IStorage)
        Try
            If Not Me.m_Framework Is Nothing Then
                Throw New InvalidOperationException(My.Resources.RennovexFramework_Error_AlreadyInitialized)
            End If

            Me.m_Storage = New Core.StorageAdapter(Me, storage)
            Me.m_Framework = New Framework.Core.RennovexFramework(Me.m_Storage)
        Catch ex As Exception
            Me.Fail(ex)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The storage the framework was initialised with (Nothing before Initialize).
    ''' </summary>
    Public ReadOnly Property Storage() As Core.IStorage
        Get
            If Me.m_Storage Is Nothing Then
                Return Nothing
            End If
            Return Me.m_Storage.Storage
        End Get
    End Property

    ''' <summary>
    ''' The log level of the framework. LogFacade is shared, so this applies to everything that
    ''' logs through it.
    ''' </summary>
    Public Property LogLevel() As GlobalDeclarations.SourceLevels
        Get
            Return CType(Framework.Common.LogFacade.Level, GlobalDeclarations.SourceLevels)
        End Get
        Set(ByVal value As GlobalDeclarations.SourceLevels)
            Framework.Common.LogFacade.Level = CType(value, System.Diagnostics.SourceLevels)
        End Set
    End Property

    ''' <summary>
    ''' Opens the dialog for managing the profiles of the storage.
    ''' </summary>
    ''' <param name="handle">Window handle of the owner (0 for none).</param>
    Public Sub ManageProfileConfigurations(ByVal handle As Integer)
        Me.LogInfo("ManageProfileConfigurations")

        Try
            Me.m_Framework.ManageProfileConfigurations(New Core.Win32Handle(handle))
        Catch ex As Exception
            Me.Fail(ex)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Exports the given profile.
    ''' </summary>
    ''' <param name="handle">Window handle of the owner (0 for none).</param>
    ''' <param name="profile">Name of the profile in the storage.</param>
    ''' <returns>True when the export succeeded.</returns>
    Public Function [Export](ByVal handle As Integer, ByVal profile As String) As Boolean
        Me.LogInfo("Export")

        Try
            Return Me.m_Framework.Export(New Core.Win32Handle(handle), Me.m_Framework.LoadProfileConfiguration(profile))
        Catch ex As Exception
            Me.Fail(ex)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Imports the given profile.
    ''' </summary>
    ''' <param name="handle">Window handle of the owner (0 for none).</param>
    ''' <param name="profile">Name of the profile in the storage.</param>
    ''' <returns>True when the import succeeded.</returns>
    Public Function [Import](ByVal handle As Integer, ByVal profile As String) As Boolean
        Me.LogInfo("Import")

        Try
            Return Me.m_Framework.Import(New Core.Win32Handle(handle), Me.m_Framework.LoadProfileConfiguration(profile))
        Catch ex As Exception
            Me.Fail(ex)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Describes the parameters the plug-ins of the given profile support.
    ''' </summary>
    ''' <param name="profile">Name of the profile in the storage.</param>
    Public Function GetParameters(ByVal profile As String) As Core.IParameter()
        Try
            Dim result As New List(Of Core.IParameter)
            For Each param As Framework.Core.Interfaces.IParameter In Me.m_Framework.LoadProfileConfiguration(profile).SupportedParameters
                result.Add(New Core.ParameterAdapter(param))
            Next
            Return result.ToArray()
        Catch ex As Exception
            Me.Fail(ex)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Text of the last exception a method of this object threw ("" when none).
    ''' </summary>
    Public Overrides Function GetLastExceptionInformation() As String
        If Me.LastException Is Nothing Then
            Return String.Empty
        End If
        Return Me.BuildLastExceptionInformation()
    End Function

    ''' <summary>
    ''' Records and logs an exception before the caller rethrows it.
    ''' </summary>
    Private Sub Fail(ByVal ex As Exception)
        Me.LastException = ex
        Framework.Common.LogFacade.LogError(ex)
    End Sub

    Private Sub LogInfo(ByVal message As String)
        If Framework.Common.LogFacade.IsInfoEnabled Then
            Framework.Common.LogFacade.LogInfo(GetType(RennovexFramework).Namespace, message)
        End If
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Private Sub Dispose(ByVal disposing As Boolean)
        ' The storage belongs to the COM client, so it is only released, not disposed.
        If Not Me.disposedValue AndAlso disposing Then
            Me.m_Framework = Nothing
            Me.m_Storage = Nothing
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
