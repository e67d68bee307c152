' Shows the plug-ins of one stack of a profile model in a bound list, and hosts the selected
' plug-in's configuration page in the detail group below it; Mode picks the communicator or the
' transformer stack. Assigning Model saves the shown page, rebinds the list and loads the page for
' the current selection. The model's PropertyChanged rebinds the list only when the key of the
' shown stack changes. The add, remove and move buttons write the shown page into the profile
' before changing the stack, then reselect an item, and the selection handler swaps the page.
' m_CurrentUI is the shared state: the page whose settings SaveConfiguration writes back.
Imports System.ComponentModel
Imports Jalnoto.Rennovex.Framework.Core
Imports Jalnoto.Rennovex.Framework.Core.Interfaces
Imports Jalnoto.Rennovex.Framework.Core.UI.Model

Namespace DefaultUI
  Partial Public Class PlugInListControl

    ''' <summary>
    ''' WithEvents attaches m_ProfileModel_PropertyChanged to whichever model is assigned, and
    ''' detaches it from the one replaced.
    ''' </summary>
    Private WithEvents m_ProfileModel As ProfileConfigurationModel
    Private m_EmptyTable As DataTable

    Public Enum PlugInType
      Transformer
      Communicator
    End Enum

    ''' <summary>
    ''' Defaults to Transformer, the enum's first value. Setting Mode only stores it; the list shows
    ''' the other stack after the next binding.
    ''' </summary>
    Private m_PlugInType As PlugInType

#Region " Public Events "

    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True)> _
    Public Shadows Event TextChanged As EventHandler
    Public Event SelectedIndexChanged As EventHandler
    Public Event SelectedValueChanged As EventHandler

    Public Event DetailTextChanged As EventHandler
    Public Event ProfileModelChanged As EventHandler


#End Region

