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

    ''' <summary>
    ''' Set once by the constructor, which rejects Nothing, so LoadProfileConfiguration can call it
    ''' without a null check.
    ''' </summary>
    Private m_Storage As IStorage
    ''' <summary>
    ''' False when a communicator of the running export could not deliver.
    ''' </summary>
    Private m_Delivered As Boolean
    ''' <summary>
    ''' Intermediate files of the running export or import, deleted by the cleanup.
    ''' </summary>
    Private ReadOnly m_TempFiles As New List(Of String)
    ''' <summary>
    ''' Extension of the temporary file name that TransformExport gives an archive that has no path
    ''' yet.
    ''' </summary>
    Private Const c_ArchiveExtension As String = ".smx"

    ' Events
    Public Event ExportStarted As ProfileEventHandler Implements IFrameworkEvents.ExportStarted

    Public Event ExportFinished As ProfileEventHandler Implements IFrameworkEvents.ExportFinished

    Public Event ImportStarted As ProfileEventHandler Implements IFrameworkEvents.ImportStarted

    Public Event ImportFinished As ProfileEventHandler Implements IFrameworkEvents.ImportFinished

    ''' <summary>
    ''' On export the communication events carry the transformed output; on import
    ''' CommunicationStarted carries Nothing and CommunicationFinished carries the received result.
    ''' </summary>
    Public Event CommunicationFinished As RegionEventHandler Implements IFrameworkEvents.CommunicationFinished

    Public Event CommunicationStarted As RegionEventHandler Implements IFrameworkEvents.CommunicationStarted

    ''' <summary>
    ''' The plug-in events wrap each export, import, transformer and communicator call, with the
    ''' file the plug-in starts from and the file it produces.
    ''' </summary>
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
        ' Each On... method only raises its event, so an override that skips the base call
        ' silences that event for every handler.
        RaiseEvent ExportStarted(Me, e)
    End Sub

    Protected Overridable Sub OnExportFinished(ByVal e As ProfileEventArgs)
        RaiseEvent ExportFinished(Me, e)
    End Sub

    Protected Overridable Sub OnImportStarted(ByVal e As ProfileEventArgs)
        RaiseEvent ImportStarted(Me, e)
    End Sub

    Protected Overridable Sub OnImportFinished(ByVal e As ProfileEventArgs)
        RaiseEvent ImportFinished(Me, e)
    End Sub

    Protected Overridable Sub OnCommunicationStarted(ByVal e As RegionEventArgs)
        RaiseEvent CommunicationStarted(Me, e)
    End Sub

    Protected Overridable Sub OnCommunicationFinished(ByVal e As RegionEventArgs)
        RaiseEvent CommunicationFinished(Me, e)
    End Sub

    Protected Overridable Sub OnTransformationStarted(ByVal e As RegionEventArgs)
        RaiseEvent TransformationStarted(Me, e)
    End Sub

    Protected Overridable Sub OnTransformationFinished(ByVal e As RegionEventArgs)
        RaiseEvent TransformationFinished(Me, e)
    End Sub

    Protected Overridable Sub OnPlugInStarted(ByVal e As PlugInEventArgs)
        RaiseEvent PlugInStarted(Me, e)
    End Sub

    Protected Overridable Sub OnPlugInFinished(ByVal e As PlugInEventArgs)
        RaiseEvent PlugInFinished(Me, e)
    End Sub

    ''' <summary>
    ''' Every framework percentage passes here: export spans 0 to 80 for the plug-in, 80 to 90 for
    ''' transformers and 90 to 100 for communicators; import reports 10 after communication, 20
    ''' after transformation and 20 to 100 for the plug-in.
    ''' </summary>
    Protected Overridable Sub OnProgressChanged(ByVal e As ProgressChangedEventArgs)
        RaiseEvent ProgressChanged(Me, e)
    End Sub

#Region " RennovexFramework Constructor "
    ''' <summary>
    ''' Storage is passed in only here. The Storage property is read-only and m_Storage is private,
    ''' so callers and subclasses cannot replace it later.
    ''' </summary>
    Public Sub New(ByVal storage As IStorage)
        If storage Is Nothing Then Throw New ArgumentNullException("storage")
        m_Storage = storage
        ' The framework created last is the one ProfileConfiguration.New() uses.
        CurrentFramework = Me
    End Sub
#End Region ' RennovexFramework Constructor


#Region " Public Members "
    ''' <summary>
    ''' These members have no Implements clause. Callers reach them through the RennovexFramework type,
    ''' not an interface.
    ''' </summary>
    Public Overridable ReadOnly Property Storage() As IStorage

        Get
            Return m_Storage
        End Get
    End Property

    Public Overridable Function LoadProfileConfiguration(ByVal name As String) As ProfileConfiguration
        ' An empty name also throws ArgumentNullException, not ArgumentException.
        If String.IsNullOrEmpty(name) Then Throw New ArgumentNullException("name")
        Dim data As String = m_Storage.LoadProfileConfiguration(name)
        ' The storage gives an empty string for an unknown profile.
        If String.IsNullOrEmpty(data) Then
            Throw New ArgumentException(String.Format(Globalization.CultureInfo.CurrentCulture, "Profile configuration '{0}' not found.", name), "name")
        End If
        ' The profile is built against this framework from the stored text; when that text carries
        ' no name, the name used for the lookup fills it in.
        Dim profile As New ProfileConfiguration(Me, data)
        If String.IsNullOrEmpty(profile.Name) Then profile.Name = name
        Return profile
    End Function

    Public Overridable Sub ManageProfileConfigurations(ByVal owner As IWin32Window)
        ' The UI factory supplies the registered implementation of IProfileConfigurationDialog;
        ' DirectCast throws InvalidCastException if the returned object does not implement it, and
        ' Using disposes the dialog once ShowDialog returns.
        Using dlg As IProfileConfigurationDialog = DirectCast(UIFactory.Singleton.GetUI(GetType(IProfileConfigurationDialog)), IProfileConfigurationDialog)
            dlg.ShowDialog(owner, Me)
        End Using
    End Sub

    Public Overridable Function Export(ByVal owner As IWin32Window, ByVal profile As ProfileConfiguration) As Boolean
        ' InitializeExport runs before ExportStarted and outside the Try, so a missing or invalid
        ' profile throws without any start or finish event.
        InitializeExport(profile)
        OnExportStarted(New ProfileEventArgs(profile))
        OnProgressChanged(New ProgressChangedEventArgs(0, New ProgressState(profile, "Export started")))
        ' Declared outside the Try so the Finally can dispose whatever ExportData returned; it
        ' stays Nothing if ExportData throws.
        Dim arch As Archive = Nothing
        Try
            arch = ExportData(profile)
            Dim output As String = TransformExport(profile, arch)
            ' Reset to True for each run; CommunicateExport clears it when any Send returns False,
            ' and the Return reads it afterwards.
            m_Delivered = True
            CommunicateExport(profile, arch, output)
            OnProgressChanged(New ProgressChangedEventArgs(100, New ProgressState(profile, "Export finished")))
            Return m_Delivered
        Finally
            ' The nested Try raises ExportFinished even when the cleanup throws, so Started and
            ' Finished stay paired once ExportStarted has fired.
            Try
                CleanupExport(profile, arch)
            Finally
                OnExportFinished(New ProfileEventArgs(profile))
            End Try
        End Try
    End Function

    Public Overridable Function Import(ByVal owner As IWin32Window, ByVal profile As ProfileConfiguration) As Boolean
        InitializeImport(profile)
        OnImportStarted(New ProfileEventArgs(profile))
        OnProgressChanged(New ProgressChangedEventArgs(0, New ProgressState(profile, "Import started")))
        Dim arch As Archive = Nothing
        Try
            ' Import runs the export stages in reverse: receive a file, transform it back into an
            ' archive, then hand it to the import plug-in. It returns True on completion; every
            ' failure arrives as an exception.
            Dim input As String = CommunicateImport(profile)
            arch = TransformImport(profile, input)
            ImportData(profile, arch)
            OnProgressChanged(New ProgressChangedEventArgs(100, New ProgressState(profile, "Import finished")))
            Return True
        Finally
            Try
                CleanupImport(profile, arch)
            Finally
                OnImportFinished(New ProfileEventArgs(profile))
            End Try
        End Try
    End Function
#End Region ' Public Members

#Region " RennovexFramework Implementation "
    Protected Overridable Sub InitializeExport(ByVal profile As ProfileConfiguration)
        CheckProfile(profile)
        ' Counted only after the profile check has passed.
        RennovexCounters.ExportCount.Increment()
    End Sub

    Protected Overridable Sub InitializeImport(ByVal profile As ProfileConfiguration)
        CheckProfile(profile)
        RennovexCounters.ImportCount.Increment()
    End Sub

    ''' <summary>
    ''' The export stages chain by type: ExportData yields an Archive, TransformExport turns it into
    ''' a String, CommunicateExport gets that String with the Archive, and CleanupExport gets the
    ''' same Archive. Changing one stage's return type breaks the next stage.
    ''' </summary>
    Protected Overridable Function ExportData(ByVal profile As ProfileConfiguration) As Archive
        Dim plugIn As IExport = profile.ExportPlugIn
        ' A profile without an export plug-in falls back to DefaultExport.
        If plugIn Is Nothing Then plugIn = New DefaultExport()
        Dim arch As Archive
        ' The handler is attached only for this call and removed in the Finally; a plug-in object
        ' kept by the profile would otherwise gain one more handler per run and report each
        ' progress step several times.
        AddHandler plugIn.ProgressChanged, AddressOf ExportProgressChanged
        Try
            OnPlugInStarted(New PlugInEventArgs(profile, plugIn, Nothing))
            arch = plugIn.Export(profile)
            ' PlugInFinished is raised only when Export returns normally; its file is the archive
            ' path, or Nothing when no archive came back.
            OnPlugInFinished(New PlugInEventArgs(profile, plugIn, If(arch Is Nothing, Nothing, arch.Path)))
        Finally
            RemoveHandler plugIn.ProgressChanged, AddressOf ExportProgressChanged
        End Try
        ' Checked after the handler is removed; the exception reaches Export, whose Finally still
        ' cleans up and raises ExportFinished.
        If arch Is Nothing Then
            Throw New InvalidOperationException(String.Format(Globalization.CultureInfo.CurrentCulture, "The export plug-in '{0}' created no archive.", plugIn.Name))
        End If
        Return arch
    End Function

    Protected Overridable Sub ImportData(ByVal profile As ProfileConfiguration, _
                                         ByVal arch As Archive)
        Dim plugIn As IImport = profile.ImportPlugIn
        If plugIn Is Nothing Then plugIn = New DefaultImport()
        AddHandler plugIn.ProgressChanged, AddressOf ImportProgressChanged
        Try
            ' With the base TransformImport, arch is a new Archive or the stage has already
            ' thrown, so arch is not Nothing here.
            OnPlugInStarted(New PlugInEventArgs(profile, plugIn, arch.Path))
            plugIn.Import(profile, arch)
            OnPlugInFinished(New PlugInEventArgs(profile, plugIn, arch.Path))
        Finally
            RemoveHandler plugIn.ProgressChanged, AddressOf ImportProgressChanged
        End Try
    End Sub

    Protected Overridable Function TransformExport(ByVal profile As ProfileConfiguration, _
                                                   ByVal arch As Archive) As String
        ' The archive is saved first; its file is what the transformers get.
        If String.IsNullOrEmpty(arch.Path) Then
            ' An archive with no path is saved in the temp folder under the 32 hex digits of a
            ' GUID in N format plus .smx, and listed in m_TempFiles so cleanup deletes it; an
            ' archive with a path is saved in place and kept.
            arch.SaveToFile(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & c_ArchiveExtension))
            m_TempFiles.Add(arch.Path)
        Else
            arch.Save()
        End If
        ' The chain starts from the archive path: each transformer receives the archive and the
        ' previous result, so with no transformers the output handed to the communicators is the
        ' archive path itself.
        Dim result As String = arch.Path
        OnTransformationStarted(New RegionEventArgs(profile, result))
        Dim transformers As IList(Of ITransformer) = GetTransformers(profile)
        For i As Integer = 0 To transformers.Count - 1
            Dim t As ITransformer = transformers(i)
            OnPlugInStarted(New PlugInEventArgs(profile, t, result))
            result = t.Transform(profile, arch, result)
            OnPlugInFinished(New PlugInEventArgs(profile, t, result))
            ' Transformers share 80 to 90 percent: with three, StagePercent yields 83, 86 and 90.
            OnProgressChanged(New ProgressChangedEventArgs(StagePercent(80, 90, i + 1, transformers.Count), New ProgressState(profile, t.Name)))
        Next
        OnTransformationFinished(New RegionEventArgs(profile, result))
        ' Reported even with no transformers, so progress reaches 90 before communication.
        OnProgressChanged(New ProgressChangedEventArgs(90, New ProgressState(profile, "Transformation finished")))
        Return result
    End Function

    Protected Overridable Function TransformImport(ByVal profile As ProfileConfiguration, _
                                                   ByVal input As String) As Archive
        OnTransformationStarted(New RegionEventArgs(profile, input))
        Dim result As String = input
        Dim transformers As IList(Of ITransformer) = GetTransformers(profile)
        For Each t As ITransformer In transformers
            OnPlugInStarted(New PlugInEventArgs(profile, t, result))
            ' On import the transformers get no archive, only the previous result, starting from
            ' the received file.
            result = t.Transform(profile, Nothing, result)
            OnPlugInFinished(New PlugInEventArgs(profile, t, result))
            ' Every result that differs from the received input is listed for deletion, including
            ' the final file imported below; the received file itself is kept.
            If Not String.IsNullOrEmpty(result) AndAlso Not String.Equals(result, input, StringComparison.Ordinal) Then m_TempFiles.Add(result)
        Next
        ' The last result must name an existing file; an empty result or a missing file ends the
        ' import here.
        If String.IsNullOrEmpty(result) OrElse Not IO.File.Exists(result) Then
            Throw New IO.FileNotFoundException("The archive file to import does not exist.", result)
        End If
        Dim arch As New Archive()
        arch.ResetFromFile(result)
        OnTransformationFinished(New RegionEventArgs(profile, result))
        OnProgressChanged(New ProgressChangedEventArgs(20, New ProgressState(profile, "Transformation finished")))
        Return arch
    End Function

    Protected Overridable Sub CommunicateExport(ByVal profile As ProfileConfiguration, _
                           ByVal arch As Archive, _
                           ByVal output As String)
        ' Unlike the transformers, the communicators are not chained: each gets the same output
        ' and archive.
        OnCommunicationStarted(New RegionEventArgs(profile, output))
        Dim communicators As IList(Of ICommunicator) = GetCommunicators(profile)
        For i As Integer = 0 To communicators.Count - 1
            Dim c As ICommunicator = communicators(i)
            OnPlugInStarted(New PlugInEventArgs(profile, c, output))
            ' A communicator that could not deliver makes Export return False.
            If Not c.Send(profile, arch, output) Then m_Delivered = False
            OnPlugInFinished(New PlugInEventArgs(profile, c, output))
            ' Communicators share 90 to 100 percent: with two, StagePercent yields 95 and 100.
            OnProgressChanged(New ProgressChangedEventArgs(StagePercent(90, 100, i + 1, communicators.Count), New ProgressState(profile, c.Name)))
        Next
        OnCommunicationFinished(New RegionEventArgs(profile, output))
    End Sub

    ''' <summary>
    ''' Import runs the chain the other way: CommunicateImport returns a String, TransformImport
    ''' builds an Archive from it, and ImportData and then CleanupImport receive that Archive.
    ''' </summary>
    Protected Overridable Function CommunicateImport(ByVal profile As ProfileConfiguration) As String
        OnCommunicationStarted(New RegionEventArgs(profile, Nothing))
        Dim result As String = Nothing
        Dim communicators As IList(Of ICommunicator) = GetCommunicators(profile)
        For Each c As ICommunicator In communicators
            OnPlugInStarted(New PlugInEventArgs(profile, c, Nothing))
            ' A communicator that returns Nothing or an empty string passes the turn to the next
            ' one in list order.
            result = c.Receive(profile)
            OnPlugInFinished(New PlugInEventArgs(profile, c, result))
            ' The first communicator that receives a file wins.
            If Not String.IsNullOrEmpty(result) Then Exit For
        Next
        OnCommunicationFinished(New RegionEventArgs(profile, result))
        ' CommunicationFinished has already been raised with Nothing before this throws.
        If String.IsNullOrEmpty(result) Then
            Throw New InvalidOperationException(String.Format(Globalization.CultureInfo.CurrentCulture, "No communicator of profile '{0}' received a file.", profile.Name))
        End If
        OnProgressChanged(New ProgressChangedEventArgs(10, New ProgressState(profile, "Communication finished")))
        Return result
    End Function

    Protected Overridable Sub CleanupExport(ByVal profile As ProfileConfiguration, _
                                            ByVal arch As Archive)
        ' arch is Nothing when the run failed before an archive existed; the temp files are
        ' deleted in either case.
        If arch IsNot Nothing Then arch.Dispose()
        DeleteTempFiles()
    End Sub

    Protected Overridable Sub CleanupImport(ByVal profile As ProfileConfiguration, _
                                            ByVal arch As Archive)
        If arch IsNot Nothing Then arch.Dispose()
        DeleteTempFiles()
    End Sub

