Imports System.ComponentModel
Imports System.IO
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

Namespace Model

    ''' <summary>
    ''' The UI model of the profile configuration dialog: the stored profiles, the search filter and
    ''' the selected profile. Profiles are listed, saved and deleted through the framework's storage.
    ''' </summary>
    Public Class ProfileConfigurationDialogModel
        Inherits BaseModel

#Region "Fields"
        ''' <summary>
        ''' Same framework as the base class holds. Storage reads through this field, so a model
        ''' built with Nothing throws as soon as Storage is used.
        ''' </summary>
        Private m_Framework As RennovexFramework
        ''' <summary>
        ''' Holds every profile model, saved or not. m_Filtered is the sorted, filtered view of it
        ''' that ApplyFilter rebuilds and ModelSource shows.
        ''' </summary>
        Private m_Profiles As New List(Of ProfileConfigurationModel)
        Private m_Filtered As New BindingList(Of ProfileConfigurationModel)
        Private m_ModelSource As BindingSource
        Private m_Filter As String
        Private m_SelectedProfile As ProfileConfigurationModel
        ''' <summary>
        ''' Passed to each model made in NewProfileModel, and pushed to existing models when Owner
        ''' is set.
        ''' </summary>
        Private m_Owner As IWin32Window
#End Region

#Region "Constructors"
        Public Sub New(ByVal framework As RennovexFramework)
            MyBase.New(framework)
            m_Framework = framework
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' Window that owns the prompts and dialogs opened by this model.
        ''' </summary>
        Public Property Owner() As IWin32Window
            Get
                Return m_Owner
            End Get
            Set(ByVal value As IWin32Window)
                m_Owner = value
                For Each p As ProfileConfigurationModel In m_Profiles
                    p.Owner = value
                Next
            End Set
        End Property

        Protected ReadOnly Property Storage() As IStorage
            Get
                Return m_Framework.Storage
            End Get
        End Property

        ''' <summary>
        ''' The source the profile list is bound to; it lists the profiles that pass the filter.
        ''' </summary>
        Public Property ModelSource() As BindingSource
            Get
                Return m_ModelSource
            End Get
            Set(ByVal value As BindingSource)
                m_ModelSource = value
                ' The binding points at the m_Filtered instance itself. ApplyFilter only refills
                ' that list and never replaces it, so the binding stays valid.
                If value IsNot Nothing Then value.DataSource = m_Filtered
            End Set
        End Property

        ''' <summary>
        ''' Search text; a profile passes when its name or description contains it (any case).
        ''' </summary>
        Public Property Filter() As String
            Get
                Return m_Filter
            End Get
            Set(ByVal value As String)
                m_Filter = value
                ApplyFilter()
                ' The event names here ("FILTERED", "SELECTED", "FIRST") are not property names,
                ' so listeners must compare against these strings.
                OnPropertyChanged("FILTERED")
            End Set
        End Property

        ''' <summary>
        ''' Returns the live list. Changes made through it reach the bound list only after the next
        ''' ApplyFilter.
        ''' </summary>
        Public ReadOnly Property Profiles() As IList(Of ProfileConfigurationModel)
            Get
                Return m_Profiles
            End Get
        End Property

        Public Property SelectedProfile() As ProfileConfigurationModel
            Get
                Return m_SelectedProfile
            End Get
            Set(ByVal value As ProfileConfigurationModel)
                ' Compared by reference, so setting the same instance again raises nothing.
                If m_SelectedProfile Is value Then Return
                m_SelectedProfile = value
                ' Only this setter raises "SELECTED". Refresh, Delete and AddAndSelect set the
                ' field directly and raise "FIRST" instead.
                OnPropertyChanged("SELECTED")
            End Set
        End Property

        Public ReadOnly Property ContainsData() As Boolean
            Get
                Return m_SelectedProfile IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property ContainsDataDetail() As Boolean
            Get
                ' AndAlso stops at ContainsData, so m_SelectedProfile is not read when it is
                ' Nothing.
                Return ContainsData AndAlso Not String.IsNullOrEmpty(m_SelectedProfile.DataStructure)
            End Get
        End Property

        ''' <summary>
        ''' The selected profile's data structure; it writes itself to a TextWriter and converts to
        ''' String.
        ''' </summary>
        Public ReadOnly Property Datastructure() As Object
            Get
                ' A new wrapper is made on each read. With no selection it wraps Nothing, and
                ' converting it to String gives Nothing.
                Return New DataStructureText(If(m_SelectedProfile Is Nothing, Nothing, m_SelectedProfile.DataStructure))
            End Get
        End Property

        Public ReadOnly Property HasChanges() As Boolean
            Get
                ' False for an empty list; otherwise True as soon as one model reports unsaved
                ' changes.
                Return m_Profiles.Any(Function(p) p.HasChanges)
            End Get
        End Property
#End Region

#Region "Profile List"
        Protected Overridable Sub ApplyFilter()
            ' The filter is trimmed, so a blank or whitespace-only filter lets every profile
            ' through.
            Dim text As String = If(m_Filter, String.Empty).Trim()
            ' Change events are off while the list is cleared and refilled, so the bound control
            ' gets one reset from ResetBindings instead of one event per item.
            m_Filtered.RaiseListChangedEvents = False
            m_Filtered.Clear()
            ' Sorted by name ignoring case, with a missing name sorting as empty. For example,
            ' "beta", "Alpha" and Nothing give Nothing, "Alpha", "beta".
            For Each p As ProfileConfigurationModel In m_Profiles.OrderBy(Function(x) If(x.Name, String.Empty), StringComparer.CurrentCultureIgnoreCase)
                If text.Length = 0 OrElse Contains(p.Name, text) OrElse Contains(p.Description, text) Then
                    m_Filtered.Add(p)
                End If
            Next
            m_Filtered.RaiseListChangedEvents = True
            m_Filtered.ResetBindings()
        End Sub

        Private Shared Function Contains(ByVal value As String, ByVal text As String) As Boolean
            ' A missing name or description never matches. Text is never empty here because an
            ' empty filter is handled before the call.
            Return value IsNot Nothing AndAlso value.IndexOf(text, StringComparison.CurrentCultureIgnoreCase) >= 0
        End Function

        Protected Overridable Function NewProfileModel(ByVal profile As ProfileConfiguration, ByVal stored As Boolean) As ProfileConfigurationModel
            Dim model As New ProfileConfigurationModel(m_Framework, profile, stored)
            model.Owner = m_Owner
            Return model
        End Function

        Private Sub AddAndSelect(ByVal model As ProfileConfigurationModel)
            m_Profiles.Add(model)
            ' The filter is cleared so the new model cannot be hidden by the current search. The
            ' field is set directly, so no "FILTERED" event is raised.
            If Not String.IsNullOrEmpty(m_Filter) Then m_Filter = Nothing
            ApplyFilter()
            ' Selected only after ApplyFilter, so the model is already in the bound list when
            ' "FIRST" is raised.
            m_SelectedProfile = model
            OnPropertyChanged("FIRST")
        End Sub

        ''' <summary>
        ''' Reloads the stored profiles. Unsaved changes are offered for saving first.
        ''' </summary>
        Public Overridable Sub Refresh()
            ' If the user cancels the save prompt, nothing is reloaded.
            If Not ConfirmDiscard() Then Return

            ' The models are replaced by new instances, so the old selection is found again by
            ' name.
            Dim selectedName As String = If(m_SelectedProfile Is Nothing, Nothing, m_SelectedProfile.Name)
            m_Profiles.Clear()
            Dim names As String() = Storage.ListProfileConfigurations()
            If names IsNot Nothing Then
                For Each name As String In names
                    ' Entries with an empty name are skipped. If a loaded profile has no name, it
                    ' takes the name it was listed under.
                    If String.IsNullOrEmpty(name) Then Continue For
                    Dim profile As New ProfileConfiguration(m_Framework, Storage.LoadProfileConfiguration(name))
                    If String.IsNullOrEmpty(profile.Name) Then profile.Name = name
                    m_Profiles.Add(NewProfileModel(profile, True))
                Next
            End If
            ApplyFilter()
            ' Matches the exact, case-sensitive name among the profiles that pass the filter. If
            ' none matches, the first listed profile is chosen, and Nothing when the list is
            ' empty.
            m_SelectedProfile = m_Filtered.FirstOrDefault(Function(p) String.Equals(p.Name, selectedName))
            If m_SelectedProfile Is Nothing Then m_SelectedProfile = m_Filtered.FirstOrDefault()
            OnPropertyChanged("FIRST")
        End Sub

        Public Overridable Sub NewProfile()
            Dim name As String = AskProfileName(My.Resources.ProfileConfigurationDialog_Message_NewProfile_Text, _
                                                My.Resources.ProfileConfigurationDialog_Message_NewProfile_Title, _
                                                My.Resources.ProfileConfigurationDialog_Message_NewProfile_Value)
            ' A cancelled or blank answer ends without adding a profile.
            name = If(name, String.Empty).Trim()
            If String.IsNullOrEmpty(name) Then Return

            Dim profile As New ProfileConfiguration(m_Framework)
            profile.Name = name
            AddAndSelect(NewProfileModel(profile, False))
        End Sub

        Public Overridable Sub CloneProfile()
            If m_SelectedProfile Is Nothing Then Return
            Dim source As String = m_SelectedProfile.Name
            Dim name As String = AskProfileName(String.Format(My.Resources.ProfileConfigurationDialog_Message_CloneProfile_Text, source), _
                                                String.Format(My.Resources.ProfileConfigurationDialog_Message_CloneProfile_Title, source), _
                                                String.Format(My.Resources.ProfileConfigurationDialog_Message_CloneProfile_Value, source))
            name = If(name, String.Empty).Trim()
            If String.IsNullOrEmpty(name) Then Return

            ' The clone of the selected model is added under the new name. The source name is put
            ' into the prompt texts through String.Format.
            AddAndSelect(m_SelectedProfile.Clone(name))
        End Sub

        ''' <summary>
        ''' Saves the selected profile; a profile without a name is not saved.
        ''' </summary>
        Public Overridable Sub Save()
            If m_SelectedProfile Is Nothing OrElse String.IsNullOrEmpty(m_SelectedProfile.Name) Then Return
            m_SelectedProfile.SaveTo(Storage)
            ' The list is re-sorted and re-filtered so it shows the saved model's current name and
            ' description.
            ApplyFilter()
            OnPropertyChanged("FIRST")
        End Sub

        Public Overridable Sub SaveAll()
            ' Loops over a copy of the list. Models with changes but no name are not saved, so
            ' HasChanges can stay True afterwards.
            For Each p As ProfileConfigurationModel In m_Profiles.ToArray()
                If p.HasChanges AndAlso Not String.IsNullOrEmpty(p.Name) Then p.SaveTo(Storage)
            Next
        End Sub

        ''' <summary>
        ''' Deletes the selected profile from the storage and the list; the next profile is selected.
        ''' </summary>
        Public Overridable Sub Delete()
            If m_SelectedProfile Is Nothing Then Return
            ' The index is taken before removal, so after removal it points at the next profile,
            ' clamped to the last. For example, deleting C from [A, B, C] gives index min(2, 1) =
            ' 1, so B is selected. A selection not in the view gives -1, which becomes 0.
            Dim index As Integer = m_Filtered.IndexOf(m_SelectedProfile)
            ' Storage is deleted first, so if it throws, the model stays in the list.
            m_SelectedProfile.DeleteFrom(Storage)
            m_Profiles.Remove(m_SelectedProfile)
            ApplyFilter()
            If m_Filtered.Count = 0 Then
                m_SelectedProfile = Nothing
            Else
                m_SelectedProfile = m_Filtered(Math.Max(0, Math.Min(index, m_Filtered.Count - 1)))
            End If
            OnPropertyChanged("FIRST")
        End Sub

        ''' <summary>
        ''' With unsaved changes the user is asked to save them: Yes saves, No discards and Cancel
        ''' keeps the dialog as it is (returns False).
        ''' </summary>
        Public Overridable Function ConfirmDiscard() As Boolean
            ' No prompt is shown when nothing has changed.
            If Not HasChanges Then Return True
            Select Case AskSaveChanges()
                Case DialogResult.Yes
                    ' Yes saves every changed, named profile through SaveAll before continuing.
                    SaveAll()
                    Return True
                Case DialogResult.No
                    Return True
                Case Else
                    Return False
            End Select
        End Function
