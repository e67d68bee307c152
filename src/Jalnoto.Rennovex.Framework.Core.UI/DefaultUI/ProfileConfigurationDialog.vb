' Drives a Windows Forms dialog for editing profiles, backed by a ProfileConfigurationDialogModel.
' ShowDialog creates the model, and setting Model builds the tool-strip proxies and binds the
' profile list and the detail controls. The selection flows from listProfiles into the model's
' SelectedProfile and back through ModelPropertyChanged into SelectProfileModel, which stores
' m_SelectedProfile, rebinds the controls and refreshes the parameter fields. Name and description
' reach the profile as they are typed, while configuration pages and the parameter value go in
' through CommitEdits, which new, clone, save, close and the File menu call first. The
' m_SelectingProfile and m_Restoring flags stop events raised by the code itself from writing into
' the model or the settings.
Imports Jalnoto.Rennovex.Framework.Core.Interfaces
Imports Jalnoto.Rennovex.Framework.Core.UI.Model
Imports Jalnoto.Rennovex.Framework.Common
Imports System.IO
Imports System.Xml
Imports Jalnoto.Rennovex.Framework.Core
Imports System.Xml.Xsl

Namespace DefaultUI
Public Class ProfileConfigurationDialog
    Inherits BaseForm
    Implements IProfileConfigurationDialog

