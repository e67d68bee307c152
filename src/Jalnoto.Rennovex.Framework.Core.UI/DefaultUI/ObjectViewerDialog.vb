' Shows an object graph as a tree beside a property grid, so any object can be browsed in a modal
' dialog. ShowDialog sets a model and puts the object in a single root node. Each node for a
' non-simple value gets a placeholder child, and expanding the node replaces that child with the
' node's items or property values, so the graph is read only as far as the user opens it.
' Selecting a node puts its value in the property grid and the value text box. The search box
' looks for a case-insensitive substring in the texts of nodes already created, and the splitter
' position is saved and restored through the base form's settings.
Imports Jalnoto.Rennovex.Framework.Core.UI.Model
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

Namespace DefaultUI
''' <summary>
''' Very simply object viewer.
''' </summary>
Partial Public Class ObjectViewerDialog
    Inherits BaseForm
    Implements IObjectViewerDialog

    ''' <summary>
    ''' Dummy node to add to each node in order to create nice tree
    ''' </summary>
    Private Shared ReadOnly c_DummyNode As Object = New Object()

    ''' <summary>
    ''' Construct 
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Nothing when the base model is not an ObjectViewerDialogModel, since TryCast does not throw.
    ''' </summary>
    Private ReadOnly Property ViewModel() As ObjectViewerDialogModel
        Get
            Return TryCast(MyBase.Model, ObjectViewerDialogModel)
        End Get
    End Property

    Private Sub miShowAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miShowAll.Click
        ExpandAll()
    End Sub

    Private Sub miHideAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miHideAll.Click
        CollapseAll()
    End Sub

    Private Sub tvObject_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvObject.AfterSelect
        ' Visually show node checking
        CheckNodeState(tvObject.SelectedNode, False)

        ' Update the property grid
        SelectionChanged(tvObject.SelectedNode)
    End Sub

    ''' <summary>
    ''' Fills a node only on its first expansion, when its sole child is the placeholder matched by
    ''' reference; later expansions keep the nodes already built, so values are not read again and
    ''' the expanded state below stays.
    ''' </summary>
    Private Sub tvObject_BeforeExpand(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles tvObject.BeforeExpand
        If e.Node IsNot Nothing AndAlso e.Node.Nodes.Count = 1 AndAlso e.Node.Nodes(0).Tag Is c_DummyNode Then
            e.Node.Nodes.Clear()
            For Each n As TreeNode In BuildSubNodes(e.Node.Tag)
                e.Node.Nodes.Add(n)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The children of an object: the items of a list, else its readable properties. A property
    ''' that fails to read shows the exception message.
    ''' </summary>
    Private Shared Function BuildSubNodes(ByVal obj As Object) As List(Of TreeNode)
        Dim nodes As New List(Of TreeNode)
        ' Nothing and simple values have no children, which matches NewTreeNode giving them no
        ' placeholder.
        If obj Is Nothing OrElse IsSimple(obj) Then Return nodes

        ' Collections list their items instead of their properties; strings are IEnumerable but
        ' were already stopped as simple, so they are not split into characters.
        If TypeOf obj Is IEnumerable Then
            Dim i As Integer = 0
            For Each item As Object In CType(obj, IEnumerable)
                ' The label joins the index and the item's text, e.g. a list of "a" and "b" gives
                ' "[0] a" and "[1] b".
                nodes.Add(NewTreeNode(String.Format("[{0}] {1}", i, item), item))
                i += 1
            Next
            Return nodes
        End If

        For Each p As System.ComponentModel.PropertyDescriptor In System.ComponentModel.TypeDescriptor.GetProperties(obj)
            Dim value As Object
            Try
                value = p.GetValue(obj)
            Catch ex As Exception
                ' A throwing getter does not stop the listing: the inner exception's message, or
                ' the exception's own when there is none, becomes the value, and as a string it
                ' becomes a leaf.
                value = If(ex.InnerException, ex).Message
            End Try
            ' E.g. a property Count holding 3 gives "Count = 3"; the value itself is the Tag, so
            ' the property grid and further expansion work on it.
            nodes.Add(NewTreeNode(String.Format("{0} = {1}", p.Name, value), value))
        Next
        Return nodes
    End Function

    ''' <summary>
    ''' Values of these types are shown as leaves: they get no placeholder and BuildSubNodes lists
    ''' nothing for them.
    ''' </summary>
    Private Shared Function IsSimple(ByVal obj As Object) As Boolean
        Return obj.GetType().IsPrimitive OrElse obj.GetType().IsEnum OrElse TypeOf obj Is String OrElse TypeOf obj Is Decimal OrElse TypeOf obj Is Date OrElse TypeOf obj Is Guid
    End Function


    Private Sub splitMain_SplitterMoved(ByVal sender As Object, ByVal e As SplitterEventArgs) Handles splitMain.SplitterMoved
        ' Saved on each move and read back in RestoreSettings under the same key.
        SaveSetting("SplitterDistance", splitMain.SplitterDistance)
    End Sub

    Private Sub txSearch_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txSearch.KeyDown
        ' Enter runs the same search as the search button.
        If e.KeyCode = Keys.Enter Then
            SearchNext()
        End If
    End Sub

    Private Sub cmdSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSearch.Click
        SearchNext()
    End Sub

#Region "Implementation of IObjectViewerDialog"

    ''' <summary>
    ''' Show dialog and fill content with object's properties
    ''' </summary>
    ''' <param name="framework">Need for internationalization</param>
    ''' <param name="instance">Object to view</param>
    Public Overloads Sub ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window, _
                                    ByVal framework As RennovexFramework, _
                                    ByVal instance As Object) Implements IObjectViewerDialog.ShowDialog
        ' The model is set before the tree is filled and before the modal call, which does not
        ' return until the dialog is closed.
        Model = New ObjectViewerDialogModel(framework)

        ReloadObject(instance)

        ShowDialog(owner)
    End Sub

    Protected Overrides Sub RestoreSettings()
        MyBase.RestoreSettings()

        ' The current designer value is the default when nothing has been saved yet.
        splitMain.SplitterDistance = ReadSetting("SplitterDistance", splitMain.SplitterDistance)
    End Sub

    ''' <summary>
    ''' Override to prevent any data binding
    ''' </summary>
    Protected Overrides Sub ModelPropertyChanged(ByVal name As String)

    End Sub

    Private Sub ReloadObject(ByVal obj As Object)
        tvObject.Nodes.Clear()
        ' Clearing the grid as well keeps it from showing a value of the object being replaced.
        propGrid.SelectedObject = Nothing

        ' The root is labelled with the dialog's caption, and expanding it runs BeforeExpand, so
        ' the first level of children is built at once.
        Dim root As TreeNode = NewTreeNode(Me.Text, obj)
        tvObject.Nodes.Add(root)
        root.Expand()
    End Sub

    Private Shared Sub ReloadSubNodes(ByVal node As TreeNode)
        Debug.Assert(node IsNot Nothing)

        For Each child In CType(node.Tag, TreeNode).Nodes
            node.Nodes.Add(child)
        Next

        CType(node.Tag, TreeNode).Nodes.Clear()
    End Sub

    Private Shared Function NewTreeNode(ByVal name As String, ByVal obj As Object) As TreeNode
        Dim node As New TreeNode(name)
        node.Tag = obj
        ' The placeholder makes the tree draw an expand sign; its Tag is the shared marker object,
        ' which BeforeExpand checks by reference.
        If obj IsNot Nothing AndAlso Not IsSimple(obj) Then node.Nodes.Add(c_DummyNode.ToString()).Tag = c_DummyNode
        Return node
    End Function

    Private Sub SelectionChanged(ByVal node As TreeNode)

        If node IsNot Nothing Then
            propGrid.SelectedObject = node.Tag
            ' Convert.ToString gives an empty string for Nothing, so a null property value shows
            ' an empty box.
            txValue.Text = Convert.ToString(node.Tag)
        Else
            propGrid.SelectedObject = Nothing
            txValue.Text = String.Empty
        End If
    End Sub

    Private Sub CheckNodeState(ByVal node As TreeNode, ByVal recursive As Boolean)
        If recursive Then
            For Each n As TreeNode In node.Nodes
                CheckNodeState(n, True)
            Next
        End If
    End Sub

    Private Shared Sub UpdateNodeCount(ByVal node As TreeNode)
        If node IsNot Nothing AndAlso node.Tag IsNot Nothing Then
            If TypeOf node.Tag Is TreeNode Then
                ' Only nodes whose Tag is another TreeNode are relabelled, with that node's text
                ' and this node's child count, e.g. "Items (3)".
                node.Text = String.Format("{0} ({1})", CType(node.Tag, TreeNode).Text, node.Nodes.Count)
            End If
        End If
    End Sub

    Private Sub ExpandAll()
        ' BeginUpdate and EndUpdate stop the tree repainting for each node while all of them
        ' change state.
        tvObject.BeginUpdate()
        tvObject.ExpandAll()
        tvObject.EndUpdate()
    End Sub

    Private Sub CollapseAll()
        tvObject.BeginUpdate()
        tvObject.CollapseAll()
        tvObject.EndUpdate()
    End Sub

    ''' <summary>
    ''' Matches by reference, not equality, and only among nodes already created; values under
    ''' unopened nodes sit behind placeholders and are not found.
    ''' </summary>
    Private Sub SelectObject(ByVal obj As Object)
        For Each n As TreeNode In tvObject.Nodes
            If SelectObject(n, obj) Then
                Exit For
            End If
        Next
    End Sub

    Private Function SelectObject(ByVal node As TreeNode, ByVal obj As Object) As Boolean
        If node.Tag Is obj Then
            tvObject.SelectedNode = node
            Return True
        Else
            For Each n As TreeNode In node.Nodes
                If SelectObject(n, obj) Then
                    Exit For
                End If
            Next
        End If

        Return False
    End Function

    Private Sub SearchNext()
        Dim startFromNode As TreeNode
        Dim searchCriteria As String

        Dim oldNode As TreeNode = tvObject.SelectedNode
        Dim found As TreeNode

        ' Without watermark text the search goes on after the selected node; with it, the search
        ' restarts at the first root and returns the first match in depth-first order, ignoring
        ' the selection.
        If String.IsNullOrEmpty(txSearch.WatermarkText) Then
            startFromNode = tvObject.SelectedNode
            searchCriteria = txSearch.Text
            ' Without a selected node the search starts at the root, which is checked as well
            found = SearchNextNode(If(startFromNode, tvObject.Nodes(0)), searchCriteria, startFromNode IsNot Nothing)
        Else
            startFromNode = tvObject.Nodes(0)
            searchCriteria = txSearch.Text
            found = SearchNextChildNode(startFromNode, searchCriteria, False)
        End If

        ' Change selection if found
        If found IsNot Nothing Then
            tvObject.SelectedNode = found
        End If
        ' With no match the selection stays as it was; focusing the tree makes the selected node
        ' visible as selected.
        tvObject.Focus()
    End Sub

    ''' <summary>
    ''' Depth-first search. With ignoreCurrentNode the start node itself is skipped but its subtree
    ''' is still searched, and the search goes on with the nodes after it; calls with False stop
    ''' after their own subtree.
    ''' </summary>
    Private Shared Function SearchNextNode(ByVal currentNode As TreeNode, _
                                           ByVal criteria As String, _
                                           ByVal ignoreCurrentNode As Boolean) As TreeNode

        If currentNode IsNot Nothing OrElse ignoreCurrentNode Then

            If Not ignoreCurrentNode AndAlso IsMatch(currentNode, criteria) Then
                Return currentNode
            End If

            For Each n As TreeNode In currentNode.Nodes
                Dim res As TreeNode = SearchNextNode(n, criteria, False)
                If res IsNot Nothing Then
                    Return res
                End If
            Next

            ' A call with False stops here, so a wrapped search makes one pass over the whole tree
            ' and returns Nothing when nothing matches.
            If Not ignoreCurrentNode Then
                Return Nothing
            End If
        End If

        ' The next node is the next sibling of the node or of its nearest parent that has one, so
        ' the parent and the nodes before are not searched again.
        Dim parent As TreeNode = currentNode
        ' E.g. in Root{A{A1}, B} with A selected: A is skipped and A1 is checked, then A's next
        ' sibling B is checked and searched below; B has no next sibling and neither has Root, so
        ' the loop ends with Nothing and the search wraps.
        While parent IsNot Nothing AndAlso parent.NextNode Is Nothing
            parent = parent.Parent
        End While

        If parent IsNot Nothing Then
            If IsMatch(parent.NextNode, criteria) Then Return parent.NextNode
            Return SearchNextNode(parent.NextNode, criteria, True)
        End If

        ' The last node with no match after it wraps the search round to the first root.
        Return SearchNextNode(currentNode.TreeView.Nodes(0), criteria, False)
    End Function

    Private Shared Function SearchNextChildNode(ByVal currentNode As TreeNode, _
                                           ByVal criteria As String, _
                                           ByVal ignoreCurrentNode As Boolean) As TreeNode

        ' Plain depth-first search of one subtree, each node before its children, with no moving
        ' on to siblings and no wrapping.
        If Not ignoreCurrentNode AndAlso IsMatch(currentNode, criteria) Then
            Return currentNode
        End If

        For Each n As TreeNode In currentNode.Nodes
            Dim res As TreeNode = SearchNextChildNode(n, criteria, False)
            If res IsNot Nothing Then
                Return res
            End If
        Next

        Return Nothing
    End Function

    Private Shared Function IsMatch(ByVal node As TreeNode, ByVal criteria As String) As Boolean
        ' Besides its own text, a node whose Tag is a TreeNode also matches on that node's text.
        If IsMatch(criteria, node.Text) Then
            Return True
        End If

        If TypeOf node.Tag Is TreeNode AndAlso IsMatch(criteria, CType(node.Tag, TreeNode).Text) Then
            Return True
        End If

        Return False
    End Function

    Private Shared Function IsMatch(ByVal criteria As String, ByVal ParamArray toCheck() As String) As Boolean
        Dim i As Integer

        For i = 0 To toCheck.Length - 1
            ' Both sides are upper-cased, so this is a case-insensitive substring test; an empty
            ' criteria becomes "" and IndexOf of "" is 0, so every node matches and Enter on an
            ' empty box moves to the next node.
            If Check(toCheck(i)).IndexOf(Check(criteria)) >= 0 Then
                Return True
            End If
        Next i

        Return False
    End Function

    Private Shared Function Check(ByVal s As String) As String
        ' Nothing and empty both become "", so IsMatch needs no null checks; ToUpper uses the
        ' current culture.
        If String.IsNullOrEmpty(s) Then
            Return ""
        End If
        Return s.ToUpper
    End Function

#End Region
End Class
End Namespace