#End Region

#Region "Dialogs"
        ''' <summary>
        ''' Asks for a profile name; Nothing when cancelled or left empty.
        ''' </summary>
        Protected Overridable Function AskProfileName(ByVal text As String, ByVal title As String, ByVal value As String) As String
            Return DefaultUI.NameInputDialog.Ask(m_Owner, text, title, value)
        End Function

        Protected Overridable Function AskSaveChanges() As DialogResult
            Return MessageBox.Show(m_Owner, My.Resources.ProfileConfigurationDialogModel_Message_SaveChanges_Text, _
                                   My.Resources.ProfileConfigurationDialogModel_Message_SaveChanges_Title, _
                                   MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
        End Function

        Public Overridable Sub ShowAbout()
            Dim dlg As IAboutDialog = Nothing
            Try
                ' A UIRegistrationException is ignored, and a registered UI that is not an
                ' IAboutDialog gives Nothing through TryCast. In both cases the built-in
                ' AboutDialog is used.
                dlg = TryCast(UIFactory.Singleton.GetUI(GetType(IAboutDialog)), IAboutDialog)
            Catch ex As UIRegistrationException
            End Try
            If dlg Is Nothing Then dlg = New DefaultUI.AboutDialog
            Using dlg
                dlg.ShowDialog(m_Owner)
            End Using
        End Sub

        ''' <summary>
        ''' Shows the selected profile's data structure (as an archive structure) in the object viewer.
        ''' </summary>
        Public Overridable Sub ShowDataStructure()
            If m_SelectedProfile Is Nothing Then Return
            ' Shows the profile itself by default. When the profile has data structure text, an
            ' Archive loaded from that text is shown instead.
            Dim instance As Object = m_SelectedProfile.Profile
            Dim arch As Common.Archive = Nothing
            Try
                If Not String.IsNullOrEmpty(m_SelectedProfile.DataStructure) Then
                    arch = New Common.Archive
                    arch.LoadStructure(m_SelectedProfile.DataStructure)
                    instance = arch
                End If
                ' Unlike ShowAbout, there is no fallback here: any exception from the factory or
                ' the cast propagates, and the Finally block still runs.
                Using dlg As IObjectViewerDialog = DirectCast(UIFactory.Singleton.GetUI(GetType(IObjectViewerDialog)), IObjectViewerDialog)
                    dlg.ShowDialog(m_Owner, m_Framework, instance)
                End Using
            Finally
                ' The archive is disposed even if LoadStructure or the dialog throws.
                If arch IsNot Nothing Then arch.Dispose()
            End Try
        End Sub

        Public Overridable Sub ShowChooseExport()
            ' Does nothing when no profile is selected.
            If m_SelectedProfile IsNot Nothing Then m_SelectedProfile.ChooseExport()
        End Sub

        Public Overridable Sub ShowChooseImport()
            If m_SelectedProfile IsNot Nothing Then m_SelectedProfile.ChooseImport()
        End Sub

        Public Overridable Sub ShowChooseFilter()
            If m_SelectedProfile IsNot Nothing Then m_SelectedProfile.ChooseFilter()
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' A data structure text that writes itself to a TextWriter and converts to String.
    ''' </summary>
    Public Class DataStructureText
        ''' <summary>
        ''' May be Nothing, in which case ToString and the conversion both return Nothing.
        ''' </summary>
        Private m_Text As String

        Public Sub New(ByVal text As String)
            m_Text = text
        End Sub

        Public Sub WriteTo(ByVal writer As TextWriter)
            ' TextWriter.Write with a Nothing string writes nothing.
            writer.Write(m_Text)
        End Sub

        Public Overrides Function ToString() As String
            Return m_Text
        End Function

        ''' <summary>
        ''' Widening, so a DataStructureText can be assigned to a String without a cast. A Nothing
        ''' wrapper converts to Nothing.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal value As DataStructureText) As String
            If value Is Nothing Then Return Nothing
            Return value.m_Text
        End Operator
    End Class

End Namespace
