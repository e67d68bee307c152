' Lets the user pick one plug-in from a list view and returns it from a modal ShowDialog. Both
' ShowDialog overloads fill the view through InitializeList, which rejects lists with fewer than
' two entries, groups items by category and registers one image per plug-in type. The form is then
' shown, and on OK the plug-in stored in the first selected item's Tag is returned.
Imports Jalnoto.Rennovex.Framework.Core.Interfaces
Namespace DefaultUI
Public Class PlugInChooserDialog
    Implements IPlugInChooserDialog

    ''' <summary>
    ''' Reads back the plug-in that AddItem stored in the Tag; when several items are selected only
    ''' the first counts, and when none is selected it yields Nothing.
    ''' </summary>
    Private ReadOnly Property SelectedPlugIn() As IPlugIn
        Get
            If viewPlugIns.SelectedItems Is Nothing OrElse viewPlugIns.SelectedItems.Count = 0 Then Return Nothing
            Return DirectCast(viewPlugIns.SelectedItems(0).Tag, IPlugIn)
        End Get
    End Property

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Setting DialogResult closes the modal form, so the ShowDialog overloads below then read
        ' the selection.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub viewPlugIns_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewPlugIns.DoubleClick
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub viewPlugIns_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewPlugIns.SelectedIndexChanged
        ' Runs on each selection change, so the description and the OK button follow the current
        ' selection.
        UpdateDetails()
        CheckButtonState()
    End Sub

    Private Sub tsbAlphabetical_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbAlphabetical.Click
        ' The two toolbar buttons act as a pair: one is checked and the other cleared before
        ' UpdateGrouping reads them.
        tsbAlphabetical.Checked = True
        tsbByCompany.Checked = False
        UpdateGrouping()
    End Sub

    Private Sub tsbByCompany_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbByCompany.Click
        tsbAlphabetical.Checked = False
        tsbByCompany.Checked = True
        UpdateGrouping()
    End Sub

    Private Sub PlugInChooserDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        viewPlugIns.LargeImageList = ilListView
        viewPlugIns.SmallImageList = ilListView
        UpdateDetails()
        CheckButtonState()
        UpdateGrouping()
    End Sub

    Public Overloads Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window, ByVal plugInType As System.Type) As Interfaces.IPlugIn Implements Interfaces.IPlugInChooserDialog.ShowDialog
        ' InitializeList runs before the form is shown, so an empty or single-entry result from
        ' the factory throws here and no dialog appears.
        InitializeList(PlugInFactory.Singleton.GetPlugIns(plugInType))
        If ShowDialog(owner) <> System.Windows.Forms.DialogResult.OK Then
            Return Nothing
        Else
            Return SelectedPlugIn
        End If
    End Function

    Public Overloads Function ShowDialog(Of T)(ByVal owner As System.Windows.Forms.IWin32Window, ByVal plugIns As System.Collections.Generic.IList(Of T)) As T Implements Interfaces.IPlugInChooserDialog.ShowDialog
        InitializeList(plugIns)
        If ShowDialog(owner) <> System.Windows.Forms.DialogResult.OK Then
            Return Nothing
        Else
            ' The Tag holds one element of plugIns, so casting it back to T returns that same
            ' element.
            Return DirectCast(SelectedPlugIn, T)
        End If
    End Function

    ''' <summary>
    ''' The view shows the given list only: the items of an earlier call are removed first. Then the
    ''' loop counts list.Count, so 3 plug-ins give NbPlugIns = 3.
    ''' </summary>
    Private Sub InitializeList(Of T)(ByVal list As System.Collections.Generic.IList(Of T))
        Dim NbPlugIns As Integer = 0, startItem As Integer
        'Si on a déjà des éléments
        If viewPlugIns.Items.Count > 0 Then
            ' Shown again: the items of the earlier call give way to the given list
            viewPlugIns.Items.Clear()
            startItem = 0
        Else
            'La ListView est vide,
            'nous démarrons l'ajout du premier élément
            startItem = 0
        End If

        'Pour tous les éléments à ajouter
        While startItem < list.Count
            'On incrémente le compteur de plugins
            NbPlugIns += 1
            startItem += 1
        End While

        ' Only lists with two or more plug-ins are shown: a count of 0 throws
        ' IndexOutOfRangeException and a count of 1 throws ArgumentException, both before any item
        ' is added.
        If NbPlugIns = 0 Then
            Throw New IndexOutOfRangeException("No plugins exist in the list, or do you meet to select at least one plugin.")
        ElseIf NbPlugIns = 1 Then
            Throw New ArgumentException("A single plugin is available, and so the selectionis direct ! (no, I lie, you will have to instruct this case by yourself O:) )")
        End If

        'Une fois que nous avons vérifié avec ces quelques tests si il y a un plugin au-moins approprié, on va l'ajouter
        Dim grp As ListViewGroup = Nothing
        ' Each element is converted to IPlugIn here, so an element whose type does not implement
        ' it fails at runtime.
        For Each plugIn As IPlugIn In list
            grp = CheckGroup(plugIn)
            AddItem(plugIn, grp)
            ' Images are keyed by platform type, so plug-ins of the same type share the image of
            ' the first one added.
            If Not ilListView.Images.ContainsKey(ImageKeyFromType(plugIn.GetPlatformType)) Then
                ilListView.Images.Add(ImageKeyFromType(plugIn.GetPlatformType), plugIn.ImageRepresentation)
            End If
        Next
        UpdateGrouping()
    End Sub
    Private Function CheckGroup(ByVal plugin As IPlugIn) As ListViewGroup
        Dim grp As ListViewGroup = Nothing
        Dim key As String = plugin.Category.ToString

        ' Groups are looked up by the category's string form, so all plug-ins of one category end
        ' up in a single group, whose header is CategoryName when it is set.
        grp = viewPlugIns.Groups(key)
        If grp Is Nothing Then
            'S'il ne s'agit pas d'un plugin externe
            If plugin.CategoryName Is Nothing Then
                grp = viewPlugIns.Groups.Add(key, key)
            Else
                grp = viewPlugIns.Groups.Add(key, plugin.CategoryName)
            End If
        End If


        Return grp
    End Function

    Private Sub AddItem(ByVal plugin As IPlugIn, ByVal group As ListViewGroup)
        Dim item As ListViewItem = viewPlugIns.Items.Add(plugin.HumanName, ImageKeyFromType(plugin.GetPlatformType))
        item.Tag = plugin
        item.Group = group
    End Sub

    Private Shared Function ImageKeyFromType(ByVal t As System.Type) As String
        ' Appending the assembly's full name gives two types with the same full name from
        ' different assemblies separate image keys.
        Return t.FullName & "." & t.Assembly.FullName
    End Function

    Private Sub CheckButtonState()
        ' OK is enabled only while an item is selected, but a double-click sets OK directly.
        cmdOK.Enabled = (viewPlugIns.SelectedItems.Count > 0)
    End Sub

    Private Sub UpdateDetails()
        If SelectedPlugIn Is Nothing Then
            txDescription.Text = "No plug selected"
        Else
            txDescription.Text = SelectedPlugIn.Description
        End If
    End Sub

    Private Sub UpdateGrouping()
        Dim selectedMenu As ToolStripButton = Nothing
        If tsbAlphabetical.Checked Then
            selectedMenu = tsbAlphabetical
        Else
            ' When neither button is checked, by-company is forced on, which makes the tile layout
            ' the default.
            tsbByCompany.Checked = True
            selectedMenu = tsbByCompany
        End If

        If selectedMenu Is tsbAlphabetical Then
            ' Alphabetical mode shows a plain list sorted ascending by item text, while the other
            ' mode switches to tiles and leaves the sort settings as they are.
            viewPlugIns.View = View.List
            viewPlugIns.Sorting = SortOrder.Ascending
            viewPlugIns.Sort()
        Else
            viewPlugIns.View = View.Tile
        End If
    End Sub


End Class
End Namespace