#Region " Protected Methods - Override the following methods "

    Protected Overridable Sub OnSelectedIndexChanged(ByVal e As EventArgs)
      RaiseEvent SelectedIndexChanged(Me, e)
    End Sub

    Protected Overridable Sub OnSelectedValueChanged(ByVal e As EventArgs)
      RaiseEvent SelectedValueChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Mirrors the control's caption onto the list group before raising the shadowing TextChanged
    ''' event.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
      Me.groupList.Text = Me.Text
      RaiseEvent TextChanged(Me, e)
    End Sub

    Protected Overridable Sub OnDetailTextChanged(ByVal e As EventArgs)
      RaiseEvent DetailTextChanged(Me, e)

    End Sub

    Protected Overridable Sub OnProfileModelChanged(ByVal e As EventArgs)
      RaiseEvent ProfileModelChanged(Me, e)
    End Sub

#End Region

#Region " Public Properties "

    <Browsable(True), SettingsBindable(True), DefaultValue("Details"), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
     EditorBrowsable(EditorBrowsableState.Always), Bindable(True)> _
    Public Property DetailText() As String
      Get
        Return Me.groupDetail.Text
      End Get
      Set(ByVal value As String)
        ' DetailTextChanged is raised on every set, even with an unchanged value, so
        ' UpdateConfigurationUI can raise it twice per call.
        Me.groupDetail.Text = value
        OnDetailTextChanged(EventArgs.Empty)
      End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always), Bindable(True), Browsable(True), _
     DefaultValue("PlugIns"), SettingsBindable(True), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
      Get
        Return MyBase.Text
      End Get
      Set(ByVal value As String)
        MyBase.Text = value
      End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always), DefaultValue("PlugIns"), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Browsable(True)> _
    Public Overridable Property Mode() As PlugInType
      Get
        Return m_PlugInType
      End Get
      Set(ByVal value As PlugInType)
        m_PlugInType = value
      End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(True)> _
    Public Overridable Property SelectedIndex() As Integer
      Get
        Return Me.listItems.SelectedIndex
      End Get
      Set(ByVal value As Integer)
        Me.listItems.SelectedIndex = value
      End Set
    End Property

    <Bindable(True), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedItem() As Object
      Get
        Return Me.listItems.SelectedItem
      End Get
      Set(ByVal value As Object)
        Me.listItems.SelectedItem = value
      End Set
    End Property

    <Browsable(False), Bindable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overridable Property Model() As ProfileConfigurationModel
      Get
        Return m_ProfileModel
      End Get
      Set(ByVal value As ProfileConfigurationModel)
        ' Saving comes first so the old profile receives the shown page's edits. Clearing
        ' m_CurrentUI then stops UpdateConfigurationUI from saving that page into the new profile.
        ' It also defeats its same-page shortcut, so the page is reloaded from the new profile.
        Me.SaveConfiguration()
        m_CurrentUI = Nothing
        m_ProfileModel = value
        Me.InitializeBindings()
        Me.UpdateConfigurationUI()
        OnProfileModelChanged(EventArgs.Empty)
      End Set
    End Property

    Protected Overridable ReadOnly Property PlugInList() As IList(Of IConfigurablePlugIn)
      Get
        ' Without a model there is no list, and every caller treats Nothing as empty.
        If Me.m_ProfileModel Is Nothing Then
          Return Nothing
        End If

        If Me.Mode = PlugInType.Communicator Then
          Return Me.m_ProfileModel.CommunicatorStackModel.PlugIns
        Else
          Return Me.m_ProfileModel.TransformerStackModel.PlugIns
        End If
      End Get
    End Property

#End Region

#Region " Click Events "

    Private Sub PlugInListControl_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
      ' The filling list is docked after the buttons above and below it.
      Me.listItems.BringToFront()
    End Sub

    Private Sub listItems_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
      ' Raises SelectedIndexChanged for any Up or Down key, whether or not the selection actually
      ' moves.
      If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
        OnSelectedIndexChanged(EventArgs.Empty)
      End If
    End Sub

    Private Sub listItems_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listItems.SelectedIndexChanged
      ' The page is swapped before the event is raised, so handlers already see the new
      ' SelectedPlugIn and its page.
      Me.UpdateConfigurationUI()
      OnSelectedIndexChanged(EventArgs.Empty)
    End Sub

    Private Sub listItems_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listItems.SelectedValueChanged
      OnSelectedValueChanged(EventArgs.Empty)
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
      If Me.m_ProfileModel Is Nothing Then Exit Sub

      Dim stack As PlugInStackModel = Me.StackModel
      ' The chooser lists the plug-ins of the stack's interface; a lone one is taken directly.
      Dim plugIn As IConfigurablePlugIn = TryCast(ProfileConfigurationModel.ChoosePlugIn(Me.FindForm(), stack.PlugInType), IConfigurablePlugIn)
      If plugIn Is Nothing Then Exit Sub

      Me.SaveConfiguration()
      stack.Add(plugIn)
      ' Selecting the last row targets the appended plug-in, and the selection handler then loads
      ' its page.
      Me.SelectedIndex = Me.listItems.Items.Count - 1
    End Sub

    ''' <summary>
    ''' Unlike PlugInList this does not check for a model, so callers must do that first.
    ''' </summary>
    Private ReadOnly Property StackModel() As PlugInStackModel
      Get
        If Me.Mode = PlugInType.Communicator Then
          Return Me.m_ProfileModel.CommunicatorStackModel
        Else
          Return Me.m_ProfileModel.TransformerStackModel
        End If
      End Get
    End Property

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
      If Me.m_ProfileModel Is Nothing OrElse Me.SelectedIndex < 0 Then Exit Sub
      ' The position is kept before the stack changes, because rebinding the list can change
      ' SelectedIndex.
      Dim index As Integer = Me.SelectedIndex
      Me.SaveConfiguration()
      ' The page belongs to the plug-in being removed, so it must not be saved again when the
      ' selection changes.
      m_CurrentUI = Nothing

      If Me.Mode = PlugInType.Communicator Then
        ' Reached only with an assigned model and a selected item (checked above).
        Me.m_ProfileModel.CommunicatorStackModel.RemoveAt(Me.SelectedIndex)
      Else
        Me.m_ProfileModel.TransformerStackModel.RemoveAt(Me.SelectedIndex)
      End If

      ' Keeps the selection at the same position, clamped to the new end. Removing index 2 of
      ' three rows leaves two, and Math.Min(2, 1) selects row 1.
      If Me.listItems.Items.Count > 0 Then Me.SelectedIndex = Math.Min(index, Me.listItems.Items.Count - 1)
    End Sub

