Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core.UI.Model
Imports System.IO
Imports Jalnoto.Rennovex.Framework.Core.Translators

Namespace DefaultUI
Public Class ArchiveViewerDialog
    Inherits BaseForm
    Implements Interfaces.IArchiveViewerDialog

#Region "Properties and fields"
    ''' <summary>
    ''' Set only inside SearchNext and cleared before it returns. While it is False, a search skips
    ''' the selected node itself, so repeated searches move forward.
    ''' </summary>
    Private m_SuspendRefresh As Boolean
    ''' <summary>
    ''' Model is Nothing until ShowDialog assigns it, and DirectCast passes that through, so code
    ''' that can run earlier checks for Nothing.
    ''' </summary>
    Private ReadOnly Property ViewModel() As ArchiveViewerDialogModel
        Get
            Return DirectCast(Model, ArchiveViewerDialogModel)
        End Get
    End Property

    ''' <summary>
    ''' The result is "&lt;temp&gt;RennovexFramework\&lt;assembly full name&gt;ArchiveViewer\", built
    ''' from Path.GetTempPath. The assembly full name, with its commas and spaces, and the word
    ''' ArchiveViewer form one directory name.
    ''' </summary>
    Private ReadOnly Property TempPath() As String
        Get
            Dim WORKING_PATH As String = Path.GetTempPath
            If Not WORKING_PATH.EndsWith(Path.DirectorySeparatorChar) Then WORKING_PATH &= Path.DirectorySeparatorChar
            Return String.Format("{0}RennovexFramework{1}{2}ArchiveViewer{1}", Path.GetTempPath, Path.DirectorySeparatorChar, GetType(ArchiveViewerDialog).Assembly.FullName)
        End Get
    End Property

    Private Property LastFile() As String
        Get
            Return ViewModel.LastFile
        End Get
        Set(ByVal value As String)
            ViewModel.LastFile = value
        End Set
    End Property

#End Region

#Region "Events Handler"

    ''' <summary>
    ''' The preview file is deleted before LastFile is written to settings, while the model still
    ''' holds the file name.
    ''' </summary>
    Private Sub ArchiveViewerDialog_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        DeleteBrowserDocument()
        My.Settings.Item("ArchiveViewer_LastFile") = LastFile
    End Sub

    ''' <summary>
    ''' With no archive path yet, the file chooser opens as soon as the form loads.
    ''' </summary>
    Private Sub ArchiveViewerDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RestoreSettings()

        If txArchive.Text.Equals(String.Empty) Then cmdChoose_Click(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Assigning txArchive.Text raises txArchive_TextChanged synchronously, so the create-archive
    ''' prompt runs while ChoosingNewArchive is still True. The old preview file is deleted before
    ''' the new path is set.
    ''' </summary>
    Private Sub cmdChoose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChoose.Click
        ViewModel.ChoosingNewArchive = True

        If txArchive.Text <> String.Empty Then ofdArchive.InitialDirectory = txArchive.Text

        If Not ofdArchive.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Exit Sub

        Cursor = Cursors.WaitCursor
        ofdArchive.Dispose()
        DeleteBrowserDocument()
        txArchive.Text = System.IO.Path.GetFullPath(ofdArchive.FileName)

        Cursor = Cursors.Default

        ViewModel.ChoosingNewArchive = False
    End Sub

    ''' <summary>
    ''' Any path that is not an existing file leads to the create prompt, including one
    ''' IsValidArchive rejects as malformed. A Cancel from CreateArchive is silent. Any result other
    ''' than OK or Cancel is reported as a failure.
    ''' </summary>
    Private Sub txArchive_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txArchive.TextChanged
        If Not IsValidArchive(txArchive.Text) Then
            Dim question As String = String.Format(My.Resources.DoesNotExistToCreate, txArchive.Text)
            If MessageBox.Show(Me, question, My.Resources.NotExist, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                Select Case Interfaces.IArchiveViewerDialog.CreateArchive(Me, ViewModel.PluginHost, txArchive.Text)
                    Case Windows.Forms.DialogResult.OK
                        ViewModel.Name = ViewModel.Archive.Name()
                        MessageBox.Show(Me, My.Resources.SuccessfulCreation, My.Resources.Success, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Case Windows.Forms.DialogResult.Cancel
                    Case Else
                        MessageBox.Show(Me, My.Resources.FailedCreatingArchive, My.Resources.[Error], MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                End Select
            End If
        End If

        If Not cmdChoose.Enabled Then cmdChoose.Enabled = True
    End Sub

    Private Sub tvArchive_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvArchive.AfterSelect
        SelectionChanged(e.Node)
    End Sub

    Private Sub miShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miShowAll.Click
        ExpandAll()
    End Sub

    Private Sub miHideAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miHideAll.Click
        CollapseAll()
    End Sub

    Private Sub miSort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSort.Click
        miSort.Checked = Not miSort.Checked
        tvArchive.Sorted = miSort.Checked
    End Sub

    ''' <summary>
    ''' The grid reloads only when the row count differs from the grid's, so choosing another table
    ''' of the same length leaves the grid unchanged.
    ''' </summary>
    Private Sub cbTable_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbTable.SelectedIndexChanged
        If cbTable.SelectedItem IsNot Nothing AndAlso CType(cbTable.SelectedItem, DataTable).Rows.Count <> gridData.Rows.Count Then
            Me.Cursor = Cursors.WaitCursor
            SetDataTable(CType(cbTable.SelectedItem, DataTable))
            Me.Cursor = Cursors.Arrow
        End If
    End Sub

    ''' <summary>
    ''' In virtual mode this fires for each cell painted. Headers already numbered are skipped, so
    ''' each row is numbered once.
    ''' </summary>
    Private Sub gridData_CellValueNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValueEventArgs) Handles gridData.CellValueNeeded
        UpdateRowNumbers(gridData)
    End Sub

    ''' <summary>
    ''' The generated HTML is written to the file named by ViewModel.Name, relative to the current
    ''' directory, replacing any earlier one. DeleteBrowserDocument removes that same file.
    ''' </summary>
    Private Sub splitMain_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splitMain.SplitterMoved
        Dim xmlDoc As Xml.XmlDocument = TryCast(CObj(wbData.Document), Xml.XmlDocument)

        If xmlDoc IsNot Nothing AndAlso xmlDoc.DocumentElement IsNot Nothing AndAlso ViewModel.Options.ViewModelXslt.OuterXml = xmlDoc.OuterXml() Then Exit Sub

        ''CREATE browser view - this uses xslt codebehind 
        Dim dataSet = New ArchiveToXslt(ViewModel.Entry.DataSet, ViewModel.Options.ViewModelXslt).GetDataHtml()

        Dim s As String = dataSet
        ''POPULATE THE BROWSER FILE
        Dim tips As IO.StreamWriter = IO.File.CreateText(ViewModel.Name)
        tips.Write(dataSet)
        tips.Close()
        wbData.Navigate(System.IO.Path.GetFullPath(ViewModel.Name))

        Application.DoEvents()
    End Sub

    Private Sub miRearrange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRearrange.Click
        With New PropertiesForm
            .DataContext = ViewModel.Options
            If Not .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Exit Sub
        End With
    End Sub

    Private Sub refViewer_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles refViewer.DoubleClick
        ViewModel.LoadEntry(refViewer.SelectedReference)
        SelectObject(refViewer.SelectedReference)
    End Sub

    ''' <summary>
    ''' SuppressKeyPress keeps the Enter key from reaching the text box after the search runs.
    ''' </summary>
    Private Sub txSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txSearch.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                cmdSearch.PerformClick()
                e.Handled = True
                e.SuppressKeyPress = True
        End Select
    End Sub

    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        SearchNext()
    End Sub

    ''' <summary>
    ''' Both buttons share this handler. ViewXslt is True whenever rbOriginal is unchecked.
    ''' </summary>
    Private Sub rb_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbOriginal.CheckedChanged, rbXSLT.CheckedChanged
        ViewModel.Options.ViewXslt = Not rbOriginal.Checked
    End Sub

    ''' <summary>
    ''' Each checkbox's Tag must hold the exact name of an Options_Fields member. Enum.Parse throws
    ''' on any other value, and a missing Tag fails at ToString.
    ''' </summary>
    Private Sub ck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckFriendlyName.CheckedChanged, ckName.CheckedChanged, ckRennovexId.CheckedChanged, ckPattern.CheckedChanged, ckDataType.CheckedChanged, ckFlags.CheckedChanged
        ViewModel.Options(System.Enum.Parse(GetType(Options_Fields), DirectCast(sender, Control).Tag.ToString)) = DirectCast(sender, CheckBox).Checked
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' The model has to be assigned before the base ShowDialog raises Load, which reads ViewModel
    ''' and may open the file chooser.
    ''' </summary>
    Public Overloads Sub ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window, ByVal framework As RennovexFramework, ByVal arch As Archive) Implements Interfaces.IArchiveViewerDialog.ShowDialog
        Model = New ArchiveViewerDialogModel(framework, arch, Me.TempPath())
        MyBase.ShowDialog(owner)
    End Sub

#End Region

#Region "Private Methods"

    Private Sub InitBindings()
        ck_CheckedChanged(ckFriendlyName, Nothing)
        ck_CheckedChanged(ckName, Nothing)
        ck_CheckedChanged(ckRennovexId, Nothing)
        ck_CheckedChanged(ckPattern, Nothing)
        ck_CheckedChanged(ckDataType, Nothing)
        ck_CheckedChanged(ckFlags, Nothing)
        rb_CheckedChanged(rbOriginal, Nothing)
        rb_CheckedChanged(rbXSLT, Nothing)
    End Sub

    ''' <summary>
    ''' The Untitled resource is formatted with no arguments, so it must not contain placeholders.
    ''' The setting itself must exist and not be Nothing, since Equals is called on it.
    ''' </summary>
    Protected Overrides Sub RestoreSettings()
        MyBase.RestoreSettings()
        If CType(My.Settings.Item("ArchiveViewer_LastFile"), String).Equals(String.Empty) Then
            LastFile = String.Format(My.Resources.Untitled)
        Else
            LastFile = CType(My.Settings.Item("ArchiveViewer_LastFile"), String)
        End If
    End Sub

    ''' <summary>
    ''' Only the file name part is shown: "C:\data\a.smx" gives "a.smx - " followed by the title
    ''' resource.
    ''' </summary>
    Protected Overrides Sub ModelPropertyChanged(ByVal name As String)
        Select Case name
            Case "LastFile"
                Text = String.Format("{0} - {1}", System.IO.Path.GetFileName(LastFile), My.Resources.ArchiveViewerDialog_Title)
        End Select
    End Sub

    ''' <summary>
    ''' In virtual mode the grid holds only a row count. No columns or values are taken from dt
    ''' here.
    ''' </summary>
    Private Sub SetDataTable(ByVal dt As DataTable)
        gridData.SuspendLayout()

        ''Configure the details DataGridView so that its columns automatically
        ''adjust their widths when the data changes.
        gridData.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedColumns

        ''Set the selected row count header of a DataGrid.
        gridData.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        ResizeNumberedRowHeader()
        gridData.AllowUserToOrderColumns = True

        gridData.VirtualMode = True

        gridData.RowCount = dt.Rows.Count

        gridData.ClearSelection()

        gridData.ResumeLayout()
    End Sub

    Private Sub ResizeNumberedRowHeader()
        ResizeNumberedRowHeader(gridData)
    End Sub

    ''' <summary>
    ''' The width fits the text of Rows.Count + 1 plus 40 pixels: with 99 rows, "100" is measured.
    ''' </summary>
    Private Shared Sub ResizeNumberedRowHeader(ByVal grid As DataGridView)
        Dim ret As Size = TextRenderer.MeasureText((grid.Rows.Count + 1).ToString, grid.Font)
        grid.RowHeadersWidth = ret.Width + 40
    End Sub

    ''' <summary>
    ''' Only existence is checked. Paths with invalid characters or an unsupported format count as
    ''' not valid rather than throwing.
    ''' </summary>
    Private Shared Function IsValidArchive(ByVal file As String) As Boolean
        Try
            Return Not String.IsNullOrEmpty(file) AndAlso System.IO.File.Exists(System.IO.Path.GetFullPath(file))
        Catch ae As ArgumentException
            Return False
        Catch sne As System.NotSupportedException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The root node is created only when the tree is empty. Later calls keep its text and tag and
    ''' rebuild only its children. Tables, relations and entries must be loaded in this order.
    ''' </summary>
    Private Sub ReloadArchive(ByVal arch As Archive)
        ''REBUILD ENTIRE TREE
        If tvArchive.Nodes.Count = 0 Then
            Dim fileNode As New TreeNode(System.IO.Path.GetFileName(arch.File.FullName))
            fileNode.Tag = arch
            fileNode.ImageKey = "collection"
            tvArchive.Nodes.Add(fileNode)
        End If

        Dim node As TreeNode = tvArchive.Nodes.Item(0)
        node.Nodes.Clear()

        ReloadTables(arch, node)

        ReloadRelations(arch, node)

        ReloadEntries(arch, node)
    End Sub

    ''' <summary>
    ''' The Tag first holds the enum value for the entry lookup and is then replaced by its name.
    ''' Each row becomes a child with column 0 as text and REFERENCE_ID as an Integer tag. A DBNull
    ''' id fails the conversion.
    ''' </summary>
    Private Shared Sub ReloadTables(ByVal arch As Archive, ByVal parent As TreeNode)
        ''SHELL TABLE NODES
        For Each t As Rennovex.Tables.RennovexTable In [Enum].GetValues(GetType(Rennovex.Tables.RennovexTable))
            Dim node As New TreeNode(t.ToString)
            node.Tag = t
            node.ImageKey = "table"
            parent.Nodes.Add(node)
            Application.DoEvents()
        Next

        ''FILL TABLE NODES
        For Each n As TreeNode In parent.Nodes
            ''REFERENCE AN ENTRY
            Dim reference As ArchiveEntry = arch.GetArchiveEntry(CType(n.Tag, Rennovex.Tables.RennovexTable))
            n.Tag = CType(n.Tag, Rennovex.Tables.RennovexTable).ToString
            n.ImageKey = "table"

            For Each dt As System.Data.DataRow In reference.DataSet.Tables(0).Rows
                Dim val As String = dt.Item(0).ToString
                Dim id As Integer = CType(dt.Item(Rennovex.Tables.RennovexSchema.REFERENCE_ID), Integer)
                Dim node As New TreeNode
                node.Tag = id

                node.Text = val
                node.ImageKey = "entry"

                n.Nodes.Add(node)
                Application.DoEvents()
            Next
        Next
    End Sub

    ''' <summary>
    ''' Table nodes are matched by their text against Item2, so this has to run before ReloadEntries
    ''' appends counts. Pairs whose Item1 is BitWord, BitArray or DataType are left in place. For
    ''' other pairs, entries with a foreign key row are moved under a new node named after Item1.
    ''' </summary>
    Private Shared Sub ReloadRelations(ByVal arch As Archive, ByVal parent As TreeNode)
        ''RELTABLES
        Dim tables As List(Of Tuple(Of Rennovex.Tables.RennovexTable, Rennovex.Tables.RennovexTable)) = arch.AvailableEntries

        ''FOR EACH RECORD IN RELATION TABLE
        For Each relation In tables
            Dim node As TreeNode = parent.FirstNode
            While node IsNot Nothing
                If Not node.Text.Equals(relation.Item2.ToString) Then
                    node = node.NextNode()
                    Continue While
                End If

                Dim n As TreeNode = node

                Dim inner As TreeNode = n.FirstNode

                While inner IsNot Nothing
                    ''TABLE DOESNT HAVE THE PROPER RELATION ENTRY
                    Select Case relation.Item1
                        Case Rennovex.Tables.RennovexTable.BitWord, Rennovex.Tables.RennovexTable.BitArray, Rennovex.Tables.RennovexTable.DataType
                            ''NO CODE AS IT IS ALREADY CORRECTLY BOUND
                        Case Else
                            ''TEST FOR RELATION ID CONTAINED IN TABLE CHILD ENTRIES TO PROVE IF THEIR EXISTS A RELATION
                            Dim ae As ArchiveEntry = arch.GetArchiveEntry(relation.Item1)
                            Dim key As Integer = CType(n.Tag, Integer)

                            Dim results As List(Of System.Data.DataRow) = ae.GetForeignKeyReference(Rennovex.Tables.RennovexTable.Reference, key)

                            If results.Count = 0 Then
                                inner = inner.NextNode
                                Continue While
                            End If

                            ''MOVE node with relationship key to its parent
                            parent.Nodes.Remove(inner)

                            Dim nodeReference As New TreeNode
                            nodeReference.Tag = relation.Item1.ToString
                            nodeReference.Text = String.Concat(relation.Item1.ToString, " (0)")
                            nodeReference.ImageKey = "table"
                            parent.Nodes.Add(nodeReference)

                            nodeReference.Nodes.Add(inner)
                    End Select

                    inner = inner.NextNode
                    Application.DoEvents()
                End While
                node = node.NextNode()
            End While
        Next
    End Sub

    ''' <summary>
    ''' The table name is parsed from the node text, so this must run while the text is still the
    ''' bare enum name. It then appends the direct child count: "Reference" with 12 entries becomes
    ''' "Reference (12)". A table with no entry gets " (0)".
    ''' </summary>
    Private Shared Sub ReloadEntries(ByVal arch As Archive, ByVal parent As TreeNode)
        ''FILL TABLE NODES
        For Each tnTable As TreeNode In parent.Nodes
            ''REFERENCE AN ENTRY
            Dim reference As ArchiveEntry = arch.GetArchiveEntry(CType(System.Enum.Parse(GetType(Rennovex.Tables.RennovexTable), tnTable.Text), Rennovex.Tables.RennovexTable))
            tnTable.Tag = CType(tnTable.Tag, Rennovex.Tables.RennovexTable).ToString
            tnTable.ImageKey = "table"

            ''ENTRY CHECK
            If reference Is Nothing Then
                tnTable.Text += " (0)"
                Continue For
            End If

            ''SHELL TABLE NODES
            tnTable.Text = String.Concat(tnTable.Text, " (", tnTable.GetNodeCount(False), ")")
            For Each tnRecord As TreeNode In tnTable.Nodes
                Dim field As String = tnRecord.Text

                Dim id As Integer = CType(tnRecord.Tag, Integer)
                tnRecord.Tag = id

                tnRecord.ImageKey = "entry"
                tnRecord.Text = field
                Application.DoEvents()
            Next
        Next
    End Sub

    Private Sub SelectionChanged(ByVal node As TreeNode)
        Select Case node.ImageKey
            Case "entry", "table"
                If Not node.Tag Is Nothing Then
                    ''REPLACE PLUGIN ENTRY with PARENT ENTRY
                    If TypeOf node.Tag Is Integer AndAlso Not CType(ViewModel.Archive.GetArchiveEntry(CType(node.Parent.Tag, Rennovex.Tables.RennovexTable)).Selected, Integer) = CType(node.Tag, Integer) Then refViewer.SelectedReference = CType(node.Tag, Integer)
                    ViewModel.Archive.SetSelectedReference(CType(node.Tag, Integer), CType(node.Parent.Tag, Rennovex.Tables.RennovexTable))

                    ViewModel.Entry = ViewModel.Archive.GetArchiveEntry(CType(node.Parent.Tag, Rennovex.Tables.RennovexTable))

                    SetDataTable(ViewModel.Entry.DataSet.Tables(0))

                    ''SET CURRENT TABLE
                    For Each dat As DataTable In cbTable.Items
                        Select Case dat.DataSet.Relations.Count
                            Case 0, 1
                                If ViewModel.Entry.DataSet.Tables(0).TableName = CType(node.Parent.Tag, Rennovex.Tables.RennovexTable).ToString Then
                                    cbTable.SelectedItem = ViewModel.Entry.DataSet.Tables(0)
                                End If
                            Case Else
                                If dat.TableName.Equals(CType(node.Parent.Tag, Rennovex.Tables.RennovexTable).ToString) AndAlso dat.Rows.Count = 3 AndAlso Not ViewModel.Entry.DataSet.Tables(0).TableName = CType(node.Parent.Tag, Rennovex.Tables.RennovexTable).ToString Then
                                    cbTable.SelectedItem = dat
                                    SetDataTable(dat)
                                    Exit For
                                ElseIf Not dat.TableName.Equals(CType(node.Parent.Tag, Rennovex.Tables.RennovexTable).ToString) AndAlso ViewModel.Entry.DataSet.Tables(0).TableName = CType(node.Parent.Tag, Rennovex.Tables.RennovexTable).ToString Then
                                    cbTable.SelectedItem = ViewModel.Entry.DataSet.Tables(0)
                                    SetDataTable(ViewModel.Entry.DataSet.Tables(0))
                                    Exit For
                                End If
                        End Select
                    Next
                End If

            Case Else
                ''NO CHANGE TO REFERENCE OR DATASET.
        End Select

        UpdateBrowser()
        UpdateErrorInformation()
        refViewer.TableEntry = CType(ViewModel.Archive.GetArchiveEntry(CType(node.Tag, Rennovex.Tables.RennovexTable)), ArchiveEntry)

        ' The property grid shows the node's Tag itself, the reference id or table name, not the
        ' archive entry.
        propGrid.SelectedObject = node.Tag

        ' The XSLT option panel is hidden for table nodes and shown for every other kind.
        splitData.Panel2Collapsed = node.ImageKey = "table"
    End Sub

    ''' <summary>
    ''' Does nothing before a model exists. Only PathTooLongException is handled; other IO errors
    ''' reach the caller.
    ''' </summary>
    Private Sub DeleteBrowserDocument()
        If ViewModel Is Nothing Then Exit Sub
        Dim file As String = ViewModel.Name
        Try

            If IO.File.Exists(file) Then IO.File.Delete(file)
        Catch ex As IO.PathTooLongException
            System.Windows.Forms.MessageBox.Show("Length Exception occured trying to delete temporary file " & file)
        End Try
    End Sub

    Private Sub UpdateBrowser()
        UpdateBrowser(ViewModel.Entry, ViewModel.Name)
    End Sub

    Private Sub UpdateBrowser(ByVal ae As ArchiveEntry, ByVal file As String)
    End Sub

    Private Shared Sub UpdateNodeCount(ByVal node As TreeNode)
        node.Text = String.Concat(node.Text.Split(" "c).First, " (", node.GetNodeCount(False), ")")

        If node.Parent IsNot Nothing Then
            For Each sibling As TreeNode In node.Parent.Nodes
                sibling.Text = String.Concat(sibling.Text.Split(" "c).First, " (", sibling.GetNodeCount(False), ")")
            Next
        End If
    End Sub

    Private Sub UpdateErrorInformation()
    End Sub

    Private Sub ExpandAll()
        tvArchive.BeginUpdate()
        tvArchive.ExpandAll()
        tvArchive.EndUpdate()
    End Sub

    Private Sub CollapseAll()
        tvArchive.BeginUpdate()
        tvArchive.CollapseAll()
        tvArchive.EndUpdate()
    End Sub

    ''' <summary>
    ''' The reference tab is selected and messages pumped before refViewer.SelectObject, so the
    ''' tab's controls are shown first. Tree nodes are matched with Is, by reference identity, so
    ''' obj must be the very object stored in a Tag. An equal value boxed separately does not match.
    ''' </summary>
    Private Sub SelectObject(ByVal obj As Object)
        If tabMain.SelectedTab Is tpReference Then
            refViewer.SelectObject(obj)
        Else
            tabMain.SelectedTab = tpReference
            Application.DoEvents()
            refViewer.SelectObject(obj)
        End If
        ''REFERENCE VIEWER ENTRIES MUST BE SELECTABLE IN THE TREEVIEW

        For Each tn As TreeNode In tvArchive.Nodes
            If SelectObject(tn, obj) Then Exit For
        Next
        Application.DoEvents()
    End Sub

    Private Function SelectObject(ByVal node As TreeNode, ByVal obj As Object) As Boolean
        If node.Tag Is obj Then
            tvArchive.SelectedNode = node
            Return True
        Else
            For Each tn As TreeNode In node.Nodes
                If SelectObject(tn, obj) Then Return True
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' With no node selected the search finds nothing and reports reaching the bottom. Assigning
    ''' SelectedNode raises AfterSelect, so a hit also refreshes the property, data and reference
    ''' views.
    ''' </summary>
    Private Sub SearchNext()
        ''LOOK DEEPEST NODE SELECTED FOR CONTINUATION
        Dim node As TreeNode = SearchNextNode(tvArchive.SelectedNode, Me.txSearch.Text, Not m_SuspendRefresh)

        If node Is Nothing Then
            System.Windows.Forms.MessageBox.Show(My.Resources.SearchedToBottom, My.Resources.SearchBottomReached, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        ElseIf Not SearchNextNode(Nothing, Me.txSearch.Text, False) Is node Then
            ''CONTINUE TO SEARCH INCASE ANOTHER ENTRY EXISTS
            m_SuspendRefresh = True
        End If

        node.EnsureVisible()
        tvArchive.SelectedNode = node
        m_SuspendRefresh = False
    End Sub

    ''' <summary>
    ''' Search order is the current node's subtree, then each following sibling's subtree, then the
    ''' following siblings of each ancestor in turn. It never wraps to the top, and a Nothing start
    ''' node returns Nothing at once.
    ''' </summary>
    Private Shared Function SearchNextNode(ByVal currentNode As TreeNode, ByVal criteria As String, ByVal ignoreCurrentNode As Boolean) As TreeNode
        If currentNode Is Nothing Then Return Nothing

        ''QUERY CURRENT NODE AND ITS CHILD NODES
        Dim result As TreeNode = SearchNextChildNode(currentNode, criteria, ignoreCurrentNode)
        If result IsNot Nothing Then Return result

        ''QUERY THE FOLLOWING NODES AT EACH LEVEL TOWARDS THE TOP OF THE TREE
        Dim node As TreeNode = currentNode
        While node IsNot Nothing
            Dim sibling As TreeNode = node.NextNode
            While sibling IsNot Nothing
                result = SearchNextChildNode(sibling, criteria, False)
                If result IsNot Nothing Then Return result
                sibling = sibling.NextNode
            End While
            node = node.Parent
        End While

        Return Nothing
    End Function

    Private Shared Function SearchNextChildNode(ByVal currentNode As TreeNode, ByVal criteria As String, ByVal ignoreCurrentNode As Boolean) As TreeNode
        If currentNode Is Nothing Then Return Nothing

        If Not ignoreCurrentNode AndAlso IsMatch(currentNode, criteria) Then
            ''CHECK FOR A MATCH AT CURRENT LEVEL FIRST
            Return currentNode
        End If

        ''QUERY EACH CHILD NODE
        For Each o As TreeNode In currentNode.Nodes
            Dim searchResult As TreeNode = SearchNextChildNode(o, criteria, False)

            If searchResult IsNot Nothing Then
                Return searchResult
            End If
        Next

        Return Nothing
    End Function

    Private Shared Function IsMatch(ByVal node As TreeNode, ByVal criteria As String) As Boolean
        ' A missing Tag or parent contributes an empty string, so the node text, tag and parent
        ' text are all searched.
        Return IsMatch(criteria, Check(CStr(node.Text)), Check(Convert.ToString(node.Tag)), Check(If(node.Parent Is Nothing, Nothing, node.Parent.Text)))
    End Function

    ''' <summary>
    ''' Every space-separated word of the criteria must occur in at least one of the strings, though
    ''' not all words need the same one. "foo bar" matches a node whose text holds "foo" under a
    ''' parent whose text holds "bar". InStr returns the start position for an empty word, so empty
    ''' criteria or doubled spaces match every node.
    ''' </summary>
    Private Shared Function IsMatch(ByVal criteria As String, ByVal ParamArray toCheck() As String) As Boolean
        ''iterate each substringed word based on white space and test each word toCheck for containment of criteria
        For Each word As String In criteria.Split(" "c)
            ''if any single word cannot be found in toCheck strings, ANY ONE OF THEM, then return false
            If Not toCheck.Any(Function(s) InStr(s, word) > 0) Then Return False
        Next

        ''in all other situations where every word was found return true
        Return True
    End Function

    Private Shared Function Check(ByVal s As String) As String
        Return If(String.IsNullOrEmpty(s), String.Empty, s)
    End Function

    ''' <summary>
    ''' Headers are 1-based: row index 0 shows "1".
    ''' </summary>
    Private Shared Sub UpdateRowNumbers(ByVal dataGridView As DataGridView)
        ''UPDATE LINE NUMBERS DISPLAYED OF VALUES IN GRID
        For Each r As DataGridViewRow In dataGridView.Rows
            If r.HeaderCell.Value Is Nothing Then
                r.HeaderCell.Value = CStr((r.Index + 1))
            End If
        Next
    End Sub

#End Region

End Class
End Namespace
