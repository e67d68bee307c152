Option Infer On
Option Strict On

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

Namespace Model

    ''''' <summary>
    ''''' A UI Model for the profile configuration
    ''''' </summary>
    <System.ComponentModel.DefaultProperty("Item")> _
    Public Class ProfileConfigurationModel
        Inherits BaseModel

        ''' <summary>
        ''' The framework is passed unchanged to BaseModel.
        ''' </summary>
        Public Sub New(ByVal framework As RennovexFramework)
            MyBase.New(framework)
            ' The framework is also kept here because Clone needs it to build both a new
            ' ProfileConfiguration and a new model around it.
            m_Framework = framework
        End Sub

        ''' <summary>
        ''' Wraps one profile. stored tells whether the profile already exists in the storage under
        ''' its current name, so Delete is offered and Save replaces it.
        ''' </summary>
        Public Sub New(ByVal framework As RennovexFramework, ByVal profile As ProfileConfiguration, ByVal stored As Boolean)
            ' Runs the framework constructor first, so m_Framework is set before the profile
            ' fields are filled in.
            Me.New(framework)
            m_Profile = profile
            ' When stored is False, m_StoredName stays Nothing. IsStored and Delete are then
            ' False, and HasChanges (so Save) is True until SaveTo runs.
            If stored Then
                m_StoredName = profile.Name
                ' A snapshot of the serialized data. HasChanges compares the live
                ' ConfigurationData with this text, so an edit that is undone back to identical
                ' text turns Save off again.
                m_SavedData = profile.ConfigurationData
            End If
            ' The stacks are built after m_Profile is assigned, because their PlugIns property
            ' reads the profile through this model and Store calls back OnStackChanged on it.
            m_TransformerStack = New PlugInStackModel(Me, ProfileConfiguration.c_KeyTransformers)
            m_CommunicatorStack = New PlugInStackModel(Me, ProfileConfiguration.c_KeyCommunicators)
        End Sub

        ''' <summary>
        ''' For adapters that forward to another model.
        ''' </summary>
        Protected Sub New()
            ' With this constructor m_Profile, m_Framework and both stack models stay Nothing.
            ' HasChanges guards against that and returns False, but members that read m_Profile
            ' directly expect a profile.
            MyBase.New()
        End Sub

#Region "Fields"
        Private m_Framework As RennovexFramework
        ''' <summary>
        ''' The wrapped profile. Property setters on this model write into it and then raise change
        ''' notifications.
        ''' </summary>
        Private m_Profile As ProfileConfiguration
        ''' <summary>
        ''' Nothing means the profile is not in storage. Otherwise this is the name it is stored
        ''' under, which differs from Name after a rename until SaveTo runs.
        ''' </summary>
        Private m_StoredName As String
        ''' <summary>
        ''' ConfigurationData as it was when last stored. HasChanges compares against it.
        ''' </summary>
        Private m_SavedData As String
        ''' <summary>
        ''' Chosen by the UI. It drives SelectedParameter, ParameterDescription, ParameterIsDefault
        ''' and ParameterValue.
        ''' </summary>
        Private m_SelectedParameterName As String
        Private m_TransformerStack As PlugInStackModel
        Private m_CommunicatorStack As PlugInStackModel
        Private m_Owner As IWin32Window
        ''' <summary>
        ''' Created once per model and never replaced, so bindings to PlugInService.PlugInManager
        ''' keep the same object.
        ''' </summary>
        Private m_PlugInService As New PlugInServiceInfo
#End Region