#Region "Model Adaption"
    ''' <summary>
    ''' Gives Nothing while no model has been set, because DirectCast passes Nothing through.
    ''' </summary>
    Private ReadOnly Property ViewModel() As ProfileConfigurationDialogModel
        Get
            ' A model of another type throws InvalidCastException here.
            Return DirectCast(MyBase.Model, ProfileConfigurationDialogModel)
        End Get
    End Property

    ''' <summary>
    ''' True while RestoreSettings applies saved values, so SplitterMoved and
    ''' miShowDebug_CheckedChanged do not write those values straight back to the settings.
    ''' </summary>
    Private m_Restoring As Boolean

    ''' <summary>
    ''' Each proxy groups menu and tool-strip items that act alike; UpdateProfileBindings calls Bind
    ''' on every proxy with the selected profile and a property name.
    ''' </summary>
    Private m_SaveProxy As ToolStripItemBindingProxy

    Private m_DeleteProxy As ToolStripItemBindingProxy

    Private m_CloneProxy As ToolStripItemBindingProxy

    Private m_RefreshProxy As ToolStripItemBindingProxy

    ''' <summary>
    ''' Setting a model creates the proxies before InitBindings, because UpdateProfileBindings calls
    ''' Bind on them and they must exist by then. Setting Nothing leaves the earlier proxies and
    ''' bindings as they were.
    ''' </summary>
    Protected Overrides Property Model() As BaseModel
        Get
            Return MyBase.Model
        End Get
        Set(ByVal value As BaseModel)
            MyBase.Model = value

            If Me.Model IsNot Nothing Then
                m_SaveProxy = New ToolStripItemBindingProxy(miSave, tsbSave)

                m_DeleteProxy = New ToolStripItemBindingProxy(miDeleteProfile, cmiDeleteProfile)

                m_CloneProxy = New ToolStripItemBindingProxy(miCloneProfile, cmiCloneProfile, tsbCloneProfile)

                m_RefreshProxy = New ToolStripItemBindingProxy(miRefresh)

                InitBindings()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text of the wbData browser; setting it replaces the whole document.
    ''' </summary>
    Public Property DataStructure() As String
        Get
            Return Me.wbData.DocumentText
        End Get
        Set(ByVal value As String)
            Me.wbData.DocumentText = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Declared WithEvents, so assigning another profile moves m_SelectedProfile_PropertyChanged
    ''' from the old profile to the new one.
    ''' </summary>
    Private WithEvents m_SelectedProfile As ProfileConfigurationModel

   
#Region "Dialog"

    ''' <summary>
    ''' The model is set first so the bindings exist, and Refresh runs on it before the modal loop
    ''' starts, so Load can select the model's SelectedProfile in a filled list.
    ''' </summary>
    Public Overloads Sub ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window, ByVal framework As RennovexFramework) Implements IProfileConfigurationDialog.ShowDialog
        Me.Model = New ProfileConfigurationDialogModel(framework)

        Me.ViewModel.Owner = Me

        Me.ViewModel.Refresh()

        ShowDialog(owner)
    End Sub
#End Region

#Region "Constructor"
    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region "Shortcuts"
    ''' <summary>
    ''' Ctrl+F puts the cursor in the search box through miSearch, and Ctrl+Tab moves between list
    ''' and edit area through miSwitchFocus.
    ''' </summary>
    Protected Overrides Sub InitializeShortcuts()
        '============================================
        'Search 
        miSearch.ShortcutKeys = Keys.Control Or Keys.F

        '============================================
        'Switch Focus 
        miSwitchFocus.ShortcutKeys = Keys.Control Or Keys.Tab

    End Sub
#End Region

#Region "Restore"
    Protected Overrides Sub RestoreSettings()
        MyBase.RestoreSettings()

        ' Setting SplitterDistance and Checked below raises SplitterMoved and CheckedChanged; the
        ' flag keeps those handlers from saving while the restore is still under way.
        m_Restoring = True

        Dim settings As My.MySettings = My.Settings

        If settings IsNot Nothing Then
            ' A saved width or height of zero or less keeps the current size.
            If settings.ProfileConfigurationDialogSize.Width > 0 AndAlso settings.ProfileConfigurationDialogSize.Height > 0 Then
                Me.Width = settings.ProfileConfigurationDialogSize.Width
                Me.Height = settings.ProfileConfigurationDialogSize.Height
            End If

            ' The saved distance is checked against the width of the split container, which
            ' follows the form width just restored above, so the size has to be applied first. For
            ' example, with a split container 827 wide, a splitter 4 wide and the default minimum
            ' panel sizes of 25, only 25 to 798 is accepted, because SplitterDistance throws
            ' outside its range.
            If settings.ProfileConfigurationSplitterDistance >= Me.splitMain.Panel1MinSize AndAlso settings.ProfileConfigurationSplitterDistance <= (Me.splitMain.Width - Me.splitMain.Panel2MinSize - Me.splitMain.SplitterWidth) Then
                Me.splitMain.SplitterDistance = settings.ProfileConfigurationSplitterDistance
            End If

            Me.miShowDebug.Checked = settings.ProfileConfigurationShowDebug

            m_Restoring = False

            ' When the saved flag is on, the debug tab is added and the menu items are made
            ' visible.
            If miShowDebug.Checked Then
                tabEdit.TabPages.Add(tpDebug)

                miShowDebug.Visible = True


                mHidden.Visible = True
            End If
        End If

        ' Reset here as well for the case where My.Settings was Nothing and the inner reset did
        ' not run.
        m_Restoring = False
    End Sub

#End Region

#Region "Load"
    Private Sub ProfileConfigurationDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The list shows each item by its Name property.
        Me.listProfiles.DisplayMember = "Name"

        ' The filling list is docked after the search box and button above it.
        Me.listProfiles.BringToFront()

        ' The list takes the selection it got before it was shown.
        If Me.ViewModel IsNot Nothing Then Me.SelectProfileModel(Me.ViewModel.SelectedProfile)
    End Sub

#End Region

#Region "Profile Databinding"

    ''' <summary>
    ''' BindingSources made by NewModelSource; FilterProfiles resets each of them. m_ProfileSources
    ''' collects those made by NewProfileSource.
    ''' </summary>
    Private m_ModelSources As List(Of BindingSource)
    Private m_ProfileSources As List(Of BindingSource)
    ''' <summary>
    ''' Returned by BuildProfileTable for an empty list; InitBindings clears it, so until it is set
    ''' again an empty list yields Nothing.
    ''' </summary>
    Private m_EmptyProfileSource As DataTable

    ''' <summary>
    ''' Each call starts new lists of tracked sources and a new ModelSource, so the sources of an
    ''' earlier model are no longer reset by FilterProfiles.
    ''' </summary>
    Protected Overridable Sub InitBindings()
        Me.m_EmptyProfileSource = Nothing


        m_ModelSources = New List(Of BindingSource)

        m_ProfileSources = New List(Of BindingSource)


        Dim bindingSource As BindingSource

        Me.ViewModel.ModelSource = New BindingSource

        ' listProfiles is bound to a tracked BindingSource whose data source is the model's
        ' ModelSource.
        bindingSource = NewModelSource(Me.ViewModel.ModelSource)

        Me.listProfiles.DataSource = bindingSource


        ' wbData starts from an empty page.
        Me.wbData.Navigate(New Uri("about:blank"))

        '====================================================================================
        ' Mono keeps a removed binding attached to its source, so the placeholders would go on
        ' writing into the fields; there the bindings are made by UpdateBindings alone.
        If Type.GetType("Mono.Runtime") Is Nothing Then InitProfileBinding()

        ' UpdateBindings replaces the bindings with ones on m_SelectedProfile; while no profile is
        ' selected, ReplaceBinding empties the controls instead.
        UpdateBindings()
    End Sub

    ''' <summary>
    ''' Gives every detail control a binding on the property that UpdateProfileBindings later
    ''' replaces, each on the PROFILETABLE member of ModelSource.
    ''' </summary>
    Protected Overridable Sub InitProfileBinding()

        Dim component As IBindableComponent

        Dim binding As Binding

        '{PROFILEMODELSOURCE}
        'NAME
        component = Me.txName

        binding = New Binding("Text", Me.ViewModel.ModelSource, "PROFILETABLE", True)

        ReplaceBinding(component, binding)

        'DESCRIPTION
        component = Me.txDescription

        binding = New Binding("Text", Me.ViewModel.ModelSource, "PROFILETABLE", True)

        ReplaceBinding(component, binding)

        'INPUT.IMPORT
        component = Me.lbImport

        binding = New Binding("Text", Me.ViewModel.ModelSource, "PROFILETABLE", True)

        ReplaceBinding(component, binding)

        'INPUT.EXPORT
        component = Me.lbExport

        binding = New Binding("Text", Me.ViewModel.ModelSource, "PROFILETABLE", True)

        ReplaceBinding(component, binding)

        'TRANSFORMSTEP.FILTER
        component = Me.lbFilterPlugIn

        binding = New Binding("Text", Me.ViewModel.ModelSource, "PROFILETABLE", True)

        ReplaceBinding(component, binding)


        'PARAMETER
        component = Me.listParameter

        binding = New Binding("DataSource", Me.ViewModel.ModelSource, "PROFILETABLE", True)

        ReplaceBinding(component, binding)


    End Sub

    ''' <summary>
    ''' Overridable entry point for rebinding; here it only rebinds the profile controls.
    ''' </summary>
    Protected Overridable Sub UpdateBindings()
        UpdateProfileBindings()
    End Sub

    ''' <summary>
    ''' Runs after every selection change and most profile changes: each control gets a new binding
    ''' to m_SelectedProfile, or is emptied when no profile is selected. A dotted member such as
    ''' Input.Import reads the Import property of the profile's Input. Import, export, filter and
    ''' the parameter list keep the default update mode of the Binding.
    ''' </summary>
    Protected Overridable Sub UpdateProfileBindings()

        '{PROFILEMODELSOURCE}

        Dim component As IBindableComponent

        Dim binding As Binding

        'NAME
        component = Me.txName

        binding = New Binding("Text", Me.m_SelectedProfile, "Name", True)

        ' The field shows the profile; edits go to it through txEdit_TextChanged.
        binding.DataSourceUpdateMode = DataSourceUpdateMode.Never

        ReplaceBinding(component, binding)

        'DESCRIPTION
        component = Me.txDescription

        binding = New Binding("Text", Me.m_SelectedProfile, "Description", True)

        binding.DataSourceUpdateMode = DataSourceUpdateMode.Never

        ReplaceBinding(component, binding)

        'INPUT.IMPORT
        component = Me.lbImport

        binding = New Binding("Text", Me.m_SelectedProfile, "Input.Import", True)

        ReplaceBinding(component, binding)

        'INPUT.EXPORT
        component = Me.lbExport

        binding = New Binding("Text", Me.m_SelectedProfile, "Input.Export", True)

        ReplaceBinding(component, binding)

        'TRANSFORMSTEP.FILTER
        component = Me.lbFilterPlugIn

        binding = New Binding("Text", Me.m_SelectedProfile, "Filter", True)

        ReplaceBinding(component, binding)

        'TRANSFORMSTEP.FILTER.PARAMETER
        component = Me.listParameter

        binding = New Binding("DataSource", Me.m_SelectedProfile, "Parameter", True)

        ReplaceBinding(component, binding)

        'STATUS        
        Me.m_RefreshProxy.Bind(Me.m_SelectedProfile, "Refresh")

        Me.m_SaveProxy.Bind(Me.m_SelectedProfile, "Save")

        Me.m_DeleteProxy.Bind(Me.m_SelectedProfile, "Delete")

        ' Any selected profile can be cloned.
        Me.m_CloneProxy.Bind(Me.m_SelectedProfile, "Refresh")


    End Sub