#Region " Protected Methods "
    ''' <summary>
    ''' Overridable, so a subclass can decide which transformers and communicators a given profile
    ''' uses.
    ''' </summary>
    Protected Overridable Function GetTransformers(ByVal profile As ProfileConfiguration) As IList(Of ITransformer)
        ' The stage methods count or enumerate the returned list without a null check, so an
        ' override must return a list, empty when none apply.
        Return profile.Transformers
    End Function

    Protected Overridable Function GetCommunicators(ByVal profile As ProfileConfiguration) As IList(Of ICommunicator)
        Return profile.Communicators
    End Function
#End Region ' Protected Methods

#Region " Helper Methods "
    ''' <summary>
    ''' Private, so subclasses cannot override these progress hooks the way they can override the
    ''' On... methods.
    ''' </summary>
    Private Sub ExportProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        ' A plug-in's 0 to 100 maps to 0 to 80: 50 percent becomes 40.
        OnProgressChanged(IntegrateProgress(0, 80, e))
    End Sub

    Private Sub ImportProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        ' A plug-in's 0 to 100 maps to 20 to 100: 50 percent becomes 60.
        OnProgressChanged(IntegrateProgress(20, 100, e))
    End Sub

    ''' <summary>
    ''' Shared, so it can neither read nor change instance state. It builds a
    ''' ProgressChangedEventArgs from the two percent bounds and a stage's event.
    ''' </summary>
    Private Shared Function IntegrateProgress(ByVal startPercent As Integer, _
                                               ByVal stopPercent As Integer, _
                                               ByVal e As ProgressChangedEventArgs) As ProgressChangedEventArgs
        ' Out-of-range input is clamped first: 150 counts as 100 and -5 as 0.
        Dim percent As Integer = Math.Max(0, Math.Min(100, e.ProgressPercentage))
        ' Integer division truncates: with bounds 0 and 80, 33 percent gives 80 * 33 \ 100 = 26.
        Return New ProgressChangedEventArgs(startPercent + (stopPercent - startPercent) * percent \ 100, e.UserState)
    End Function

    ''' <summary>
    ''' Percentage after step of count steps in the range from startPercent to stopPercent.
    ''' </summary>
    Private Shared Function StagePercent(ByVal startPercent As Integer, ByVal stopPercent As Integer, _
                                         ByVal [step] As Integer, ByVal count As Integer) As Integer
        ' No steps means the stage is complete, which also avoids dividing by zero.
        If count <= 0 Then Return stopPercent
        ' In Visual Basic * binds tighter than \, so the product is divided: bounds 80 and 90,
        ' step 1 of 3 gives 80 + 10 \ 3 = 83.
        Return startPercent + (stopPercent - startPercent) * [step] \ count
    End Function

    Private Sub CheckProfile(ByVal profile As ProfileConfiguration)
        If profile Is Nothing Then Throw New ArgumentNullException("profile")
        ' Profiles naming plug-ins that could not be loaded are refused before any event, with the
        ' names joined by "; " in the message.
        Dim invalid As ICollection(Of String) = profile.InvalidPlugIns
        If invalid.Count > 0 Then
            Throw New InvalidOperationException(String.Format(Globalization.CultureInfo.CurrentCulture, _
                "Profile '{0}' refers to plug-ins that cannot be loaded: {1}", profile.Name, String.Join("; ", invalid.ToArray())))
        End If
    End Sub

    ''' <summary>
    ''' Deletes the intermediate files of the last run (saved archive, transformed files).
    ''' </summary>
    Private Sub DeleteTempFiles()
        For Each file As String In m_TempFiles
            Try
                ' Only I/O and access errors are swallowed, so one locked file does not stop the
                ' rest; the list is cleared anyway, and a file that failed is not retried.
                If IO.File.Exists(file) Then IO.File.Delete(file)
            Catch ex As IO.IOException
            Catch ex As UnauthorizedAccessException
            End Try
        Next
        m_TempFiles.Clear()
    End Sub
#End Region ' Helper Methods
#End Region ' RennovexFramework Implementation
End Class