#Region "Changed Events"
        ' Mono's simple bindings only follow <Property>Changed events, not INotifyPropertyChanged.
        Public Event NameChanged As EventHandler
        Public Event DescriptionChanged As EventHandler
        Public Event InputChanged As EventHandler
        Public Event FilterChanged As EventHandler
        Public Event ParameterChanged As EventHandler
        ''' <summary>
        ''' SaveChanged has no case of its own: OnModelChanged raises it after every change,
        ''' whatever the name.
        ''' </summary>
        Public Event SaveChanged As EventHandler
        Public Event DeleteChanged As EventHandler

        ''' <summary>
        ''' Raises PropertyChanged and the matching Changed event, then refreshes Save.
        ''' </summary>
        Protected Overridable Sub OnModelChanged(ByVal name As String)
            ' Only the names listed here have a Changed event. Any other name, such as
            ' "ParameterValue" or a stack key, raises only PropertyChanged and the Save refresh.
            Select Case name
                Case "Name" : RaiseEvent NameChanged(Me, EventArgs.Empty)
                Case "Description" : RaiseEvent DescriptionChanged(Me, EventArgs.Empty)
                Case "Input" : RaiseEvent InputChanged(Me, EventArgs.Empty)
                Case "Filter" : RaiseEvent FilterChanged(Me, EventArgs.Empty)
                Case "Parameter" : RaiseEvent ParameterChanged(Me, EventArgs.Empty)
                Case "Delete" : RaiseEvent DeleteChanged(Me, EventArgs.Empty)
            End Select
            ' The name is announced first, then Save both ways. Any change can alter HasChanges,
            ' so Save is re-read after every edit.
            OnPropertyChanged(name)
            RaiseEvent SaveChanged(Me, EventArgs.Empty)
            OnPropertyChanged("Save")
        End Sub
#End Region

#Region "Profile Properties"
        ''' <summary>
        ''' Changes made directly on the returned profile go through no setter of this model, so
        ''' they raise none of its events.
        ''' </summary>
        Public ReadOnly Property Profile() As ProfileConfiguration
            Get
                Return m_Profile
            End Get
        End Property

        ''' <summary>
        ''' Window that owns the choosers and designers opened from this model.
        ''' </summary>
        Public Property Owner() As IWin32Window
            Get
                Return m_Owner
            End Get
            Set(ByVal value As IWin32Window)
                ' Setting Owner raises no event. Choosers, designers and Clone read it when they
                ' run.
                m_Owner = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return m_Profile.Name
            End Get
            Set(ByVal value As String)
                ' Nothing and empty text count as equal, so setting "" on an unnamed profile
                ' raises nothing. The comparison is ordinal, so renaming "a" to "A" counts as a
                ' change.
                If String.Equals(If(m_Profile.Name, String.Empty), If(value, String.Empty)) Then Return
                m_Profile.Name = value
                ' Notified after the assignment, so handlers read the new name.
                OnModelChanged("Name")
            End Set
        End Property

        Public Property Description() As String
            Get
                Return m_Profile.Description
            End Get
            Set(ByVal value As String)
                ' Same rule as Name: Nothing equals empty, and the comparison is ordinal and
                ' case-sensitive.
                If String.Equals(If(m_Profile.Description, String.Empty), If(value, String.Empty)) Then Return
                m_Profile.Description = value
                OnModelChanged("Description")
            End Set
        End Property

        Public Overrides Function ToString() As String
            ' Lists and combo boxes show the profile name. An unnamed profile gives Nothing.
            Return Me.Name
        End Function

        ''' <summary>
        ''' Names of the import and export plug-ins, bound as "Input.Import" and "Input.Export".
        ''' </summary>
        Public ReadOnly Property Input() As ProfileInput
            Get
                ' A new ProfileInput is made on each read. It reads the profile live, so after
                ' InputChanged a binding sees the current plug-in names.
                Return New ProfileInput(Me)
            End Get
        End Property

        Public ReadOnly Property Filter() As String
            Get
                ' With no filter plug-in set, the resource default text is shown instead of an
                ' empty value.
                Return PlugInName(m_Profile.FilterPlugIn, My.Resources.ProfileConfigurationModel_DefaultFilterPlugIn)
            End Get
        End Property

        Public ReadOnly Property DataStructure() As String
            Get
                ' The raw value of the data structure key in the General section, read with no
                ' conversion.
                Return m_Profile.Item(ProfileConfiguration.c_SectionGeneral, ProfileConfiguration.c_KeyDataStructure)
            End Get
        End Property

        ''' <summary>
        ''' Names of the declared parameters.
        ''' </summary>
        Public ReadOnly Property Parameter() As IList(Of String)
            Get
                ' A new list on each read, so callers can change it without touching the profile.
                Dim list As New List(Of String)
                Dim params As IList(Of IParameter) = m_Profile.SupportedParameters
                If params IsNot Nothing Then
                    ' Duplicate names are dropped and the first occurrence keeps its place. For
                    ' example, parameters A, B, A give A, B. When SupportedParameters is Nothing,
                    ' the list is empty.
                    For Each p As IParameter In params
                        If Not list.Contains(p.Name) Then list.Add(p.Name)
                    Next
                End If
                Return list
            End Get
        End Property

        Public Property SelectedParameterName() As String
            Get
                Return m_SelectedParameterName
            End Get
            Set(ByVal value As String)
                m_SelectedParameterName = value
                ' Only this property is announced, not through OnModelChanged. Selecting a
                ' parameter is not an edit, so Save is not refreshed.
                OnPropertyChanged("SelectedParameterName")
            End Set
        End Property

        Private ReadOnly Property SelectedParameter() As IParameter
            Get
                ' Gives Nothing when no name is selected or no parameters are declared.
                If String.IsNullOrEmpty(m_SelectedParameterName) OrElse m_Profile.SupportedParameters Is Nothing Then Return Nothing
                For Each p As IParameter In m_Profile.SupportedParameters
                    ' Exact ordinal match, and the first match wins. This agrees with the
                    ' Parameter list, which keeps the first of any duplicate names.
                    If String.Equals(p.Name, m_SelectedParameterName) Then Return p
                Next
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property ParameterDescription() As String
            Get
                Dim p As IParameter = SelectedParameter
                ' Nothing when nothing is selected or the selected name is no longer declared.
                If p Is Nothing Then Return Nothing
                Return p.Description
            End Get
        End Property

        ''' <summary>
        ''' True while the selected parameter shows its declared default value.
        ''' </summary>
        Public ReadOnly Property ParameterIsDefault() As Boolean
            Get
                Dim p As IParameter = SelectedParameter
                If p Is Nothing Then Return False
                ' The stored value is turned into text before it is compared with DefaultValue. A
                ' stored Nothing becomes empty text, because Convert.ToString returns String.Empty
                ' for Nothing.
                Return String.Equals(Convert.ToString(m_Profile.Parameter(p.Name)), p.DefaultValue)
            End Get
        End Property

        Public Property ParameterValue() As String
            Get
                If String.IsNullOrEmpty(m_SelectedParameterName) Then Return Nothing
                ' Reads by name even when the name is not among SupportedParameters. When no value
                ' is stored, the result is empty text rather than Nothing.
                Return Convert.ToString(m_Profile.Parameter(m_SelectedParameterName))
            End Get
            Set(ByVal value As String)
                If String.IsNullOrEmpty(m_SelectedParameterName) Then Return
                ' Compares with the current text, treating Nothing as empty, so re-entering the
                ' same value or clearing an empty one raises nothing.
                If String.Equals(If(ParameterValue, String.Empty), If(value, String.Empty)) Then Return
                ' Add keeps the value with the profile's saved parameters.
                m_Profile.Add(m_SelectedParameterName, value)
                ' "ParameterValue" has no Changed event in OnModelChanged, so only PropertyChanged
                ' and the Save refresh follow.
                OnModelChanged("ParameterValue")
            End Set
        End Property
#End Region

#Region "Status"
        Public ReadOnly Property Refresh() As Boolean
            Get
                ' Always True, so a control bound to it stays enabled.
                Return True
            End Get
        End Property

        ''' <summary>
        ''' True for a profile that is not stored yet or whose data differs from the stored data.
        ''' </summary>
        Public ReadOnly Property Save() As Boolean
            Get
                ' Recomputed on every read. SaveChanged tells bindings when to read it again.
                Return HasChanges
            End Get
        End Property

        Public ReadOnly Property Delete() As Boolean
            Get
                ' Deleting is offered only for a profile that is in storage.
                Return IsStored
            End Get
        End Property

        Public ReadOnly Property IsStored() As Boolean
            Get
                ' Depends only on m_StoredName. The constructor with stored True and SaveTo set
                ' it, and DeleteFrom clears it.
                Return m_StoredName IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property HasChanges() As Boolean
            Get
                If m_Profile Is Nothing Then Return False
                ' A new profile gives True. A stored profile gives True only when its data text
                ' differs from the saved snapshot in any character, including whitespace.
                Return Not IsStored OrElse Not String.Equals(m_SavedData, m_Profile.ConfigurationData)
            End Get
        End Property

        ''' <summary>
        ''' Stores the profile under its name; a renamed profile is removed under its old name.
        ''' </summary>
        Public Overridable Sub SaveTo(ByVal storage As IStorage)
            ' Read once, so the same text is both written and kept as m_SavedData.
            Dim data As String = m_Profile.ConfigurationData
            ' The new name is saved before the old one is deleted. If this call throws, the old
            ' entry and the model's state are left as they were.
            storage.SaveProfileConfiguration(Me.Name, data)
            ' Example: stored as "A" and renamed to "B", this saves "B" and then deletes "A". With
            ' the same name, or a profile never stored, nothing is deleted.
            If m_StoredName IsNot Nothing AndAlso Not String.Equals(m_StoredName, Me.Name) Then
                storage.DeleteProfileConfiguration(m_StoredName)
            End If
            m_StoredName = Me.Name
            m_SavedData = data
            ' "Delete" raises DeleteChanged and the Save refresh. Save now reads False, since the
            ' snapshot matches.
            OnModelChanged("Delete")
        End Sub

        Public Overridable Sub DeleteFrom(ByVal storage As IStorage)
            ' An unstored profile touches no storage, but the state is still cleared and notified.
            If m_StoredName IsNot Nothing Then storage.DeleteProfileConfiguration(m_StoredName)
            m_StoredName = Nothing
            ' After this, IsStored is False, so Save turns True and Delete False.
            OnModelChanged("Delete")
        End Sub

        ''' <summary>
        ''' A new, unsaved profile with the same configuration and the given name.
        ''' </summary>
        Public Overridable Function Clone(ByVal newName As String) As ProfileConfigurationModel
            ' The copy is built from the serialized ConfigurationData text. The name is set
            ' afterwards, so the given name replaces whatever name the data holds.
            Dim copy As New ProfileConfiguration(m_Framework, m_Profile.ConfigurationData)
            copy.Name = newName
            ' Passing stored False makes the clone unsaved: Save is offered and Delete is not.
            Dim result As New ProfileConfigurationModel(m_Framework, copy, False)
            ' The Owner is carried over, so choosers opened from the clone appear over the same
            ' window.
            result.Owner = m_Owner
            Return result
        End Function