#Region "Helper"
    ''' <summary>
    ''' AllowNew is off so the bound list cannot add entries by itself. The source is tracked in
    ''' m_ModelSources, so FilterProfiles resets it along with the others.
    ''' </summary>
    Protected Overridable Function NewModelSource(ByVal dataSource As Object) As BindingSource
        Dim bindingSource As BindingSource

        bindingSource = New BindingSource

        bindingSource.AllowNew = False

        Me.m_ModelSources.Add(bindingSource)

        bindingSource.DataSource = dataSource

        Return bindingSource
    End Function

    ''' <summary>
    ''' Works like NewModelSource but tracks the source in m_ProfileSources.
    ''' </summary>
    Protected Overridable Function NewProfileSource(ByVal dataSource As Object) As BindingSource
        Dim bindingSource As BindingSource


        bindingSource = New BindingSource

        bindingSource.AllowNew = False

        Me.m_ProfileSources.Add(bindingSource)

        bindingSource.DataSource = dataSource

        Return bindingSource
    End Function


#End Region


#Region "Databuilder"

    ''' <summary>
    ''' A missing or empty list gives the view of m_EmptyProfileSource, or Nothing while that is
    ''' unset. Otherwise each profile becomes a row of Name and Description, and the view sorts by
    ''' name; the sort expression matches columns without regard to case, so NAME finds Name. For
    ''' example, profiles B and A come back as rows A, B.
    ''' </summary>
    Protected Overridable Function BuildProfileTable(ByVal list As IList(Of ProfileConfigurationModel)) As DataView
        Dim item As ProfileConfigurationModel

        If list Is Nothing OrElse list.Count = 0 Then
            If m_EmptyProfileSource Is Nothing Then
                Return Nothing
            End If

            Return m_EmptyProfileSource.DefaultView
        End If

        Dim table As DataTable = New DataTable

        With table.Columns
            .AddRange(New DataColumn() _
                      {New DataColumn("Name", GetType(String)), _
                       New DataColumn("Description", GetType(String)) _
                      })

        End With

        For Each item In list


            Dim row As DataRow = table.NewRow()

            row("Name") = item.Name

            row("Description") = item.Description

            table.Rows.Add(row)
        Next

        Dim view As DataView

        view = table.DefaultView

        view.Sort = "NAME ASC"

        Return view
    End Function

    ''' <summary>
    ''' Gives a one-row view of the profile's selected parameter, or Nothing when there is no
    ''' profile or no selected parameter name. Row indexers NAME and VALUE find the Name and Value
    ''' columns because column lookup in a DataTable ignores case when only one column matches.
    ''' </summary>
    Protected Overridable Function BuildParameterTable(ByVal profile As ProfileConfigurationModel) As DataView
        If profile Is Nothing OrElse String.IsNullOrEmpty(profile.SelectedParameterName) Then
            Return Nothing
        End If

        Dim table As DataTable = New DataTable

        With table.Columns
            .AddRange(New DataColumn() _
                      {New DataColumn("Name", GetType(String)), _
                       New DataColumn("Description", GetType(String)), _
                       New DataColumn("Value", GetType(String)) _
                      })

        End With

        Dim row As DataRow = table.NewRow()

        row("NAME") = profile.SelectedParameterName

        row("Description") = profile.ParameterDescription

        row("VALUE") = profile.ParameterValue

        table.Rows.Add(row)

      
        Return table.DefaultView
    End Function

    ''' <summary>
    ''' Removes bindings on the property until the lookup by name returns Nothing, so the property
    ''' ends unbound; a Nothing component is ignored.
    ''' </summary>
    Protected Overridable Sub RemoveBinding(component As IBindableComponent, propertyName As String)
        Dim bindingList As ControlBindingsCollection

        Dim binding As Binding

        If component Is Nothing Then
            Exit Sub
        End If

        bindingList = component.DataBindings

        While (True)
            binding = bindingList(propertyName)
            If binding Is Nothing Then
                Exit While
            End If

            bindingList.Remove(binding)
        End While
    End Sub

    ''' <summary>
    ''' Existing bindings on the same property are removed first, because
    ''' ControlBindingsCollection.Add throws when that property is already bound. A Nothing
    ''' component is ignored.
    ''' </summary>
    Protected Overridable Sub ReplaceBinding(component As IBindableComponent, newBinding As Binding)
        Dim bindingList As ControlBindingsCollection

        Dim binding As Binding

        If component Is Nothing Then
            Exit Sub
        End If

        bindingList = component.DataBindings

        While (True)
            binding = bindingList(newBinding.PropertyName)
            If binding Is Nothing Then
                Exit While
            End If

            bindingList.Remove(binding)
        End While

        ' Without a selected profile there is nothing to bind; the control is emptied instead.
        If newBinding.DataSource Is Nothing Then
            ' Only Text and DataSource are cleared; for any other property the old binding is
            ' dropped and the value stays as it was.
            If newBinding.PropertyName = "Text" AndAlso TypeOf component Is Control Then CType(component, Control).Text = String.Empty
            If newBinding.PropertyName = "DataSource" AndAlso TypeOf component Is ListControl Then CType(component, ListControl).DataSource = Nothing
            Exit Sub
        End If

        bindingList.Add(newBinding)
    End Sub

#End Region

#End Region

#Region "ModelPropertyChanged"
    ''' <summary>
    ''' Names from the model are matched in upper case exactly. FILTERED and FIRST redraw the list
    ''' and reselect, SELECTED moves the selection to the model's profile, and DATASTRUCTURE shows
    ''' the model's data structure in wbData.
    ''' </summary>
    Protected Overrides Sub ModelPropertyChanged(name As String)
        MyBase.ModelPropertyChanged(name)

        Dim model As ProfileConfigurationDialogModel


        model = Me.ViewModel


        Select Case name
            Case "FILTERED", "FIRST"
                FilterProfiles()

                UpdateProfileBindings()
            Case "SELECTED"
                SelectProfileModel(model.SelectedProfile)

                UpdateProfileBindings()
            Case "LIST"

                'No Filter Update because FIRSTlevel only

            Case "DATASTRUCTURE"
                Me.DataStructure = (model.Datastructure)


        End Select
    End Sub

    ''' <summary>
    ''' Receives every profile property name except Tag and Datastructure and upper-cases it first,
    ''' so Parameter and PARAMETER match alike; other names are ignored.
    ''' </summary>
    Protected Overridable Sub ProfileModelPropertyChanged(name As String)
        Select Case name.ToUpperInvariant()
            Case "INPUT", "COMMUNICATORS", "TRANSFORMERS"
                UpdateProfileBindings()
            Case "PARAMETER", "FILTER"
                UpdateProfileBindings()


                ' An empty filter text leaves wbData as it is.
                UpdateDataStructureAddFilter(Me.DataFilter)
            Case Else
        End Select
    End Sub