#End Region

#Region " TextChanged and SelectedIndexChanged Events "

    Private Sub m_ProfileModel_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles m_ProfileModel.PropertyChanged
      Me.ModelPropertyChanged(e.PropertyName)
    End Sub

#End Region

#Region " Move Events "

    Private Sub cmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUp.Click
      ' Index 0 cannot move up, and -1 means nothing is selected.
      If Me.m_ProfileModel Is Nothing OrElse Me.SelectedIndex < 1 Then Exit Sub
      Dim index As Integer = Me.SelectedIndex
      Me.SaveConfiguration()

      If Me.Mode = PlugInType.Communicator Then
        Me.m_ProfileModel.CommunicatorStackModel.MoveUpAt(Me.SelectedIndex)
      Else
        Me.m_ProfileModel.TransformerStackModel.MoveUpAt(Me.SelectedIndex)
      End If

      ' The selection follows the moved plug-in: an item at 3 moves to 2 and row 2 is selected.
      Me.SelectedIndex = index - 1
    End Sub

    Private Sub cmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDown.Click
      ' The last row cannot move down. With three rows, index 2 exits here.
      If Me.m_ProfileModel Is Nothing OrElse Me.SelectedIndex < 0 OrElse Me.SelectedIndex >= Me.listItems.Items.Count - 1 Then Exit Sub
      Dim index As Integer = Me.SelectedIndex
      Me.SaveConfiguration()

      If Me.Mode = PlugInType.Communicator Then
        Me.m_ProfileModel.CommunicatorStackModel.MoveDownAt(Me.SelectedIndex)
      Else
        Me.m_ProfileModel.TransformerStackModel.MoveDownAt(Me.SelectedIndex)
      End If

      Me.SelectedIndex = index + 1
    End Sub

#End Region