#End Region

#Region "PlugIns"
        Public ReadOnly Property TransformerStackModel() As PlugInStackModel
            Get
                Return m_TransformerStack
            End Get
        End Property

        Public ReadOnly Property CommunicatorStackModel() As PlugInStackModel
            Get
                Return m_CommunicatorStack
            End Get
        End Property

        Public ReadOnly Property PlugInService() As PlugInServiceInfo
            Get
                Return m_PlugInService
            End Get
        End Property

        Friend Sub OnStackChanged(ByVal key As String)
            ' The stack key is announced as the property name. Parameter follows so that bound
            ' parameter lists re-read SupportedParameters after the stack changes.
            OnModelChanged(key)
            OnModelChanged("Parameter")
        End Sub

        Friend Shared Function PlugInName(ByVal plugIn As IPlugIn, ByVal defaultText As String) As String
            ' No plug-in gives the default text. A plug-in whose Name is Nothing gives Nothing.
            If plugIn Is Nothing Then Return defaultText
            Return plugIn.Name
        End Function

        Public Overridable Sub ChooseExport()
            Dim p As IPlugIn = ChoosePlugIn(m_Owner, GetType(IExport))
            ' A Nothing result leaves the profile and every notification untouched.
            If p Is Nothing Then Return
            m_Profile.ExportPlugIn = DirectCast(p, IExport)
            ' Input refreshes the Import and Export texts. Parameter follows because the declared
            ' parameters are read from the profile again.
            OnModelChanged("Input")
            OnModelChanged("Parameter")
        End Sub

        Public Overridable Sub ChooseImport()
            Dim p As IPlugIn = ChoosePlugIn(m_Owner, GetType(IImport))
            If p Is Nothing Then Return
            m_Profile.ImportPlugIn = DirectCast(p, IImport)
            OnModelChanged("Input")
            OnModelChanged("Parameter")
        End Sub

        Public Overridable Sub ChooseFilter()
            Dim p As IPlugIn = ChoosePlugIn(m_Owner, GetType(IDataFilter))
            If p Is Nothing Then Return
            ' Same flow as ChooseExport, for the filter slot, announcing Filter instead of Input.
            m_Profile.FilterPlugIn = DirectCast(p, IDataFilter)
            OnModelChanged("Filter")
            OnModelChanged("Parameter")
        End Sub

        ''' <summary>
        ''' The chooser needs two plug-ins or more; a lone plug-in is taken as it is and none gives
        ''' Nothing.
        ''' </summary>
        Public Shared Function ChoosePlugIn(ByVal owner As IWin32Window, ByVal plugInType As Type) As IPlugIn
            Dim list As IList(Of IPlugIn) = Nothing
            ' With no factory instance, list stays Nothing and the method returns Nothing.
            If PlugInFactory.Singleton IsNot Nothing Then list = PlugInFactory.Singleton.GetPlugIns(plugInType)
            If list Is Nothing OrElse list.Count = 0 Then Return Nothing
            ' A single candidate is returned without showing any dialog.
            If list.Count = 1 Then Return list(0)
            ' The Using block disposes the dialog after ShowDialog's result has been taken.
            Using dlg As IPlugInChooserDialog = DirectCast(UIFactory.Singleton.GetUI(GetType(IPlugInChooserDialog)), IPlugInChooserDialog)
                Return dlg.ShowDialog(owner, plugInType)
            End Using
        End Function