#End Region

#Region "ObjectHandler"

#Region "XML"
    ''' <summary>
    ''' Shared by every instance of the dialog, so the stylesheet is compiled once and then reused.
    ''' </summary>
    Private Shared m_XSLT As Xsl.XslCompiledTransform = Nothing

    ''' <summary>
    ''' Does nothing without a model that holds data. With the debug item checked, the model's data
    ''' structure is written out as text and shown in wbData.
    ''' </summary>
    Private Sub UpdateXML()
        Dim model As ProfileConfigurationDialogModel


        model = Me.ViewModel


        If model Is Nothing OrElse Not model.ContainsData Then
            Exit Sub
        End If

        If Me.miShowDebug.Checked Then
            'REFERENZS
            Dim writer As StringWriter

            writer = New StringWriter

            model.Datastructure.WriteTo(writer)

            Me.DataStructure = (writer.ToString())


        End If

        'DETAILED

        If Not model.ContainsDataDetail Then
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Runs its work through Invoke, so wbView is changed on the thread that owns the form, and the
    ''' caller waits until it is done. It needs detail data and a non-empty data structure on the
    ''' selected profile; the stylesheet comes from XSLT\DataError.xslt under the startup folder,
    ''' and the result replaces wbView's document.
    ''' </summary>
    Private Sub UpdateErrorProvider()
        Dim model As ProfileConfigurationDialogModel


        model = Me.ViewModel


        'DETAILED

        Me.Invoke(New MethodInvoker(Sub()

                      If Not model.ContainsDataDetail OrElse m_SelectedProfile Is Nothing OrElse String.IsNullOrEmpty(m_SelectedProfile.DataStructure) Then

                          Exit Sub

                      End If
                      Dim filename As String = System.IO.Path.Combine(Application.StartupPath, "XSLT")

                      filename = System.IO.Path.Combine(filename, "DataError.xslt")

                      If m_XSLT Is Nothing Then
                          m_XSLT = New Xsl.XslCompiledTransform()

                          m_XSLT.Load(filename)
                      End If

                      Dim datadetail As XmlDocument = New XmlDocument()

                      ' With no resolver, loading the document does not fetch external DTDs or
                      ' entities.
                      datadetail.XmlResolver = Nothing

                      datadetail.LoadXml(m_SelectedProfile.DataStructure)

                      Dim writer As StringWriter = New StringWriter()

                      ' No argument list is passed, so the stylesheet runs without parameters.
                      m_XSLT.Transform(datadetail, Nothing, writer)

                      Me.wbView.DocumentText = writer.ToString()

                  End Sub))

    End Sub

#End Region

#Region "Memory"

    ''' <summary>
    ''' Resetting the sources can move the list selection, so the selection is saved first. While
    ''' m_SelectingProfile is set, listProfiles_SelectedIndexChanged does not push interim
    ''' selections into the model; the saved one is applied afterwards.
    ''' </summary>
    Protected Overridable Sub FilterProfiles()
        Dim model As ProfileConfigurationDialogModel

        model = Me.ViewModel

        ' The list shows the model's profiles again (the tracked sources do not all pass on
        ' list changes under Mono).
        Dim selected As ProfileConfigurationModel = model.SelectedProfile
        m_SelectingProfile = True
        Try
            If model.ModelSource IsNot Nothing Then model.ModelSource.ResetBindings(False)
            If Me.m_ModelSources IsNot Nothing Then
                For Each source As BindingSource In Me.m_ModelSources
                    source.ResetBindings(False)
                Next
            End If
        Finally
            m_SelectingProfile = False
        End Try

        SelectProfileModel(selected)

        ' Editing is possible only while the model holds data.
        Me.txName.Enabled = model.ContainsData
        Me.splitParameter.Panel2.Enabled = model.ContainsData
        Me.tabEdit.Enabled = model.ContainsData
    End Sub

    ''' <summary>
    ''' Makes the given profile the selected one: the list selection, the plug-in lists and the
    ''' designer buttons follow it.
    ''' </summary>
    Protected Overridable Sub SelectProfileModel(ByVal profile As ProfileConfigurationModel)
        m_SelectingProfile = True
        Try
            ' The pages still show the old profile here, so they are saved into it before
            ' m_SelectedProfile moves; selecting the same profile again saves nothing.
            If Me.m_SelectedProfile IsNot Nothing AndAlso Me.m_SelectedProfile IsNot profile Then
                Me.SaveConfigurationPages()
            End If

            Me.m_SelectedProfile = profile

            If profile Is Nothing Then
                ' An index of -1 clears the list selection.
                Me.listProfiles.SelectedIndex = -1
            ElseIf Me.listProfiles.SelectedItem IsNot profile Then
                Me.listProfiles.SelectedItem = profile
            End If

            Me.listTransform.Model = profile
            Me.listCommunication.Model = profile

            Me.cmdStartDesigner.Enabled = profile IsNot Nothing AndAlso profile.HasDataDesigner
            Me.cmdStartFilterDesigner.Enabled = profile IsNot Nothing AndAlso profile.HasDataFilterDesigner
            Me.cmdShowDatastructure.Enabled = profile IsNot Nothing
        Finally
            m_SelectingProfile = False
        End Try

        ' Runs after the flag is cleared; UpdateParameterDetails sets and clears the flag itself.
        Me.UpdateParameterDetails()
    End Sub

    ''' <summary>
    ''' True while the code itself changes the list selection or the parameter fields; the handlers
    ''' that would write into the model exit while it is set.
    ''' </summary>
    Private m_SelectingProfile As Boolean

    Private Sub listProfiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles listProfiles.SelectedIndexChanged
        If m_SelectingProfile OrElse Me.ViewModel Is Nothing Then Exit Sub

        ' TryCast gives Nothing for no selection or for an item that is not a profile, which
        ' clears the model's selection.
        Me.ViewModel.SelectedProfile = TryCast(Me.listProfiles.SelectedItem, ProfileConfigurationModel)
    End Sub

    ''' <summary>
    ''' Writes what is being edited (plug-in configuration pages, name, description, parameter
    ''' value) into the selected profile.
    ''' </summary>
    Protected Overridable Sub CommitEdits()
        ' Validate makes the focused control finish validation first, so an edited parameter value
        ' can be committed through txParamValue_Validated.
        Me.Validate()

        If Me.m_SelectedProfile Is Nothing Then Exit Sub


        Me.SaveConfigurationPages()

        Me.CommitParameterValue()
    End Sub

    ''' <summary>
    ''' Writes the shown configuration pages of the transformers and communicators into the profile.
    ''' </summary>
    Private Sub SaveConfigurationPages()
        Me.listTransform.SaveConfiguration()
        Me.listCommunication.SaveConfiguration()
    End Sub

    ''' <summary>
    ''' The value the box showed when its parameter was selected.
    ''' </summary>
    Private m_ShownParamValue As String

    ''' <summary>
    ''' Writes the value box into the selected parameter when the user changed it, so a value
    ''' that a configuration page set meanwhile is not overwritten with the one shown before.
    ''' </summary>
    Private Sub CommitParameterValue()
        If m_SelectingProfile OrElse Me.m_SelectedProfile Is Nothing OrElse Not Me.txParamValue.Enabled Then Exit Sub
        ' Text equal to the value shown counts as no edit: shown 10, typed 12, then typed back to
        ' 10 writes nothing.
        If Me.txParamValue.Text = m_ShownParamValue Then Exit Sub

        ' The pages write what they show first and then show the new value, so neither overwrites
        ' the other on Save.
        Me.SaveConfigurationPages()
        Me.m_SelectedProfile.ParameterValue = Me.txParamValue.Text
        m_ShownParamValue = Me.txParamValue.Text
        ' Each open configuration page reads the profile again, so it shows the new value and
        ' cannot save the old one over it.
        For Each list As PlugInListControl In New PlugInListControl() {Me.listTransform, Me.listCommunication}
            If list.SelectedPlugIn IsNot Nothing AndAlso list.SelectedPlugIn.ConfigurationUI IsNot Nothing Then list.SelectedPlugIn.ConfigurationUI.ReadConfiguration(Me.m_SelectedProfile.Profile)
        Next
    End Sub

    ''' <summary>
    ''' Edits of name and description reach the profile at once, so Save follows them (Mono
    ''' does not validate, and its replaced bindings stay attached to their old profile).
    ''' </summary>
    Private Sub txEdit_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txName.TextChanged, txDescription.TextChanged
        ' Only what the user types counts; values shown by the bindings are not written back.
        If m_SelectingProfile OrElse Me.m_SelectedProfile Is Nothing OrElse Not CType(sender, Control).Focused Then Exit Sub

        ' Any sender other than txName is taken to be txDescription.
        If sender Is Me.txName Then
            Me.m_SelectedProfile.Name = Me.txName.Text
        Else
            Me.m_SelectedProfile.Description = Me.txDescription.Text
        End If
    End Sub

    ''' <summary>
    ''' The flag keeps the text changes made here from counting as user input. The text shown at the
    ''' end is recorded for CommitParameterValue to compare against. Without a parameter, the value
    ''' box is emptied and disabled, which also stops CommitParameterValue.
    ''' </summary>
    Private Sub UpdateParameterDetails()
        Dim view As DataView = BuildParameterTable(Me.m_SelectedProfile)

        m_SelectingProfile = True
        If view Is Nothing OrElse view.Count = 0 Then
            Me.txParamValue.Text = String.Empty
            Me.txParamDescription.Text = String.Empty
            Me.ckParamDefault.Checked = False
            Me.txParamValue.Enabled = False
        Else
            ' Convert.ToString turns a DBNull cell into an empty string.
            Me.txParamValue.Text = Convert.ToString(view(0)("Value"))
            Me.txParamDescription.Text = Convert.ToString(view(0)("Description"))
            Me.ckParamDefault.Checked = Me.m_SelectedProfile.ParameterIsDefault
            Me.txParamValue.Enabled = True
        End If
        m_ShownParamValue = Me.txParamValue.Text
        m_SelectingProfile = False
    End Sub

    ''' <summary>
    ''' The value typed for the old parameter is committed before the selected name changes, or it
    ''' would go into the new one. A selection that is not a string sets the name to Nothing, and
    ''' the fields are then emptied.
    ''' </summary>
    Private Sub listParameter_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles listParameter.SelectedIndexChanged
        If Me.m_SelectedProfile Is Nothing Then Exit Sub

        Me.CommitParameterValue()

        Me.m_SelectedProfile.SelectedParameterName = TryCast(Me.listParameter.SelectedItem, String)

        Me.UpdateParameterDetails()
    End Sub

    ''' <summary>
    ''' Handles both Validated and Leave; when both fire, the second call finds the text equal to
    ''' the value shown and writes nothing.
    ''' </summary>
    Private Sub txParamValue_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txParamValue.Validated, txParamValue.Leave
        If m_SelectingProfile OrElse Me.m_SelectedProfile Is Nothing OrElse Not Me.txParamValue.Enabled Then Exit Sub

        Me.CommitParameterValue()

        ' The default mark is read back from the profile after the value was written.
        Me.ckParamDefault.Checked = Me.m_SelectedProfile.ParameterIsDefault
    End Sub

    Protected Overridable Sub SelectPreviousProfileModel()
        Dim currentIndex As Integer

        If Me.listProfiles.Items Is Nothing OrElse Me.listProfiles.Items.Count = 0 Then
            Return
        End If

        currentIndex = Me.listProfiles.SelectedIndex

        ' At the first item, or with no selection (-1), nothing changes; index 3 moves to 2.
        If currentIndex <= 0 Then
            Return
        Else
            currentIndex -= 1
        End If

        SelectProfileModelIndex(currentIndex)
    End Sub

    Protected Overridable Sub SelectNextProfileModel()
        Dim currentIndex As Integer

        If Me.listProfiles.Items Is Nothing OrElse Me.listProfiles.Items.Count = 0 Then
            Return
        End If

        currentIndex = Me.listProfiles.SelectedIndex

        ' At the last item nothing changes; with no selection (-1) it moves to 0, and index 2 of 5
        ' moves to 3.
        If currentIndex >= Me.listProfiles.Items.Count - 1 Then
            Return
        Else
            currentIndex += 1
        End If

        SelectProfileModelIndex(currentIndex)
    End Sub

    Protected Overridable Sub SelectProfileModelIndex(ByVal newIndex As Integer)
       
        ' Setting SelectedIndex raises SelectedIndexChanged, which hands the new item to the
        ' model's SelectedProfile.
        Me.listProfiles.SelectedIndex = newIndex
    End Sub
    Private Sub UpdateDataStructureAddFilter(ByVal value As String)
        ' A null or empty value leaves wbData unchanged.
        If String.IsNullOrEmpty(value) Then
            Return
        End If

        UpdateDataStructure(value)
    End Sub

    ''' <summary>
    ''' Replaces the wbData document with the given text.
    ''' </summary>
    Private Sub UpdateDataStructure(ByVal value As String)

        'DEBUG
        Me.DataStructure = (value)


    End Sub

#End Region

#Region "UI.Options.Project"

    Private ReadOnly Property DataFilter() As String
        Get
            Return ""

        End Get
    End Property
#End Region

#End Region

#Region "UI.Handler"

    Private Sub NewProfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miNewProfile.Click, tsbNewProfile.Click, cmiNewProfile.Click
        ' Edits are committed first so they stay with the profile that was selected before the
        ' model creates a new one.
        Me.CommitEdits()

        Me.ViewModel.NewProfile()

        Me.tabEdit.SelectedTab = Me.tpGeneral
    End Sub

    Private Sub CloneProfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miCloneProfile.Click, tsbCloneProfile.Click, cmiCloneProfile.Click
        ' Edits are committed first so the clone is taken from the profile with its pending
        ' changes.
        Me.CommitEdits()

        Me.ViewModel.CloneProfile()

        Me.tabEdit.SelectedTab = Me.tpGeneral
    End Sub

    Private Sub Save_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miSave.Click, tsbSave.Click
        ' Pending page, name and parameter edits are written into the profile before it is saved.
        Me.CommitEdits()

        ' Mono runs the Save shortcut outside the window procedure, so a failed save is handed to
        ' Application.ThreadException here, as it is for a click.
        Try
            Me.ViewModel.Save()
        Catch ex As Exception
            Application.OnThreadException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unsaved changes are offered for saving; Cancel keeps the dialog open.
    ''' </summary>
    Private Sub ProfileConfigurationDialog_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' A close that is already cancelled is left alone. Edits are committed before
        ' ConfirmDiscard so it counts them as unsaved.
        If Me.ViewModel Is Nothing OrElse e.Cancel Then Exit Sub

        Me.CommitEdits()

        If Not Me.ViewModel.ConfirmDiscard() Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' The configuration pages and the parameter value write into the profile only when asked, so
    ''' the pending edits are written before the menu opens and Save is offered for them.
    ''' </summary>
    Private Sub mFile_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles mFile.DropDownOpening
        Me.CommitEdits()
        If Me.m_SelectedProfile Is Nothing Then Exit Sub

        ' Save is bound again so the item's state is read from the profile after the commit.
        Me.m_SaveProxy.Bind(Me.m_SelectedProfile, "Save")
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' The Save shortcut reaches only an enabled item, so the pages are written first here too.
        If keyData = Me.miSave.ShortcutKeys Then mFile_DropDownOpening(Me, EventArgs.Empty)

        ' The key still goes on to the base class, which fires the shortcut.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub miClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miClose.Click
        Me.Close()
    End Sub

    Private Sub DeleteProfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miDeleteProfile.Click, cmiDeleteProfile.Click
        Me.ViewModel.Delete()
    End Sub


    ''' <summary>
    ''' Every splitter move made by the user is saved at once.
    ''' </summary>
    Private Sub SplitterMoved(sender As Object, e As SplitterEventArgs) Handles splitMain.SplitterMoved
        'Ensure that the Values were Restored
        If m_Restoring OrElse Not Me.IsHandleCreated Then
            Exit Sub
        End If

        My.Settings.ProfileConfigurationSplitterDistance = Me.splitMain.SplitterDistance

        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Tag and Datastructure changes redraw the debug view, and every other name goes to
    ''' ProfileModelPropertyChanged; names are matched with their case here.
    ''' </summary>
    Private Sub m_SelectedProfile_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles m_SelectedProfile.PropertyChanged
        Select Case e.PropertyName
            Case "Tag"
                Me.UpdateXML()
            Case "Datastructure"

                Me.UpdateXML()
            Case Else

                Me.ProfileModelPropertyChanged(e.PropertyName)
        End Select
    End Sub
#End Region

#Region "Search"

    Private Sub txSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles txSearch.KeyDown
        If e.KeyCode = Keys.Return Then
            ' Enter sets the same filter that TextChanged has already set from the current text.
            Me.ViewModel.Filter = Me.txSearch.Text
        End If
    End Sub

    Private Sub txSearch_TextChanged(sender As Object, e As EventArgs) Handles txSearch.TextChanged
        Me.ViewModel.Filter = Me.txSearch.Text
    End Sub

    Private Sub cmdSearch_Click(sender As Object, e As EventArgs) Handles cmdSearch.Click
        ' The button only puts the cursor in the search box; the filter already follows the text.
        Search_Click(sender, e)
    End Sub

    Private Sub Search_Click(sender As Object, e As EventArgs) Handles miSearch.Click
        Me.txSearch.Focus()
    End Sub
#End Region

#Region "UI.Help"

    Private Sub miAbout_Click(sender As Object, e As EventArgs) Handles miAbout.Click
        Me.ViewModel.ShowAbout()
    End Sub
#End Region

#Region "UI.Refresh"

    Private Sub Refresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miRefresh.Click
        Me.ViewModel.Refresh()
    End Sub
#End Region

#Region "Events"

    Private Sub cmdStartDesigner_Click(sender As Object, e As EventArgs) Handles cmdStartDesigner.Click
        If Me.m_SelectedProfile IsNot Nothing Then
            Me.m_SelectedProfile.StartDataDesigner()
        End If
    End Sub

    Private Sub cmdStartFilterDesigner_Click(sender As Object, e As EventArgs) Handles cmdStartFilterDesigner.Click
        If Me.m_SelectedProfile IsNot Nothing Then
            Me.m_SelectedProfile.StartDataFilterDesigner()
        End If
    End Sub


#Region "UI.ShowDebug"
    Private Sub miShowDebug_CheckedChanged(sender As Object, e As EventArgs) Handles miShowDebug.CheckedChanged
        ' Changes during restore or before the handle exists are not saved; otherwise the choice
        ' is stored and the debug view redrawn.
        If m_Restoring OrElse Not Me.IsHandleCreated Then Exit Sub

        'Save
        My.Settings.ProfileConfigurationShowDebug = Me.miShowDebug.Checked

        My.Settings.Save()

        Me.UpdateXML()

    End Sub
#End Region

#Region "UI.SwitchFocus"

    Private Sub miSwitchFocus_Click(sender As Object, e As EventArgs) Handles miSwitchFocus.Click
        SwitchFocus(sender, e)
    End Sub

    ''' <summary>
    ''' With data, focus goes to the edit tabs. Otherwise focus goes to the list, and its first item
    ''' is selected, which passes that profile to the model through
    ''' listProfiles_SelectedIndexChanged.
    ''' </summary>
    Private Sub SwitchFocus(sender As Object, e As EventArgs)
        With ViewModel
            If .ContainsData Then
                Me.tabEdit.Focus()

                Exit Sub
            End If

            If Me.listProfiles.Items IsNot Nothing AndAlso Me.listProfiles.Items.Count > 0 Then
                Me.listProfiles.Focus()

                SelectProfileModelIndex(0)
            End If

        End With
    End Sub
#End Region

    Private Sub cmdShowDatastructure_Click(sender As Object, e As EventArgs) Handles cmdShowDatastructure.Click
        Me.ViewModel.ShowDataStructure()
    End Sub

    Private Sub cmdChooseExport_Click(sender As Object, e As EventArgs) Handles cmdChooseExport.Click
        Me.ViewModel.ShowChooseExport()
    End Sub

    Private Sub cmdChooseImport_Click(sender As Object, e As EventArgs) Handles cmdChooseImport.Click
        Me.ViewModel.ShowChooseImport()
    End Sub

    Private Sub cmdChooseFilter_Click(sender As Object, e As EventArgs) Handles cmdChooseFilter.Click
        Me.ViewModel.ShowChooseFilter()
    End Sub

    Private Sub tabEdit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabEdit.SelectedIndexChanged
        ' Switching to the debug tab redraws it.
        If Me.tabEdit.SelectedTab Is Me.tpDebug Then Me.UpdateXML()

        ' The parameter tab shows the values the configuration pages hold.
        If Me.tabEdit.SelectedTab Is Me.tpParameter AndAlso Me.m_SelectedProfile IsNot Nothing Then
            ' Pages are saved first so UpdateParameterDetails reads the values they hold.
            Me.SaveConfigurationPages()
            Me.UpdateParameterDetails()
        End If
    End Sub
#End Region

#Region "Adapter"
    ''' <summary>
    ''' Forwards StartDataDesigner to the wrapped model and does nothing when none is set or after
    ''' Dispose. Dispose drops the references to form and model, and later calls find disposedValue
    ''' set.
    ''' </summary>
    Private Class ProfileConfigurationModelAdapter
        Inherits ProfileConfigurationModel
        Implements IDisposable

        Private m_Form As ProfileConfigurationDialog

        Private m_Model As ProfileConfigurationModel

        Private disposedValue As Boolean

        Public Overrides Sub StartDataDesigner(ByVal designer As IDataDesigner)
            If m_Model IsNot Nothing Then
                m_Model.StartDataDesigner(designer)
            End If
        End Sub

        ''' <summary>
        ''' With disposing False nothing is cleared, but the object still counts as disposed
        ''' afterwards.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    m_Form = Nothing

                    m_Model = Nothing
                End If
            End If

            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)

            ' Finalization is skipped because the references have already been released.
            GC.SuppressFinalize(Me)
        End Sub
    End Class
#End Region
   
End Class

End Namespace
