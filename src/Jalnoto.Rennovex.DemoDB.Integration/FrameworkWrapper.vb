Imports System
Imports System.Globalization

Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms

Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core
Imports Jalnoto.Rennovex.Framework.Core.Interfaces
Imports Jalnoto.Rennovex.Framework.Core.UI
Imports Jalnoto.Rennovex.Framework.Core.UI.ErrorUI

''' <summary>
''' A framework wrapper implementing the <see cref="_FrameworkWrapper"></see> interface, enabling access to the framework 
''' from languages like COM
''' </summary>
<ComClass(FrameworkWrapper.ClassId, FrameworkWrapper.InterfaceId, FrameworkWrapper.EventsId)> _
<ComVisible(True)> _
Public Class FrameworkWrapper
    Implements IDisposable

    ''' <summary>
    ''' COM clients bind to these three GUIDs. Changing any of them means registered clients can
    ''' no longer create the class or receive its events.
    ''' </summary>
    Public Const ClassId As String = "a79e6746-26ad-4456-9e14-74a6ef3b2a3b"
    Public Const InterfaceId As String = "913dae31-c7b5-4c98-86cd-7cff4d638ad8"
    Public Const EventsId As String = "e7736c61-057e-4b9a-9c14-bd62db7d4a45"

    ' A List of objects registered as eventsinks.
    Private m_EventSinks As New ArrayList

    ''' <summary>
    ''' The Handles clauses below attach to whatever instance this field holds. Setting it to
    ''' Nothing detaches them.
    ''' </summary>
    Dim WithEvents m_Framework As RennovexFramework
    Private m_Database As String

    ''' <summary>
    ''' COM can only create this class through a public parameterless constructor.
    ''' </summary>
    Sub New()
        If LogFacade.IsInfoEnabled Then
            LogFacade.LogInfo(GetType(FrameworkWrapper).Namespace, "New FrameworkWrapper")
        End If
    End Sub

    ''' <summary>
    ''' Runs once per AppDomain, before the first instance is created. The handlers it adds are
    ''' process-wide and are never removed, so they apply to the whole host application, not
    ''' only to this wrapper.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1810:InitializeReferenceTypeStaticFieldsInline")> _
    Shared Sub New()
        ErrorDialog.RegisterExportHandler(New FileExport)

        ' The handler ends the process after logging and showing the error.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf OnUnhandledException
        ' Unlike the handler above, this one lets the application keep running after the error
        ' is shown.
        AddHandler Application.ThreadException, AddressOf OnThreadException
        AddHandler My.Computer.Network.NetworkAvailabilityChanged, AddressOf OnNetworkAvailabilityChanged
    End Sub

    ''' <summary>
    ''' Sets or gets the database connection string.
    ''' </summary>
    ''' <value>Connection string to the database</value>
    ''' <returns>Connection string of the database</returns>
    ''' <exception cref="InvalidOperationException">if framework is initialized</exception>
    Public Property Database() As String
        Get
            Return Me.m_Database
        End Get
        Set(ByVal value As String)
            ' The storage is built from this value the first time Framework is read. After
            ' that a new value would have no effect, so it is refused.
            If Not Me.m_Framework Is Nothing Then
                Throw New InvalidOperationException()
            End If

            If LogFacade.IsInfoEnabled Then
                LogFacade.LogInfo(GetType(FrameworkWrapper).Namespace, String.Format(CultureInfo.InvariantCulture, My.Resources.FrameworkWrapper_Log_SetDatabase, value))
            End If
            Me.m_Database = value
        End Set
    End Property

    ''' <summary>
    ''' Lazily creates the framework on first use. Database must be set before any call that
    ''' reaches this property.
    ''' </summary>
    Private ReadOnly Property Framework() As RennovexFramework
        Get
            If Me.m_Framework Is Nothing Then
                Me.m_Framework = New RennovexFramework(New StorageHandler(Me.Database))
            End If

            Return Me.m_Framework
        End Get
    End Property

    Public Property LogLevel() As LogLevels
        Get
            ' Both directions are plain numeric casts. Each LogLevels member must keep the
            ' same value as its SourceLevels counterpart.
            Return CType(LogFacade.Level, LogLevels)
        End Get
        Set(ByVal value As LogLevels)
            ' LogFacade is shared, so this changes the level for every wrapper instance and
            ' everything else that logs through it.
            LogFacade.Level = CType(value, SourceLevels)
        End Set
    End Property

    ''' <summary>
    ''' Opens a configuration dialog for managing profiles
    ''' </summary>
    ''' <exception cref="ApplicationException">Sub-procedure raised by the called process has failed</exception>
    ''' <exception cref="InvalidOperationException">Thread has failed</exception>
    Public Sub ManageProfileConfigurations(ByVal handle As Integer)
        If LogFacade.IsInfoEnabled Then
            LogFacade.LogInfo(GetType(FrameworkWrapper).Namespace, "ManageProfileConfigurations")
        End If

        Try
            ' COM passes the owner window as a 32-bit integer. It is wrapped here so dialogs
            ' open on the caller's window.
            Me.Framework.ManageProfileConfigurations(New Win32Handle(handle))
        Catch ex As Exception
            ' Throw without an argument keeps the original stack trace. The caller sees the
            ' same exception that was logged.
            LogFacade.LogError(ex)

            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Performs a Product export of a given profile.
    ''' </summary>
    ''' <exception cref="RennovexException">Any of the specialized exceptions derived from <see cref="RennovexException" /></exception>
    ''' <remarks>A export in progress cannot be cancelled.</remarks>
    Public Sub [Export](ByVal handle As Integer, ByVal profile As String)
        If LogFacade.IsInfoEnabled Then
            LogFacade.LogInfo(GetType(FrameworkWrapper).Namespace, "Export")
        End If

        ' Nothing means the profile runs with its stored parameters unchanged.
        ExportEx(handle, profile, Nothing)
    End Sub

    ''' <summary>
    ''' Performs a Product export of a given profile.
    ''' </summary>
    ''' <exception cref="RennovexException">Any of the specialized exceptions derived from <see cref="RennovexException" /></exception>
    ''' <remarks>A export in progress cannot be cancelled.</remarks>
    Public Sub ExportEx(ByVal handle As Integer, ByVal profile As String, ByVal params() As String)
        If LogFacade.IsInfoEnabled Then
            LogFacade.LogInfo(GetType(FrameworkWrapper).Namespace, "ExportEx")
        End If

        Try
            ' The profile is loaded and the parameters are applied before the cache is
            ' cleared. A malformed parameter throws before the cache is touched or the export
            ' starts.
            Dim configuration As ProfileConfiguration = InitializeProfile(profile, params)
            ' Cleared on every run, so each export starts with an empty id mapping cache.
            RennovexIdMapping.ClearCache()
            Me.Framework.Export(New Win32Handle(handle), configuration)
        Catch ex As Exception
            LogFacade.LogError(ex)

            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Performs a Product import of a given profile.
    ''' </summary>
    ''' <exception cref="RennovexException">Any of the specialized exceptions derived from <see cref="RennovexException" /></exception>
    ''' <remarks>A import in progress cannot be cancelled.</remarks>
    Public Sub [Import](ByVal handle As Integer, ByVal profile As String)
        If LogFacade.IsInfoEnabled Then
            LogFacade.LogInfo(GetType(FrameworkWrapper).Namespace, "Import")
        End If

        ImportEx(handle, profile, Nothing)
    End Sub

    ''' <summary>
    ''' Performs a Product import of a given profile.
    ''' </summary>
    ''' <exception cref="RennovexException">Any of the specialized exceptions derived from <see cref="RennovexException" /></exception>
    ''' <remarks>A import in progress cannot be cancelled.</remarks>
    Public Sub ImportEx(ByVal handle As Integer, ByVal profile As String, ByVal params() As String)
        If LogFacade.IsInfoEnabled Then
            LogFacade.LogInfo(GetType(FrameworkWrapper).Namespace, "ImportEx")
        End If

        Try
            ' Same order as in ExportEx: parameters are validated first, then the cache is
            ' cleared, then the run starts.
            Dim configuration As ProfileConfiguration = InitializeProfile(profile, params)
            RennovexIdMapping.ClearCache()
            Me.Framework.Import(New Win32Handle(handle), configuration)
        Catch ex As Exception
            LogFacade.LogError(ex)

            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Register an event sink object to receive any framework events.
    ''' </summary>
    ''' <param name="eventSink">An object implementing the raise-events interface</param>
    ''' <remarks>The object must implement a public method with the signature Sub EventRaised(EventName as string, EventParameter as string).</remarks>
    Public Sub RegisterEventSink(ByVal eventSink As Object)
        ' Nothing and duplicates are ignored. A sink registered twice still receives each
        ' event once.
        If Not eventSink Is Nothing AndAlso Not m_EventSinks.Contains(eventSink) Then
            m_EventSinks.Add(eventSink)
        End If
    End Sub

    ''' <summary>
    ''' Unregisters an eventsink object
    ''' </summary>
    ''' <param name="eventSink">The object to unregister</param>
    ''' <remarks>See <see cref="RegisterEventSink"></see></remarks>
    Public Sub UnregisterEventSink(ByVal eventSink As Object)
        If Not eventSink Is Nothing AndAlso m_EventSinks.Contains(eventSink) Then
            m_EventSinks.Remove(eventSink)
        End If
    End Sub

    ''' <summary>
    ''' Each entry has the form name=value and is applied on top of the loaded profile, in array
    ''' order.
    ''' </summary>
    Private Function InitializeProfile(ByVal profile As String, ByVal params() As String) As ProfileConfiguration
        Dim configuration As ProfileConfiguration = Me.Framework.LoadProfileConfiguration(profile)

        If Not params Is Nothing Then
            Dim parts As String()

            For Each param As String In params
                ' Nothing and empty entries are skipped instead of being rejected.
                If Not String.IsNullOrEmpty(param) Then
                    ' Only the first "=" splits. For example, "path=a=b" gives the name "path"
                    ' and the value "a=b", and "path=" gives an empty value.
                    parts = param.Split(New String() {"="}, 2, StringSplitOptions.None)
                    ' An entry without "=" aborts the whole run. The offending entry is used
                    ' as the parameter name of the exception.
                    If parts.Length <> 2 Then
                        Throw New ArgumentOutOfRangeException(param)
                    End If
                    ' An entry with an empty name, such as "=x", is ignored silently.
                    If Not String.IsNullOrEmpty(parts(0)) Then
                        configuration.Parameter(parts(0)) = parts(1)
                    End If
                End If
            Next
        End If

        Return configuration
    End Function

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' A second call does nothing. Only the storage is disposed here; the framework itself
        ' is just released.
        If Not (Me.disposedValue) Then
            If disposing Then
                If Not Me.m_Framework Is Nothing Then
                    DirectCast(Me.m_Framework.Storage, IDisposable).Dispose()
                    ' Releasing the field also detaches the framework event handlers.
                    Me.m_Framework = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Disposes any resources...
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean)
        Dispose(True)
        ' Cleanup has been done, so the finalizer is not needed for this object.
        GC.SuppressFinalize(Me)
    End Sub

    ' Framework Events
    Public Event ExportFinished As ProfileNameEventHandler
    Public Event ExportStarted As ProfileNameEventHandler
    Public Event ImportFinished As ProfileNameEventHandler
    Public Event ImportStarted As ProfileNameEventHandler
    Public Event ProgressChanged As PercentEventHandler
    Public Event CommunicationStarted As FileNameEventHandler
    Public Event CommunicationFinished As FileNameEventHandler
    Public Event TransformationStarted As FileNameEventHandler
    Public Event TransformationFinished As FileNameEventHandler
    Public Event PlugInStarted As PlugInNameEventHandler
    Public Event PlugInFinished As PlugInNameEventHandler

    ''' <summary>
    ''' Fire an event on any registered event sinks.
    ''' </summary>
    ''' <param name="eventName">The name of the event.</param>
    ''' <param name="eventParam">OPTIONAL: A parameter for the event.</param>
    ''' <remarks>Event sinks are registered using <see cref="RegisterEventSink" />.</remarks>
    Private Sub CallEventSinks(ByVal eventName As String, ByVal eventParam As Object)
        ' A sink must not register or unregister from inside EventRaised. Changing the list
        ' while it is enumerated makes this loop throw.
        For Each eventSink As Object In m_EventSinks
            If Not eventSink Is Nothing Then
                Try
                    ' Late-bound call, so a sink only needs a public EventRaised(String,
                    ' String) method. The parameter is converted to a string, so a progress
                    ' value of 42 arrives as "42".
                    CallByName(eventSink, "EventRaised", CallType.Method, eventName, CType(eventParam, String))
                Catch ex As MemberAccessException
                    LogFacade.LogWarn(GetType(FrameworkWrapper).Namespace, String.Format(CultureInfo.InvariantCulture, My.Resources.FrameworkWrapper_Log_InvalidEventSink, eventSink))
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Handles the <see cref="RennovexFramework.ExportFinished" />-event of the framework by
    ''' calls <see cref="OnExportFinished" />
    ''' </summary>
    ''' <param name="sender">Original sender</param>
    ''' <param name="e">Event details</param>
    Private Sub _ExportFinished(ByVal sender As Object, ByVal e As ProfileEventArgs) Handles m_Framework.ExportFinished
        ' Handles an event raised by the framework while the run is in progress.
        Me.OnExportFinished(e.Profile.Name)
    End Sub

    ''' <summary>
    ''' Fires the <see cref="ExportFinished" />-event
    ''' </summary>
    Private Sub OnExportFinished(ByVal profileName As String)
        If LogFacade.IsDebugEnabled Then
            LogFacade.LogDebug(GetType(FrameworkWrapper).Namespace, "OnExportFinished")
        End If

        ' .NET listeners are raised before the COM sinks. If a .NET handler throws, the sinks
        ' are not called for that event.
        RaiseEvent ExportFinished(profileName)

        Me.CallEventSinks("ExportFinished", profileName)
    End Sub

    ''' <summary>
    ''' Handles the <see cref="RennovexFramework.ExportStarted" />-event of the framework by
    ''' calls <see cref="OnExportStarted" />
    ''' </summary>
    ''' <param name="sender">Original sender</param>
    ''' <param name="e">Event details</param>
    Private Sub _ExportStarted(ByVal sender As Object, ByVal e As ProfileEventArgs) Handles m_Framework.ExportStarted
        Me.OnExportStarted(e.Profile.Name)
    End Sub

    ''' <summary>
    ''' Fires the <see cref="ExportStarted" />-event
    ''' </summary>
    Private Sub OnExportStarted(ByVal profileName As String)
        If LogFacade.IsDebugEnabled Then
            LogFacade.LogDebug(GetType(FrameworkWrapper).Namespace, "OnExportStarted")
        End If

        RaiseEvent ExportStarted(profileName)

        Me.CallEventSinks("ExportStarted", profileName)
    End Sub


    ''' <summary>
    ''' Handles the <see cref="RennovexFramework.ImportFinished" />-event of the framework by
    ''' calls <see cref="OnImportFinished" />
    ''' </summary>
    ''' <param name="sender">Original sender</param>
    ''' <param name="e">Event details</param>
    Private Sub _ImportFinished(ByVal sender As Object, ByVal e As ProfileEventArgs) Handles m_Framework.ImportFinished
        Me.OnImportFinished(e.Profile.Name)
    End Sub

    ''' <summary>
    ''' Fires the <see cref="ImportFinished" />-event
    ''' </summary>
    Private Sub OnImportFinished(ByVal profileName As String)
        If LogFacade.IsDebugEnabled Then
            LogFacade.LogDebug(GetType(FrameworkWrapper).Namespace, "OnImportFinished")
        End If

        RaiseEvent ImportFinished(profileName)

        Me.CallEventSinks("ImportFinished", profileName)
    End Sub


    ''' <summary>
    ''' Handles the <see cref="RennovexFramework.ImportStarted" />-event of the framework by
    ''' calls <see cref="OnImportStarted" />
    ''' </summary>
    ''' <param name="sender">Original sender</param>
    ''' <param name="e">Event details</param>
    Private Sub _ImportStarted(ByVal sender As Object, ByVal e As ProfileEventArgs) Handles m_Framework.ImportStarted
        Me.OnImportStarted(e.Profile.Name)
    End Sub

    ''' <summary>
    ''' Fires the <see cref="ImportStarted" />-event
    ''' </summary>
    Private Sub OnImportStarted(ByVal profileName As String)
        If LogFacade.IsDebugEnabled Then
            LogFacade.LogDebug(GetType(FrameworkWrapper).Namespace, "OnImportStarted")
        End If

        RaiseEvent ImportStarted(profileName)

        Me.CallEventSinks("ImportStarted", profileName)
    End Sub


    ''' <summary>
    ''' Handles the <see cref="RennovexFramework.ProgressChanged" />-event of the framework by
    ''' calls <see cref="OnProgressChanged" />
    ''' </summary>
    ''' <param name="sender">Original sender</param>
    ''' <param name="e">Event details</param>
    Private Sub _ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles m_Framework.ProgressChanged
        Me.OnProgressChanged(e.ProgressPercentage)
    End Sub

    ''' <summary>
    ''' Fires the <see cref="ProgressChanged" />-event
    ''' </summary>
    Private Sub OnProgressChanged(ByVal percent As Integer)
        If LogFacade.IsDebugEnabled Then
            LogFacade.LogDebug(GetType(FrameworkWrapper).Namespace, "OnProgressChanged")
        End If

        RaiseEvent ProgressChanged(percent)

        ' The integer is passed through, and CallEventSinks turns it into text.
        Me.CallEventSinks("ProgressChanged", percent)
    End Sub


    ''' <summary>
    ''' Handles the <see cref="RennovexFramework.CommunicationStarted" />-event of the framework by
    ''' calls <see cref="OnCommunicationStarted" />
    ''' </summary>
    ''' <param name="sender">Original sender</param>
    ''' <param name="e">Event details</param>
    Private Sub _CommunicationStarted(ByVal sender As Object, ByVal e As RegionEventArgs) Handles m_Framework.CommunicationStarted
        Me.OnCommunicationStarted(e.Profile.Name, e.File)
    End Sub

    ''' <summary>
    ''' Fires the <see cref="CommunicationStarted" />-event
    ''' </summary>
    Private Sub OnCommunicationStarted(ByVal profileName As String, ByVal file As String)
        If LogFacade.IsDebugEnabled Then
            LogFacade.LogDebug(GetType(FrameworkWrapper).Namespace, "OnCommunicationStarted")
        End If

        RaiseEvent CommunicationStarted(profileName, file)

        ' Values are joined with ";". For example, profile "Daily" and file "in.xml" give
        ' "Daily;in.xml". A ";" inside either value cannot be told apart from the separator.
        Me.CallEventSinks("CommunicationStarted", String.Format(CultureInfo.InvariantCulture, "{0};{1}", profileName, file))
    End Sub

    ''' <summary>
    ''' Handles the <see cref="RennovexFramework.CommunicationFinished" />-event of the framework by
    ''' calls <see cref="OnCommunicationFinished" />
    ''' </summary>
    ''' <param name="sender">Original sender</param>
    ''' <param name="e">Event details</param>
    Private Sub _CommunicationFinished(ByVal sender As Object, ByVal e As RegionEventArgs) Handles m_Framework.CommunicationFinished
        Me.OnCommunicationFinished(e.Profile.Name, e.File)
    End Sub

    ''' <summary>
    ''' Fires the <see cref="CommunicationFinished" />-event
    ''' </summary>
    Private Sub OnCommunicationFinished(ByVal profileName As String, ByVal file As String)
        If LogFacade.IsDebugEnabled Then
            LogFacade.LogDebug(GetType(FrameworkWrapper).Namespace, "OnCommunicationFinished")
        End If

        RaiseEvent CommunicationFinished(profileName, file)

        Me.CallEventSinks("CommunicationFinished", String.Format(CultureInfo.InvariantCulture, "{0};{1}", profileName, file))
    End Sub

    ''' <summary>
    ''' Handles the <see cref="RennovexFramework.TransformationStarted" />-event of the framework by
    ''' calls <see cref="OnTransformationStarted" />
    ''' </summary>
    ''' <param name="sender">Original sender</param>
    ''' <param name="e">Event details</param>
    Private Sub _TransformationStarted(ByVal sender As Object, ByVal e As RegionEventArgs) Handles m_Framework.TransformationStarted
        Me.OnTransformationStarted(e.Profile.Name, e.File)
    End Sub

    ''' <summary>
    ''' Fires the <see cref="TransformationStarted" />-event
    ''' </summary>
    Private Sub OnTransformationStarted(ByVal profileName As String, ByVal file As String)
        If LogFacade.IsDebugEnabled Then
            LogFacade.LogDebug(GetType(FrameworkWrapper).Namespace, "OnTransformationStarted")
        End If

        RaiseEvent TransformationStarted(profileName, file)

        Me.CallEventSinks("TransformationStarted", String.Format(CultureInfo.InvariantCulture, "{0};{1}", profileName, file))
    End Sub


    ''' <summary>
    ''' Handles the <see cref="RennovexFramework.TransformationFinished" />-event of the framework by
    ''' calls <see cref="OnTransformationFinished" />
    ''' </summary>
    ''' <param name="sender">Original sender</param>
    ''' <param name="e">Event details</param>
    Private Sub _TransformationFinished(ByVal sender As Object, ByVal e As RegionEventArgs) Handles m_Framework.TransformationFinished
        Me.OnTransformationFinished(e.Profile.Name, e.File)
    End Sub

    ''' <summary>
    ''' Fires the <see cref="TransformationFinished" />-event
    ''' </summary>
    Private Sub OnTransformationFinished(ByVal profileName As String, ByVal file As String)
        If LogFacade.IsDebugEnabled Then
            LogFacade.LogDebug(GetType(FrameworkWrapper).Namespace, "OnTransformationFinished")
        End If

        RaiseEvent TransformationFinished(profileName, file)

        Me.CallEventSinks("TransformationFinished", String.Format(CultureInfo.InvariantCulture, "{0};{1}", profileName, file))
    End Sub


    ''' <summary>
    ''' Handles the <see cref="RennovexFramework.PlugInStarted" />-event of the framework by
    ''' calls <see cref="OnPlugInStarted" />
    ''' </summary>
    ''' <param name="sender">Original sender</param>
    ''' <param name="e">Event details</param>
    Private Sub _PlugInStarted(ByVal sender As Object, ByVal e As PlugInEventArgs) Handles m_Framework.PlugInStarted
        Me.OnPlugInStarted(e.Profile.Name, e.PlugIn.Name, e.File)
    End Sub

    ''' <summary>
    ''' Fires the <see cref="PlugInStarted" />-event
    ''' </summary>
    Private Sub OnPlugInStarted(ByVal profileName As String, ByVal plugInName As String, ByVal file As String)
        If LogFacade.IsDebugEnabled Then
            LogFacade.LogDebug(GetType(FrameworkWrapper).Namespace, "OnPlugInStarted")
        End If

        ' The .NET event takes the plug-in name first. The sink string below puts the profile
        ' first.
        RaiseEvent PlugInStarted(plugInName, profileName, file)

        ' Example: profile "Daily", plug-in "Zip" and file "in.xml" give "Daily;Zip;in.xml".
        Me.CallEventSinks("PlugInStarted", String.Format(CultureInfo.InvariantCulture, "{0};{1};{2}", profileName, plugInName, file))
    End Sub


    ''' <summary>
    ''' Handles the <see cref="RennovexFramework.PlugInFinished" />-event of the framework by
    ''' calls <see cref="OnPlugInFinished" />
    ''' </summary>
    ''' <param name="sender">Original sender</param>
    ''' <param name="e">Event details</param>
    Private Sub _PlugInFinished(ByVal sender As Object, ByVal e As PlugInEventArgs) Handles m_Framework.PlugInFinished
        Me.OnPlugInFinished(e.Profile.Name, e.PlugIn.Name, e.File)
    End Sub

    ''' <summary>
    ''' Fires the <see cref="PlugInFinished" />-event
    ''' </summary>
    Private Sub OnPlugInFinished(ByVal profileName As String, ByVal plugInName As String, ByVal file As String)
        If LogFacade.IsDebugEnabled Then
            LogFacade.LogDebug(GetType(FrameworkWrapper).Namespace, "OnPlugInFinished")
        End If

        RaiseEvent PlugInFinished(plugInName, profileName, file)

        Me.CallEventSinks("PlugInFinished", String.Format(CultureInfo.InvariantCulture, "{0};{1};{2}", profileName, plugInName, file))
    End Sub

    ''' <summary>
    ''' Handles unhandled exceptions in the current AppDomain.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The exception raised.</param>
    ''' <remarks>Function doesn't return, it exits the current (default) AppDomain.</remarks>
    Private Shared Sub OnUnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Dim ex As Exception = Nothing
        Dim message As String = String.Empty

        ' ExceptionObject is not always an Exception. In that case ex stays Nothing and only
        ' the object's text, with a leading space, is logged and shown.
        If GetType(Exception).IsInstanceOfType(e.ExceptionObject) Then
            ex = CType(e.ExceptionObject, Exception)
        Else
            message = " " + e.ExceptionObject.ToString()
        End If

        If Not ex Is Nothing Then
            message = ex.Message
        End If

        LogFacade.LogCritical(GetType(FrameworkWrapper).Namespace, message)

        ' Logged before the dialog, so the error is recorded even if showing the dialog fails.
        UIFactory.Singleton.ErrorDialog.ShowError(message, ex)

        ' Ends the process with exit code -1 once the dialog call returns. The runtime's own
        ' unhandled-exception termination is not reached.
        Environment.Exit(-1)
    End Sub

    ''' <summary>
    ''' Handles exceptions raised in threads.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The exception raised.</param>
    Private Shared Sub OnThreadException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        ' Logged as critical, but the thread and the application continue after the dialog.
        LogFacade.LogCritical(GetType(FrameworkWrapper).Namespace, e.Exception, e.Exception.Message)

        UIFactory.Singleton.ErrorDialog.ShowError(e.Exception.Message, e.Exception)
    End Sub

    Private Shared Sub OnNetworkAvailabilityChanged(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.Devices.NetworkAvailableEventArgs)
        ' A network change is only logged. A running import or export is not interrupted here.
        LogFacade.LogWarn(String.Format(CultureInfo.InvariantCulture, My.Resources.FrameworkWrapper_Log_NetworkChange, e.IsNetworkAvailable))
    End Sub
End Class