#End Region

#Region "Designer"
        Private Function FindPlugIn(Of T As Class)() As T
            ' Candidates are checked in this order: export, import, filter, then transformers,
            ' then communicators. The first that is a T wins, and Nothing entries fail the TypeOf
            ' test.
            Dim candidates As New List(Of Object)
            candidates.Add(m_Profile.ExportPlugIn)
            candidates.Add(m_Profile.ImportPlugIn)
            candidates.Add(m_Profile.FilterPlugIn)
            If m_Profile.Transformers IsNot Nothing Then candidates.AddRange(m_Profile.Transformers)
            If m_Profile.Communicators IsNot Nothing Then candidates.AddRange(m_Profile.Communicators)
            For Each c As Object In candidates
                If TypeOf c Is T Then Return DirectCast(c, T)
            Next
            ' When no assigned plug-in fits, the chooser picks from the registered plug-ins.
            ' TryCast gives Nothing if the result is not a T.
            Return TryCast(ChoosePlugIn(m_Owner, GetType(T)), T)
        End Function

        Private Function HasPlugIn(ByVal t As Type) As Boolean
            ' Only the export, import and filter plug-ins are checked here. Transformers and
            ' communicators are not.
            For Each c As Object In New Object() {m_Profile.ExportPlugIn, m_Profile.ImportPlugIn, m_Profile.FilterPlugIn}
                If c IsNot Nothing AndAlso t.IsInstanceOfType(c) Then Return True
            Next
            ' Otherwise any registered plug-in of the type counts, whether or not the profile uses
            ' it.
            If PlugInFactory.Singleton Is Nothing Then Return False
            Dim list As IList(Of IPlugIn) = PlugInFactory.Singleton.GetPlugIns(t)
            Return list IsNot Nothing AndAlso list.Count > 0
        End Function

        Public ReadOnly Property HasDataDesigner() As Boolean
            Get
                Return HasPlugIn(GetType(IDataDesigner))
            End Get
        End Property

        Public ReadOnly Property HasDataFilterDesigner() As Boolean
            Get
                Return HasPlugIn(GetType(IDataFilterDesigner))
            End Get
        End Property

        Public Overridable Sub StartDataDesigner()
            Dim designer As IDataDesigner = FindPlugIn(Of IDataDesigner)()
            ' When no designer is found or chosen, nothing happens.
            If designer IsNot Nothing Then StartDataDesigner(designer)
        End Sub

        Public Overridable Sub StartDataDesigner(ByVal designer As IDataDesigner)
            ' Notified only when EditStructure returns True.
            If designer.EditStructure(m_Owner, m_Profile) Then
                OnModelChanged("Datastructure")
            End If
        End Sub

        Public Overridable Sub StartDataFilterDesigner()
            Dim designer As IDataFilterDesigner = FindPlugIn(Of IDataFilterDesigner)()
            If designer Is Nothing Then Return
            ' Like StartDataDesigner, the model is notified only when the designer reports an
            ' edit.
            If designer.EditFilter(m_Owner, m_Profile) Then
                OnModelChanged("Filter")
            End If
        End Sub