#Region " Protected Methods "

    Protected Overridable Sub InitializeBindings()

      Me.listItems.DataSource = BuildPlugInTable(Me.PlugInList)
      Me.listItems.DisplayMember = "Name"
      Me.listItems.ValueMember = "Identifier"

    End Sub

    ''' <summary>
    ''' Unlike InitializeBindings this also refreshes the page itself; the Model setter does that
    ''' step separately.
    ''' </summary>
    Protected Overridable Sub UpdateBindings()

      Me.listItems.DataSource = BuildPlugInTable(Me.PlugInList)
      Me.listItems.DisplayMember = "Name"
      Me.listItems.ValueMember = "Identifier"

      Me.UpdateConfigurationUI()

    End Sub

    Protected Overridable Function BuildPlugInTable(ByVal list As IList(Of IConfigurablePlugIn)) As DataView

      '' We want to list all the plugIns that need to be configured; 
      '' and need to know the name and any other pertinent information
      '' for display to the user (and for sorting)

      If list Is Nothing Then
        ' UpdateConfigurationUI then finds no selected plug-in, so it saves and removes any shown
        ' page and hides the detail group.
        Me.listItems.DataSource = Nothing
        Me.groupDetail.Text = "Selected PlugIn Details"
        Me.UpdateConfigurationUI()
        Return Nothing
      End If

      '' Here we need to set it up so that each Tag is the current
      '' IConfigurablePlugIn object so we can access it later for
      '' there specific details and configuration

      Dim plugInTable As New DataTable
      With plugInTable
        ' Without a type this column holds strings, so the hash code is stored as text and serves
        ' as the list's value.
        .Columns.Add("Identifier")
        .Columns.Add("Name")
        .Columns.Add("PlugIn", GetType(IConfigurablePlugIn))

        Dim name As String
        For Each plugIn As IConfigurablePlugIn In list
          If TypeOf plugIn Is IPlugInInfo Then
            ' list comes from PlugInList, which is non-null only when a model is assigned, so
            ' m_ProfileModel is available here.
            name = Me.m_ProfileModel.PlugInService.PlugInManager.GetUserName(CType(plugIn, IPlugInInfo))
          Else
            name = plugIn.GetType().Name
          End If

          .Rows.Add(plugIn.GetHashCode(), name, plugIn)

        Next

      End With

      ' The view wraps a copy of the table in model order, so the list shows plug-ins in the order
      ' they run. Later changes to the model do not reach it until the list is bound again.
      Return New DataView(plugInTable.Copy(), Nothing, Nothing, DataViewRowState.CurrentRows)

    End Function

    ''' <summary>
    ''' Reached on every selection change and rebind, so it must cope with no model, no selection
    ''' and plug-ins that have no page.
    ''' </summary>
    Protected Overridable Sub UpdateConfigurationUI()

      Me.DetailText = "Plug-In Details"

      ' The configuration page of the selected plug-in is shown below the list; the page shown
      ' before writes its settings into the profile first.
      Dim plugIn As IConfigurablePlugIn = Me.SelectedPlugIn
      Dim page As Control = Nothing
      If plugIn IsNot Nothing Then page = TryCast(plugIn.ConfigurationUI, Control)
      ' The same page already shown is left in place with its unsaved edits, and only the caption
      ' is refreshed; reloading would overwrite the edits from the profile.
      If page IsNot Nothing AndAlso m_CurrentUI Is plugIn.ConfigurationUI AndAlso Me.groupDetail.Controls.Contains(page) Then Me.DetailText = plugIn.Name : Exit Sub

      Me.SaveConfiguration()
      m_CurrentUI = Nothing
      Me.groupDetail.Controls.Clear()

      If page Is Nothing Then
        Me.groupDetail.Visible = False
        Exit Sub
      End If

      m_CurrentUI = plugIn.ConfigurationUI
      m_CurrentUI.ReadConfiguration(Me.m_ProfileModel.Profile)
      Me.DetailText = plugIn.Name
      ' The page's height is read before Fill docking resizes it. The extra 20 leaves room for the
      ' group's caption and border, so a 200-high page gives a 220-high group.
      Dim height As Integer = page.Height
      page.Dock = DockStyle.Fill
      Me.groupDetail.Controls.Add(page)
      Me.groupDetail.Height = height + 20
      Me.groupDetail.Visible = True
    End Sub

    ''' <summary>
    ''' Set Nothing whenever the shown page must not be written back: on a model swap, a removal or
    ''' a rebind of the stack.
    ''' </summary>
    Private m_CurrentUI As IConfigurationUI

    ''' <summary>
    ''' The selected plug-in, in the order of the profile.
    ''' </summary>
    Public ReadOnly Property SelectedPlugIn() As IConfigurablePlugIn
      Get
        Dim list As IList(Of IConfigurablePlugIn) = Me.PlugInList
        ' Indexes the model's list directly, relying on the bound view keeping model order. An
        ' index past the end, for example from a list not yet rebound, gives Nothing.
        If list Is Nothing OrElse Me.SelectedIndex < 0 OrElse Me.SelectedIndex >= list.Count Then Return Nothing
        Return list(Me.SelectedIndex)
      End Get
    End Property

    ''' <summary>
    ''' Writes the shown configuration page into the profile.
    ''' </summary>
    Public Sub SaveConfiguration()
      ' Without a shown page or a model there is nothing to write and nowhere to write it.
      If m_CurrentUI Is Nothing OrElse Me.m_ProfileModel Is Nothing Then Exit Sub
      m_CurrentUI.SaveConfiguration(Me.m_ProfileModel.Profile)
    End Sub

    Protected Overridable Sub ModelPropertyChanged(ByVal propertyName As String)
      ' Only the stack this list shows is rebound.
      If (Me.Mode = PlugInType.Communicator AndAlso propertyName = ProfileConfiguration.c_KeyCommunicators) OrElse _
         (Me.Mode = PlugInType.Transformer AndAlso propertyName = ProfileConfiguration.c_KeyTransformers) Then
        ' The page may belong to a moved or removed plug-in, so it is dropped unsaved and reloaded
        ' from the profile. The buttons have already saved it before changing the stack.
        m_CurrentUI = Nothing
        Me.UpdateBindings()
      End If
    End Sub

#End Region

End Class

End Namespace
