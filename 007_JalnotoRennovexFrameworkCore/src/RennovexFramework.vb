Imports System.ComponentModel

Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core.Interfaces
Imports System.Windows.Forms


''' <summary>
''' Runs export and import of saved profile configurations through data, transformation and
''' communication stages, and exposes start and finish events for each stage.
''' </summary>
Public Class RennovexFramework
    Implements IFrameworkEvents

    Private m_Storage As IStorage

    ' Events
    Public Event ExportStarted As ProfileEventHandler Implements IFrameworkEvents.ExportStarted

    Public Event ExportFinished As ProfileEventHandler Implements IFrameworkEvents.ExportFinished

    Public Event ImportStarted As ProfileEventHandler Implements IFrameworkEvents.ImportStarted

    Public Event ImportFinished As ProfileEventHandler Implements IFrameworkEvents.ImportFinished

    Public Event CommunicationFinished As RegionEventHandler Implements IFrameworkEvents.CommunicationFinished

    Public Event CommunicationStarted As RegionEventHandler Implements IFrameworkEvents.CommunicationStarted

    Public Event PlugInFinished As PlugInEventHandler Implements IFrameworkEvents.PlugInFinished

    Public Event PlugInStarted As PlugInEventHandler Implements IFrameworkEvents.PlugInStarted

    Public Event TransformationFinished As RegionEventHandler Implements IFrameworkEvents.TransformationFinished

    Public Event TransformationStarted As RegionEventHandler Implements IFrameworkEvents.TransformationStarted

    ''' <summary>
    ''' The class lists only IFrameworkEvents, so this clause compiles only if IFrameworkEvents
    ''' inherits IProgressSource.
    ''' </summary>
    Public Event ProgressChanged As ProgressChangedEventHandler Implements IProgressSource.ProgressChanged

    ' Event Handlers
    Protected Overridable Sub OnExportStarted(ByVal e As ProfileEventArgs)
    End Sub

    Protected Overridable Sub OnExportFinished(ByVal e As ProfileEventArgs)
    End Sub

    Protected Overridable Sub OnImportStarted(ByVal e As ProfileEventArgs)
    End Sub

    Protected Overridable Sub OnImportFinished(ByVal e As ProfileEventArgs)
    End Sub

    Protected Overridable Sub OnCommunicationStarted(ByVal e As RegionEventArgs)
    End Sub

    Protected Overridable Sub OnCommunicationFinished(ByVal e As RegionEventArgs)
    End Sub

    Protected Overridable Sub OnTransformationStarted(ByVal e As RegionEventArgs)
    End Sub

    Protected Overridable Sub OnTransformationFinished(ByVal e As RegionEventArgs)
    End Sub

    Protected Overridable Sub OnPlugInStarted(ByVal e As PlugInEventArgs)
    End Sub

    Protected Overridable Sub OnPlugInFinished(ByVal e As PlugInEventArgs)
    End Sub

    Protected Overridable Sub OnProgressChanged(ByVal e As ProgressChangedEventArgs)
    End Sub

#Region " RennovexFramework Constructor "
    ''' <summary>
    ''' Storage is passed in only here. The Storage property is read-only and m_Storage is private,
    ''' so callers and subclasses cannot replace it later.
    ''' </summary>
    Public Sub New(ByVal storage As IStorage)
    End Sub
#End Region ' RennovexFramework Constructor


#Region " IFramework Interface "
    ''' <summary>
    ''' These members have no Implements clause. Callers reach them through the RennovexFramework type,
    ''' not an interface.
    ''' </summary>
    Public Overridable ReadOnly Property Storage() As IStorage

        Get
        End Get
    End Property

    Public Overridable Function LoadProfileConfiguration(ByVal name As String) As ProfileConfiguration
    End Function

    Public Overridable Sub ManageProfileConfigurations(ByVal owner As IWin32Window)
    End Sub

    Public Overridable Function Export(ByVal owner As IWin32Window, ByVal profile As ProfileConfiguration) As Boolean
    End Function

    Public Overridable Function Import(ByVal owner As IWin32Window, ByVal profile As ProfileConfiguration) As Boolean
    End Function
#End Region ' IFramework Interface

#Region " RennovexFramework Impelentation "
    Protected Overridable Sub InitializeExport(ByVal profile As ProfileConfiguration)
    End Sub

    Protected Overridable Sub InitializeImport(ByVal profile As ProfileConfiguration)
    End Sub

    ''' <summary>
    ''' The export stages chain by type: ExportData yields an Archive, TransformExport turns it into
    ''' a String, CommunicateExport gets that String with the Archive, and CleanupExport gets the
    ''' same Archive. Changing one stage's return type breaks the next stage.
    ''' </summary>
    Protected Overridable Function ExportData(ByVal profile As ProfileConfiguration) As Archive
    End Function

    Protected Overridable Sub ImportData(ByVal profile As ProfileConfiguration, _
                                         ByVal arch As Archive)
    End Sub

    Protected Overridable Function TransformExport(ByVal profile As ProfileConfiguration, _
                                                   ByVal arch As Archive) As String
    End Function

    Protected Overridable Function TransformImport(ByVal profile As ProfileConfiguration, _
                                                   ByVal input As String) As Archive
    End Function

    Protected Overridable Sub CommunicateExport(ByVal profile As ProfileConfiguration, _
                           ByVal arch As Archive, _
                           ByVal output As String)
    End Sub

    ''' <summary>
    ''' Import runs the chain the other way: CommunicateImport returns a String, TransformImport
    ''' builds an Archive from it, and ImportData and then CleanupImport receive that Archive.
    ''' </summary>
    Protected Overridable Function CommunicateImport(ByVal profile As ProfileConfiguration) As String
    End Function

    Protected Overridable Sub CleanupExport(ByVal profile As ProfileConfiguration, _
                                            ByVal arch As Archive)
    End Sub

    Protected Overridable Sub CleanupImport(ByVal profile As ProfileConfiguration, _
                                            ByVal arch As Archive)
    End Sub

#Region " Protected Methods "
    ''' <summary>
    ''' Overridable, so a subclass can decide which transformers and communicators a given profile
    ''' uses.
    ''' </summary>
    Protected Overridable Function GetTransformers(ByVal profile As ProfileConfiguration) As IList(Of ITransformer)
    End Function

    Protected Overridable Function GetCommunicators(ByVal profile As ProfileConfiguration) As IList(Of ICommunicator)
    End Function
#End Region ' Protected Methods

#Region " Helper Methods "
    ''' <summary>
    ''' Private, so subclasses cannot override these progress hooks the way they can override the
    ''' On... methods.
    ''' </summary>
    Private Sub ExportProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
    End Sub

    Private Sub ImportProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
    End Sub

    ''' <summary>
    ''' Shared, so it can neither read nor change instance state. It builds a
    ''' ProgressChangedEventArgs from the two percent bounds and a stage's event.
    ''' </summary>
    Private Shared Function IntegrateProgress(ByVal startPercent As Integer, _
                                               ByVal stopPercent As Integer, _
                                               ByVal e As ProgressChangedEventArgs) As ProgressChangedEventArgs
    End Function
#End Region ' Helper Methods
#End Region ' RennovexFramework Impelentation
End Class