#End Region

#Region "Profile Class"

        ''' <summary>
        ''' A nested class that adapts the profile configuration to INotifyPropertyChanged 
        ''' </summary>
        ''' <remarks>It implements the 
        ''' INotifyPropertyChanged interface so the bindings can recognize that the
        ''' profile has changed or will change values.</remarks>
        Private Class ObservableProfile
            Inherits ProfileConfiguration
            Implements INotifyPropertyChanged

            ''' <summary>
            ''' Every override in this class forwards to the base member. The ConfigurationData
            ''' setter alone adds a notification.
            ''' </summary>
            Public Overrides ReadOnly Property ItemKeys(ByVal section As String) As System.Collections.Generic.IList(Of String)
                Get
                    Return MyBase.ItemKeys(section)
                End Get
            End Property

            Public Overrides Property Parameter(ByVal key As Jalnoto.Rennovex.Framework.Core.Interfaces.IParameter) As Object
                Get
                    Return MyBase.Parameter(key)
                End Get
                Set(ByVal value As Object)
                    ' Changing a parameter raises no PropertyChanged, so bound screens are not
                    ' told.
                    MyBase.Parameter(key) = value
                End Set
            End Property

            Public Overrides Property Parameter(ByVal key As String) As Object
                Get
                    Return MyBase.Parameter(key)
                End Get
                Set(ByVal value As Object)
                    ' Same as the IParameter overload: no notification.
                    MyBase.Parameter(key) = value
                End Set
            End Property

            Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

            Private Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
                ' RaiseEvent does nothing when no handler is attached.
                RaiseEvent PropertyChanged(Me, e)
            End Sub

#Region "Observable Properties"
            Public Overrides ReadOnly Property Communicators() As System.Collections.Generic.IList(Of Jalnoto.Rennovex.Framework.Core.Interfaces.ICommunicator)
                Get
                    ' Changes made inside the returned lists raise no PropertyChanged.
                    Return MyBase.Communicators
                End Get
            End Property

            Public Overrides Property ConfigurationData() As String
                Get
                    Return MyBase.ConfigurationData
                End Get
                Set(ByVal Value As String)
                    MyBase.ConfigurationData = Value
                    ' Raised after the base assignment, so handlers read the new value. If the
                    ' base setter throws, no event is raised.
                    Me.OnPropertyChanged(New PropertyChangedEventArgs("ConfigurationData"))
                End Set
            End Property

            Public Overrides ReadOnly Property InvalidPlugIns() As System.Collections.Generic.ICollection(Of String)
                Get
                    Return MyBase.InvalidPlugIns
                End Get
            End Property

            ''' <summary>
            ''' Default property, so profile(section, key) means Item.
            ''' </summary>
            Default Public Overrides Property Item(ByVal section As String, ByVal key As String) As String
                Get
                    Return MyBase.Item(section, key)
                End Get
                Set(ByVal value As String)
                    ' Item changes raise no notification.
                    MyBase.Item(section, key) = value
                End Set
            End Property

            Public Overrides ReadOnly Property SupportedParameters() As System.Collections.ObjectModel.ReadOnlyCollection(Of Jalnoto.Rennovex.Framework.Core.Interfaces.IParameter)
                Get
                    Return MyBase.SupportedParameters
                End Get
            End Property

            Public Overrides ReadOnly Property Transformers() As System.Collections.Generic.IList(Of Jalnoto.Rennovex.Framework.Core.Interfaces.ITransformer)
                Get
                    Return MyBase.Transformers
                End Get
            End Property
#End Region

        End Class


#End Region

    End Class

    ''' <summary>
    ''' Names of a profile's import and export plug-ins.
    ''' </summary>
    Public Class ProfileInput
        ''' <summary>
        ''' The model is held and the profile is read on every property get, so the values are
        ''' always current.
        ''' </summary>
        Private m_Model As ProfileConfigurationModel

        Public Sub New(ByVal model As ProfileConfigurationModel)
            m_Model = model
        End Sub

        Public ReadOnly Property Import() As String
            Get
                ' Reads Profile through the model, so the model must have a profile. A missing
                ' import plug-in shows the resource default text.
                Return ProfileConfigurationModel.PlugInName(m_Model.Profile.ImportPlugIn, My.Resources.ProfileConfigurationModel_DefaultImportPlugIn)
            End Get
        End Property

        Public ReadOnly Property Export() As String
            Get
                Return ProfileConfigurationModel.PlugInName(m_Model.Profile.ExportPlugIn, My.Resources.ProfileConfigurationModel_DefaultExportPlugIn)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The ordered transformers or communicators of a profile. The order is stored in the profile's
    ''' General section as type names separated by ";".
    ''' </summary>
    Public Class PlugInStackModel
        Private m_Model As ProfileConfigurationModel
        ''' <summary>
        ''' This key selects which stack is edited. It is also the key in the General section where
        ''' the order is written.
        ''' </summary>
        Private m_Key As String

        Public Sub New(ByVal model As ProfileConfigurationModel, ByVal key As String)
            m_Model = model
            m_Key = key
        End Sub

        Public ReadOnly Property PlugIns() As IList(Of IConfigurablePlugIn)
            Get
                ' A new list on each read. Editing it changes nothing until Store writes it back.
                Dim list As New List(Of IConfigurablePlugIn)
                ' Any key other than the communicators key is treated as the transformer stack.
                If m_Key = ProfileConfiguration.c_KeyCommunicators Then
                    If m_Model.Profile.Communicators IsNot Nothing Then list.AddRange(m_Model.Profile.Communicators)
                Else
                    If m_Model.Profile.Transformers IsNot Nothing Then list.AddRange(m_Model.Profile.Transformers)
                End If
                Return list
            End Get
        End Property

        Public ReadOnly Property PlugInType() As Type
            Get
                If m_Key = ProfileConfiguration.c_KeyCommunicators Then Return GetType(ICommunicator)
                Return GetType(ITransformer)
            End Get
        End Property

        Private Sub Store(ByVal list As IList(Of IConfigurablePlugIn))
            Dim names As New List(Of String)
            For Each p As IConfigurablePlugIn In list
                ' Only the full type name is stored, so two plug-ins of the same type appear
                ' twice. For example, types X.A and X.B give "X.A;X.B".
                names.Add(p.GetType().FullName)
            Next
            ' An empty stack writes Nothing rather than empty text.
            m_Model.Profile.Item(ProfileConfiguration.c_SectionGeneral, m_Key) = If(names.Count = 0, Nothing, String.Join(";", names.ToArray()))
            ' Runs after the write, so handlers see the new order and Save is re-evaluated.
            m_Model.OnStackChanged(m_Key)
        End Sub

        Public Sub Add(ByVal plugIn As IConfigurablePlugIn)
            ' Nothing is ignored, and no notification is raised.
            If plugIn Is Nothing Then Return
            Dim list As IList(Of IConfigurablePlugIn) = Me.PlugIns
            list.Add(plugIn)
            Store(list)
        End Sub

        Public Sub RemoveAt(ByVal index As Integer)
            Dim list As IList(Of IConfigurablePlugIn) = Me.PlugIns
            ' An index out of range is ignored without any notification.
            If index < 0 OrElse index >= list.Count Then Return
            Dim removed As IConfigurablePlugIn = list(index)
            list.RemoveAt(index)
            ' The configuration section belongs to the plug-in type, so it goes with the last one.
            If removed.ConfigurationUI IsNot Nothing AndAlso Not list.Any(Function(p) p.GetType() Is removed.GetType()) Then
                removed.ConfigurationUI.DeleteConfiguration(m_Model.Profile)
            End If
            Store(list)
        End Sub

        Public Sub MoveUpAt(ByVal index As Integer)
            Dim list As IList(Of IConfigurablePlugIn) = Me.PlugIns
            ' The first item cannot move up. Example: in A, B, C, index 2 gives A, C, B.
            If index < 1 OrElse index >= list.Count Then Return
            Dim p As IConfigurablePlugIn = list(index)
            list.RemoveAt(index)
            list.Insert(index - 1, p)
            Store(list)
        End Sub

        Public Sub MoveDownAt(ByVal index As Integer)
            Dim list As IList(Of IConfigurablePlugIn) = Me.PlugIns
            ' The last item cannot move down. Example: in A, B, C, index 0 gives B, A, C.
            If index < 0 OrElse index >= list.Count - 1 Then Return
            Dim p As IConfigurablePlugIn = list(index)
            list.RemoveAt(index)
            list.Insert(index + 1, p)
            Store(list)
        End Sub
    End Class

    ''' <summary>
    ''' Plug-in descriptor that supplies a user-facing name.
    ''' </summary>
    Public Interface IPlugInInfo
        Inherits IPlugIn
    End Interface

    Public Class PlugInServiceInfo
        ''' <summary>
        ''' One manager per service object, created with it and never replaced.
        ''' </summary>
        Private m_Manager As New PlugInManagerInfo

        Public ReadOnly Property PlugInManager() As PlugInManagerInfo
            Get
                Return m_Manager
            End Get
        End Property
    End Class

    Public Class PlugInManagerInfo
        Public Function GetUserName(ByVal info As IPlugInInfo) As String
            ' Returns the plug-in's Name unchanged.
            Return info.Name
        End Function
    End Class

End Namespace
