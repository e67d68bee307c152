' Lets the user open, create and browse an archive file in a modal dialog: its reference tables,
' relations and entries appear as a tree, the selected data in a virtual grid, and a preview in a
' browser control. ShowDialog must set the model first. Load then opens the given archive or the
' path in txArchive, whose TextChanged handler validates the path and assigns
' ViewModel.ArchivePath. When ModelPropertyChanged is told of a new Archive, it clears the view,
' and ReloadArchive rebuilds the tree in fixed steps, each relying on the node texts and tags the
' step before left. Tree selection flows through SelectionChanged or SelectArchiveObject into
' ViewModel.Entry, m_GridTable, the preview file named by ViewModel.Name, the error provider and
' the property grid, while a text search walks the tree onward from the selected node.
Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core.UI.Model
Imports System.IO
Imports Jalnoto.Rennovex.Framework.Core.Translators

Namespace DefaultUI
''' <summary>
''' Model stays Nothing until the public ShowDialog assigns it, so handlers that can run before that
''' test ViewModel for Nothing first.
''' </summary>
Public Class ArchiveViewerDialog
    Inherits BaseForm
    Implements Interfaces.IArchiveViewerDialog

#Region "Properties and fields"
    ''' <summary>
    ''' Passed inverted to SearchNextNode as ignoreCurrentNode, so while it is False the selected
    ''' node itself is skipped and the search continues after it; SearchNext sets it back to False
    ''' before returning.
    ''' </summary>
    Private m_IncludeSelectedNode As Boolean
    Private ReadOnly Property ViewModel() As ArchiveViewerDialogModel
        Get
            ' DirectCast turns a Nothing Model into Nothing and throws InvalidCastException for
            ' any other model type.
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
            Return String.Format("{0}RennovexFramework{1}{2}ArchiveViewer{1}", Path.GetTempPath, Path.DirectorySeparatorChar, GetType(ArchiveViewerDialog).Assembly.FullName)
        End Get
    End Property

    Private Property LastFile() As String
        Get
            ' Stored in the model; the "LastFile" case of ModelPropertyChanged builds the window
            ' title from it, and FormClosed writes it back to My.Settings.
            Return ViewModel.LastFile
        End Get
        Set(ByVal value As String)
            ViewModel.LastFile = value
        End Set
    End Property

#End Region

#Region "Events Handler"

    Private Sub ArchiveViewerDialog_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The preview file lives at ViewModel.Name, so it is removed before the form goes away;
        ' LastFile then goes into the ArchiveViewer_LastFile setting that RestoreSettings reads on
        ' the next Load.
        DeleteBrowserDocument()
        My.Settings.Item("ArchiveViewer_LastFile") = LastFile
    End Sub

    Private Sub ArchiveViewerDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Settings come first so LastFile is set before anything opens; InitBindings then copies
        ' checkbox and radio states into ViewModel.Options without drawing the preview.
        RestoreSettings()
        InitBindings()

        ''THE ARCHIVE GIVEN TO SHOWDIALOG: its file is opened, an archive without file is shown as it is
        If ViewModel.Archive IsNot Nothing Then
            ' An archive that was never saved has no path to put in txArchive, so its tree is
            ' built directly and the file picker is skipped.
            If String.IsNullOrEmpty(ViewModel.Archive.Path) Then
                ReloadArchive(ViewModel.Archive)
                Exit Sub
            End If
            ' Assigning the text raises txArchive_TextChanged, which opens the file;
            ' ChoosingNewArchive is False here, so a missing file gives an error rather than an
            ' offer to create it.
            txArchive.Text = ViewModel.Archive.Path
        End If

        ' With no archive and no path, the picker opens at once, as if the Choose button had been
        ' pressed.
        If txArchive.Text.Equals(String.Empty) Then cmdChoose_Click(Me, EventArgs.Empty)
    End Sub

    Private Sub cmdChoose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChoose.Click
        ' Marks the coming text change as coming from the picker, so txArchive_TextChanged offers
        ' to create a missing file; the flag is cleared on both exits.
        ViewModel.ChoosingNewArchive = True

        ' The current text, which may be a file path rather than a folder, seeds the picker's
        ' starting location.
        If txArchive.Text <> String.Empty Then ofdArchive.InitialDirectory = txArchive.Text

        ' Cancelling clears the flag and leaves the current archive and text as they were.
        If Not ofdArchive.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then ViewModel.ChoosingNewArchive = False : Exit Sub

        Cursor = Cursors.WaitCursor
        ofdArchive.Dispose()
        ' The old preview file goes before the new path is set, because setting txArchive.Text
        ' below loads the new archive at once through TextChanged while ChoosingNewArchive is
        ' still True.
        DeleteBrowserDocument()
        txArchive.Text = System.IO.Path.GetFullPath(ofdArchive.FileName)

        Cursor = Cursors.Default

        ViewModel.ChoosingNewArchive = False
    End Sub

    Private Sub txArchive_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txArchive.TextChanged
        ' Clearing the box loads nothing and leaves cmdChoose as it is.
        If String.IsNullOrEmpty(txArchive.Text) Then Exit Sub
        ' IsValidArchive only checks that the file exists, so an existing file that is not an
        ' archive is reported by OpenArchive instead.
        If IsValidArchive(txArchive.Text) Then
            OpenArchive(txArchive.Text)
        ElseIf Not ViewModel.ChoosingNewArchive Then
            ''A FILE GIVEN FROM OUTSIDE THAT DOES NOT EXIST
            ShowErrorMessage(String.Format(My.Resources.ArchiveViewerDialog_Error_FileNotExists, txArchive.Text))
        Else
            Dim question As String = String.Format(My.Resources.DoesNotExistToCreate, txArchive.Text)
            If MessageBox.Show(Me, question, My.Resources.NotExist, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                ' CreateArchive sets ArchivePath itself on success; a failed save returns Abort,
                ' which falls to Case Else and the failure message.
                Select Case CreateArchive(Me, ViewModel.PluginHost, txArchive.Text)
                    Case Windows.Forms.DialogResult.OK
                        ' ViewModel.Name is also the preview file path used by UpdateBrowser and
                        ' DeleteBrowserDocument, so changing it moves where the preview is
                        ' written.
                        ViewModel.Name = ViewModel.Archive.Name()
                        MessageBox.Show(Me, My.Resources.SuccessfulCreation, My.Resources.Success, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Case Windows.Forms.DialogResult.Cancel
                    Case Else
                        MessageBox.Show(Me, My.Resources.FailedCreatingArchive, My.Resources.[Error], MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                End Select
            End If
        End If

        ' Runs after every non-empty text, whichever branch was taken.
        If Not cmdChoose.Enabled Then cmdChoose.Enabled = True
    End Sub

    ''' <summary>
    ''' Opens the archive file; a file that is no archive is reported with the dialog's message.
    ''' </summary>
    Private Sub OpenArchive(ByVal file As String)
        Try
            ' Loading happens in the model when ArchivePath is assigned; any exception from there
            ' or from GetFullPath is shown with the invalid-file text followed by the exception
            ' message.
            ViewModel.ArchivePath = System.IO.Path.GetFullPath(file)
        Catch ex As Exception
            ShowErrorMessage(String.Format(My.Resources.ArchiveViewerDialog_Error_FileInvalid, file) & Environment.NewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates an empty archive file at path and shows it.
    ''' </summary>
    Private Function CreateArchive(ByVal owner As IWin32Window, ByVal pluginHost As RennovexFramework, ByVal path As String) As DialogResult
        Try
            ' A new empty Archive is written to disk and disposed, then the model reloads it from
            ' that path, so the tree shows the file as saved; any exception in these steps yields
            ' Abort.
            Dim arch As New Archive
            arch.SaveToFile(path)
            arch.Dispose()
            ViewModel.ArchivePath = path
            Return Windows.Forms.DialogResult.OK
        Catch ex As Exception
            Return Windows.Forms.DialogResult.Abort
        End Try
    End Function

    ''' <summary>
    ''' Shows an error of the viewer, e.g. a missing or invalid archive file.
    ''' </summary>
    Protected Overridable Sub ShowErrorMessage(ByVal text As String)
        ' Overridable so a derived dialog can report errors another way; the message box is owned
        ' by this form.
        MessageBox.Show(Me, text, My.Resources.ArchiveViewerDialog_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub tvArchive_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvArchive.AfterSelect
        ' Every tree selection, whether by mouse, by SelectObject or by SearchNext, ends here.
        SelectionChanged(e.Node)
    End Sub

    Private Sub miShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miShowAll.Click
        ExpandAll()
    End Sub

    Private Sub miHideAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miHideAll.Click
        CollapseAll()
    End Sub

    Private Sub miSort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSort.Click
        ' The menu check mark and the tree's Sorted flag are kept equal; with Sorted on, the
        ' TreeView orders nodes by their text.
        miSort.Checked = Not miSort.Checked
        tvArchive.Sorted = miSort.Checked
    End Sub

    Private Sub cbTable_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbTable.SelectedIndexChanged
        ' The identity test skips a table the grid already shows, so selecting it programmatically
        ' after SetDataTable does not rebuild the columns a second time.
        If cbTable.SelectedItem IsNot Nothing AndAlso cbTable.SelectedItem IsNot m_GridTable Then
            Me.Cursor = Cursors.WaitCursor
            SetDataTable(CType(cbTable.SelectedItem, DataTable))
            Me.Cursor = Cursors.Arrow
        End If
    End Sub

    Private Sub gridData_CellValueNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValueEventArgs) Handles gridData.CellValueNeeded
        ' In virtual mode the grid asks for each visible cell; row and column indexes are checked
        ' against m_GridTable, and a position outside the current table gets no value.
        If m_GridTable IsNot Nothing AndAlso e.RowIndex < m_GridTable.Rows.Count AndAlso e.ColumnIndex < m_GridTable.Columns.Count Then
            e.Value = m_GridTable.Rows(e.RowIndex)(e.ColumnIndex)
        End If
        ' Numbers any row header that is still empty; see UpdateRowNumbers.
        UpdateRowNumbers(gridData)
    End Sub

    Private Sub splitMain_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splitMain.SplitterMoved
        ' Without an entry that has data there is nothing to render.
        If ViewModel Is Nothing OrElse ViewModel.Entry Is Nothing OrElse ViewModel.Entry.DataSet Is Nothing Then Exit Sub
        Dim xmlDoc As Xml.XmlDocument = TryCast(CObj(wbData.Document), Xml.XmlDocument)

        ' Nothing is regenerated when the browser holds an XML document whose outer XML equals the
        ' current style sheet.
        If xmlDoc IsNot Nothing AndAlso xmlDoc.DocumentElement IsNot Nothing AndAlso ViewModel.Options.ViewModelXslt.OuterXml = xmlDoc.OuterXml() Then Exit Sub

        ''CREATE browser view - this uses xslt codebehind 
        Dim html = New ArchiveToXslt(ViewModel.Entry.DataSet, ViewModel.Options.ViewModelXslt).GetDataHtml()

        ''POPULATE THE BROWSER FILE
        Dim writer As IO.StreamWriter = IO.File.CreateText(ViewModel.Name)
        ' Here the preview is always rendered through the style sheet, whatever ViewXslt holds,
        ' and File.CreateText writes UTF-8 without the charset rewrite done in UpdateBrowser.
        writer.Write(html)
        writer.Close()
        ' GetFullPath resolves a relative name against the current directory, where the file was
        ' just written, giving the browser an absolute path.
        wbData.Navigate(System.IO.Path.GetFullPath(ViewModel.Name))

        ' Pumps pending window messages so the browser starts loading before the handler returns.
        Application.DoEvents()
    End Sub

    Private Sub miRearrange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRearrange.Click
        Using dlg As New PropertiesForm
            With dlg
                ' The form edits ViewModel.Options in place through DataContext, and Using
                ' disposes it on both exits.
                .DataContext = ViewModel.Options
                If Not .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Exit Sub
            End With
        End Using
    End Sub

    Private Sub refViewer_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles refViewer.DoubleClick
        If ViewModel Is Nothing OrElse ViewModel.Archive Is Nothing Then Exit Sub
        ' Loads the entry of the double-clicked reference into the model, then selects the same id
        ' on the reference tab and in the tree.
        ViewModel.LoadEntry(refViewer.SelectedReference)
        SelectObject(refViewer.SelectedReference)
    End Sub

    Private Sub txSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txSearch.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                ' Enter runs the same search as the button; SuppressKeyPress keeps the key from
                ' reaching the text box as a KeyPress.
                cmdSearch.PerformClick()
                e.Handled = True
                e.SuppressKeyPress = True
        End Select
    End Sub

    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        SearchNext()
    End Sub

    Private Sub rb_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbOriginal.CheckedChanged, rbXSLT.CheckedChanged
        ' InitializeComponent checks the buttons before any model exists.
        If ViewModel Is Nothing Then Exit Sub
        ' ViewXslt is True unless Original is checked, so the events of both radios compute the
        ' same value; e is Nothing only when InitBindings calls, which skips redrawing.
        ViewModel.Options.ViewXslt = Not rbOriginal.Checked
        If e IsNot Nothing Then UpdateBrowser()
    End Sub

    Private Sub ck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckFriendlyName.CheckedChanged, ckName.CheckedChanged, ckRennovexId.CheckedChanged, ckPattern.CheckedChanged, ckDataType.CheckedChanged, ckFlags.CheckedChanged
        ' InitializeComponent checks the boxes before any model exists.
        If ViewModel Is Nothing Then Exit Sub
        ' Each checkbox's Tag must name an Options_Fields member: Enum.Parse throws for any other
        ' text, and a missing Tag fails at ToString. The parsed member indexes ViewModel.Options
        ' and receives the Checked state.
        ViewModel.Options(System.Enum.Parse(GetType(Options_Fields), DirectCast(sender, Control).Tag.ToString)) = DirectCast(sender, CheckBox).Checked
        If e IsNot Nothing Then UpdateBrowser()
    End Sub

#End Region

#Region "Public Methods"

    Public Overloads Sub ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window, ByVal framework As RennovexFramework, ByVal arch As Archive) Implements Interfaces.IArchiveViewerDialog.ShowDialog
        ' The model, built from framework, archive and TempPath, must exist before
        ' MyBase.ShowDialog raises Load, which reads ViewModel.Archive; the call blocks until the
        ' dialog closes.
        Model = New ArchiveViewerDialogModel(framework, arch, Me.TempPath())
        MyBase.ShowDialog(owner)
    End Sub

#End Region

#Region "Private Methods"

    Private Sub InitBindings()
        ' Passing Nothing as e makes each handler copy its control's state into ViewModel.Options
        ' without rendering, since no entry is loaded yet.
        ck_CheckedChanged(ckFriendlyName, Nothing)
        ck_CheckedChanged(ckName, Nothing)
        ck_CheckedChanged(ckRennovexId, Nothing)
        ck_CheckedChanged(ckPattern, Nothing)
        ck_CheckedChanged(ckDataType, Nothing)
        ck_CheckedChanged(ckFlags, Nothing)
        rb_CheckedChanged(rbOriginal, Nothing)
        rb_CheckedChanged(rbXSLT, Nothing)
    End Sub

    Protected Overrides Sub RestoreSettings()
        MyBase.RestoreSettings()
        ' An empty setting becomes the Untitled resource text, so the title never shows an empty
        ' file name.
        If CType(My.Settings.Item("ArchiveViewer_LastFile"), String).Equals(String.Empty) Then
            LastFile = String.Format(My.Resources.Untitled)
        Else
            LastFile = CType(My.Settings.Item("ArchiveViewer_LastFile"), String)
        End If
    End Sub

    Protected Overrides Sub ModelPropertyChanged(ByVal name As String)
        Select Case name
            Case "LastFile"
                ' The title is the file name, then the dialog title: a LastFile ending in
                ' \plan.arc gives "plan.arc - " followed by the resource title.
                Text = String.Format("{0} - {1}", System.IO.Path.GetFileName(LastFile), My.Resources.ArchiveViewerDialog_Title)
            Case "Archive"
                ' A new archive clears the tree, table list and grid first, so nothing of the
                ' previous archive stays visible.
                tvArchive.Nodes.Clear()
                cbTable.Items.Clear()
                SetDataTable(Nothing)
                refViewer.Archive = ViewModel.Archive
                If ViewModel.Archive IsNot Nothing Then
                    ' The tree was cleared above, so ReloadArchive adds the root file node and
                    ' Nodes(0) exists for Expand.
                    ReloadArchive(ViewModel.Archive)
                    tvArchive.Nodes(0).Expand()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The DataTable the virtual grid shows; CellValueNeeded reads from it and
    ''' cbTable_SelectedIndexChanged compares against it. Nothing means an empty grid.
    ''' </summary>
    Private m_GridTable As DataTable

    Private Sub SetDataTable(ByVal dt As DataTable)
        gridData.SuspendLayout()

        ''THE GRID SHOWS THE COLUMNS OF dt; CellValueNeeded reads the values
        m_GridTable = dt
        ' Rows are dropped and columns cleared first, so a Nothing table leaves a fully empty
        ' grid.
        gridData.RowCount = 0
        gridData.Columns.Clear()
        If dt Is Nothing Then
            gridData.ResumeLayout()
            Exit Sub
        End If
        For Each col As DataColumn In dt.Columns
            Dim gc As New DataGridViewTextBoxColumn
            gc.Name = col.ColumnName
            gc.HeaderText = col.ColumnName
            ' Columns are not sortable, which keeps each grid row index equal to the index in
            ' m_GridTable.Rows that CellValueNeeded reads.
            gc.SortMode = DataGridViewColumnSortMode.NotSortable
            gridData.Columns.Add(gc)
        Next
        ' A table with no columns leaves the grid empty and RowCount unset.
        If gridData.Columns.Count = 0 Then
            gridData.ResumeLayout()
            Exit Sub
        End If

        ''Configure the details DataGridView so that its columns automatically
        ''adjust their widths when the data changes.
        gridData.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells

        ''Set the selected row count header of a DataGrid.
        gridData.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        gridData.AllowUserToOrderColumns = True

        ' VirtualMode makes the grid fetch cells through CellValueNeeded, so setting RowCount to
        ' the table's row count is all that is needed to show the data; the header width then
        ' depends on that count.
        gridData.VirtualMode = True

        gridData.RowCount = dt.Rows.Count
        ''THE HEADER WIDTH FITS THE NEW ROW COUNT
        ResizeNumberedRowHeader()

        ' No cell starts out selected after a table switch.
        gridData.ClearSelection()

        gridData.ResumeLayout()
    End Sub

    Private Sub ResizeNumberedRowHeader()
        ResizeNumberedRowHeader(gridData)
    End Sub

    Private Shared Sub ResizeNumberedRowHeader(ByVal grid As DataGridView)
        ' The width fits one more than the row count plus 40 pixels: with 99 rows the text "100"
        ' is measured in the grid's font.
        Dim textSize As Size = TextRenderer.MeasureText((grid.Rows.Count + 1).ToString, grid.Font)
        grid.RowHeadersWidth = textSize.Width + 40
    End Sub

    Private Shared Function IsValidArchive(ByVal file As String) As Boolean
        Try
            ' Only existence is tested. GetFullPath throws ArgumentException for invalid path
            ' characters and NotSupportedException for a misplaced colon; both count as not valid,
            ' while other exceptions reach the caller.
            Return Not String.IsNullOrEmpty(file) AndAlso System.IO.File.Exists(System.IO.Path.GetFullPath(file))
        Catch ae As ArgumentException
            Return False
        Catch sne As System.NotSupportedException
            Return False
        End Try
    End Function

    Private Sub ReloadArchive(ByVal arch As Archive)
        ''REBUILD ENTIRE TREE
        If tvArchive.Nodes.Count = 0 Then
            ' The root is created only when the tree is empty; an unsaved archive has no File and
            ' is labelled by its Name. The root's Tag is the Archive, which SelectionChanged
            ' routes to SelectArchiveObject.
            Dim fileNode As New TreeNode(If(arch.File Is Nothing, arch.Name, System.IO.Path.GetFileName(arch.File.FullName)))
            fileNode.Tag = arch
            fileNode.ImageKey = "collection"
            tvArchive.Nodes.Add(fileNode)
        End If

        Dim node As TreeNode = tvArchive.Nodes.Item(0)
        ' Only the root's children are rebuilt, so the root node and its expansion state stay.
        node.Nodes.Clear()

        ' Order matters: ReloadTables needs enum-tagged children only, ReloadRelations matches the
        ' plain table names ReloadTables wrote, ReloadEntries then appends the counts, and
        ' ReloadStructure adds its groups last because the earlier steps parse every root child's
        ' Tag as a table name.
        ReloadTables(arch, node)

        ReloadRelations(arch, node)

        ReloadEntries(arch, node)

        ReloadStructure(arch, node)
    End Sub

    ''' <summary>
    ''' The archive's own tables, relations and entries, each group under a node named by the
    ''' ArchiveViewerDialog_Tables, _Relations and _Entries resources. Group tags are the
    ''' collections, item tags the Table, Relation and ArchiveEntry objects.
    ''' </summary>
    Private Shared Sub ReloadStructure(ByVal arch As Archive, ByVal parent As TreeNode)
        Dim group As TreeNode

        group = NewGroupNode(My.Resources.ArchiveViewerDialog_Tables, arch.Tables, parent)
        For Each t As Table In arch.Tables
            group.Nodes.Add(New TreeNode(t.Name) With {.Tag = t, .ImageKey = "table", .SelectedImageKey = "table"})
        Next
        ' Only direct children are counted with GetNodeCount(False), so a group of four tables
        ' gets " (4)" after the resource text; the other two groups are labelled the same way.
        group.Text = String.Concat(My.Resources.ArchiveViewerDialog_Tables, " (", group.GetNodeCount(False).ToString(), ")")

        group = NewGroupNode(My.Resources.ArchiveViewerDialog_Relations, arch.Relations, parent)
        For Each r As Relation In arch.Relations
            Dim text As String = r.Name
            ' A relation whose two tables are both known is shown as "R (Parent - Child)";
            ' otherwise it is shown by its name alone.
            If r.ParentTable IsNot Nothing AndAlso r.ChildTable IsNot Nothing Then text = String.Format("{0} ({1} - {2})", r.Name, r.ParentTable.Name, r.ChildTable.Name)
            group.Nodes.Add(New TreeNode(text) With {.Tag = r, .ImageKey = "collection", .SelectedImageKey = "collection"})
        Next
        group.Text = String.Concat(My.Resources.ArchiveViewerDialog_Relations, " (", group.GetNodeCount(False).ToString(), ")")

        group = NewGroupNode(My.Resources.ArchiveViewerDialog_Entries, arch.Entries, parent)
        For Each ae As ArchiveEntry In arch.Entries
            group.Nodes.Add(New TreeNode(ae.Name) With {.Tag = ae, .ImageKey = "entry", .SelectedImageKey = "entry"})
        Next
        group.Text = String.Concat(My.Resources.ArchiveViewerDialog_Entries, " (", group.GetNodeCount(False).ToString(), ")")
    End Sub

    Private Shared Function NewGroupNode(ByVal text As String, ByVal tag As Object, ByVal parent As TreeNode) As TreeNode
        Dim group As New TreeNode(text)
        group.Tag = tag
        group.ImageKey = "collection"
        group.SelectedImageKey = "collection"
        ' The group is attached to parent before it is returned, so callers fill a node that is
        ' already in the tree.
        parent.Nodes.Add(group)
        Return group
    End Function

    ''' <summary>
    ''' The data entry of a table: named like the table, with or without ".xml".
    ''' </summary>
    Private Shared Function FindDataEntry(ByVal arch As Archive, ByVal tableName As String) As ArchiveEntry
        ' A table named Orders is looked up as "Orders" and then as "Orders.xml"; the result is
        ' Nothing when neither data entry exists.
        Dim ae As ArchiveEntry = arch.Entries.Find(tableName, EntryType.Data)
        If ae Is Nothing Then ae = arch.Entries.Find(tableName & ".xml", EntryType.Data)
        Return ae
    End Function

    ''' <summary>
    ''' Shows a table, relation or entry of the archive: its properties, its data in the grid and
    ''' the preview, and for tables and relations the reference diagram.
    ''' </summary>
    Private Sub SelectArchiveObject(ByVal node As TreeNode)
        Dim obj As Object = node.Tag
        Dim tbl As Table = TryCast(obj, Table)
        Dim ae As ArchiveEntry = TryCast(obj, ArchiveEntry)

        ' A relation shows the data and diagram of its parent table.
        If TypeOf obj Is Relation Then tbl = CType(obj, Relation).ParentTable
        If tbl IsNot Nothing Then
            ' For a table or relation, the data entry found by table name replaces ae, and the
            ' reference diagram centres on that table.
            ae = FindDataEntry(ViewModel.Archive, tbl.Name)
            refViewer.Archive = ViewModel.Archive
            refViewer.PrimaryTable = tbl
        End If

        ViewModel.Entry = ae

        cbTable.Items.Clear()
        ' Every table of the entry's DataSet is offered in cbTable and the first is shown; the
        ' combo handler then sees that same table and does nothing.
        If ae IsNot Nothing AndAlso ae.DataSet IsNot Nothing AndAlso ae.DataSet.Tables.Count > 0 Then
            For Each dt As DataTable In ae.DataSet.Tables
                cbTable.Items.Add(dt)
            Next
            SetDataTable(ae.DataSet.Tables(0))
            cbTable.SelectedItem = ae.DataSet.Tables(0)
        Else
            SetDataTable(Nothing)
        End If

        UpdateBrowser()
        UpdateErrorInformation()

        propGrid.SelectedObject = obj
        ' The second data panel is hidden when the selected object has no data entry.
        splitData.Panel2Collapsed = ViewModel.Entry Is Nothing
    End Sub

    ''' <summary>
    ''' Tags of reference table nodes hold the table's name.
    ''' </summary>
    Private Shared Function ParseTable(ByVal tag As Object) As Rennovex.Tables.RennovexTable
        ' Tag.ToString lets this accept either a RennovexTable value or its name; Enum.Parse
        ' throws for any other text.
        Return CType(System.Enum.Parse(GetType(Rennovex.Tables.RennovexTable), tag.ToString), Rennovex.Tables.RennovexTable)
    End Function

    Private Shared Sub ReloadTables(ByVal arch As Archive, ByVal parent As TreeNode)
        ''SHELL TABLE NODES
        For Each t As Rennovex.Tables.RennovexTable In [Enum].GetValues(GetType(Rennovex.Tables.RennovexTable))
            ''ONLY REFERENCE TABLES THE ARCHIVE HOLDS ROWS OF
            Dim entry As ArchiveEntry = arch.GetArchiveEntry(t)
            ' A reference table is listed only when its entry has a first table with at least one
            ' row; the node's Tag holds the enum value until the second loop.
            If entry Is Nothing OrElse entry.DataSet Is Nothing OrElse entry.DataSet.Tables.Count = 0 OrElse entry.DataSet.Tables(0).Rows.Count = 0 Then Continue For
            Dim node As New TreeNode(t.ToString)
            node.Tag = t
            node.ImageKey = "table"
            parent.Nodes.Add(node)
            ' DoEvents keeps the window responsive while large tables load; the same is done for
            ' each record below.
            Application.DoEvents()
        Next

        ''FILL TABLE NODES
        For Each tableNode As TreeNode In parent.Nodes
            ''REFERENCE AN ENTRY
            Dim reference As ArchiveEntry = arch.GetArchiveEntry(CType(tableNode.Tag, Rennovex.Tables.RennovexTable))
            ' The Tag becomes the table name, the form that every later step and SelectionChanged
            ' expect for table nodes. Every node here came from the first loop, so each has an
            ' entry with a first table.
            tableNode.Tag = CType(tableNode.Tag, Rennovex.Tables.RennovexTable).ToString
            tableNode.ImageKey = "table"

            For Each row As System.Data.DataRow In reference.DataSet.Tables(0).Rows
                Dim val As String = row.Item(0).ToString
                ' The first column gives the text and the REFERENCE_ID column the id; the id must
                ' convert to Integer and becomes the record's Tag, which SelectObject, the search
                ' and SetSelectedReference work with.
                Dim id As Integer = CType(row.Item(Rennovex.Tables.RennovexSchema.REFERENCE_ID), Integer)
                Dim node As New TreeNode
                node.Tag = id

                node.Text = val
                node.ImageKey = "entry"

                tableNode.Nodes.Add(node)
                Application.DoEvents()
            Next
        Next
    End Sub

    Private Shared Sub ReloadRelations(ByVal arch As Archive, ByVal parent As TreeNode)
        ''RELTABLES
        Dim tables As List(Of Tuple(Of Rennovex.Tables.RennovexTable, Rennovex.Tables.RennovexTable)) = arch.AvailableEntries

        ''FOR EACH RECORD IN RELATION TABLE
        For Each relation In tables
            ' Each pair's Item2 is the table whose records may move; nodes are matched by their
            ' plain table name, which ReloadEntries has not yet extended with a count.
            Dim node As TreeNode = parent.FirstNode
            While node IsNot Nothing
                If Not node.Text.Equals(relation.Item2.ToString) Then
                    node = node.NextNode()
                    Continue While
                End If

                Dim inner As TreeNode = node.FirstNode
                Dim nodeReference As TreeNode = Nothing

                While inner IsNot Nothing
                    ' The next sibling is taken before inner may be removed, because a removed
                    ' node no longer has a NextNode.
                    Dim nextInner As TreeNode = inner.NextNode
                    ''TABLE DOESNT HAVE THE PROPER RELATION ENTRY
                    Select Case relation.Item1
                        ' Pairs whose Item1 is BitWord, BitArray or DataType move no records.
                        Case Rennovex.Tables.RennovexTable.BitWord, Rennovex.Tables.RennovexTable.BitArray, Rennovex.Tables.RennovexTable.DataType
                            ''NO CODE AS IT IS ALREADY CORRECTLY BOUND
                        Case Else
                            ''TEST FOR RELATION ID CONTAINED IN TABLE CHILD ENTRIES TO PROVE IF THEIR EXISTS A RELATION
                            Dim ae As ArchiveEntry = arch.GetArchiveEntry(relation.Item1)
                            Dim key As Integer = CType(inner.Tag, Integer)

                            ' A record moves only when Item1's entry has rows pointing to its id
                            ' through the Reference foreign key; with none, it stays under Item2's
                            ' node.
                            Dim results As List(Of System.Data.DataRow) = ae.GetForeignKeyReference(Rennovex.Tables.RennovexTable.Reference, key)

                            If results.Count = 0 Then
                                inner = inner.NextNode
                                Continue While
                            End If

                            ''MOVE node with relationship key to its parent
                            node.Nodes.Remove(inner)

                            ' One node for Item1 is created at the root the first time a record of
                            ' this table node moves. ReloadEntries replaces its " (0)" with the
                            ' real count, and since enum names hold no spaces, the suffix keeps it
                            ' from matching any Item2 name in this loop.
                            If nodeReference Is Nothing Then
                                nodeReference = New TreeNode
                                nodeReference.Tag = relation.Item1.ToString
                                nodeReference.Text = String.Concat(relation.Item1.ToString, " (0)")
                                nodeReference.ImageKey = "table"
                                parent.Nodes.Add(nodeReference)
                            End If

                            nodeReference.Nodes.Add(inner)
                    End Select

                    inner = nextInner
                    Application.DoEvents()
                End While
                node = node.NextNode()
            End While
        Next
    End Sub

    ''' <summary>
    ''' The table name is parsed from the node's Tag. The text becomes its first word and the direct
    ''' child count: "Reference" with 12 entries becomes "Reference (12)", as does a node of
    ''' ReloadRelations whose text ends in " (0)". A table with no entry gets " (0)".
    ''' </summary>
    Private Shared Sub ReloadEntries(ByVal arch As Archive, ByVal parent As TreeNode)
        ''FILL TABLE NODES
        For Each tnTable As TreeNode In parent.Nodes
            ''REFERENCE AN ENTRY
            Dim reference As ArchiveEntry = arch.GetArchiveEntry(ParseTable(tnTable.Tag))
            ' Both a RennovexTable Tag and a name string parse here, and the Tag is left as the
            ' name.
            tnTable.Tag = ParseTable(tnTable.Tag).ToString
            tnTable.ImageKey = "table"

            ''ENTRY CHECK
            If reference Is Nothing Then
                ' A table node with no entry keeps its text and gets " (0)" added.
                tnTable.Text += " (0)"
                Continue For
            End If

            ''SHELL TABLE NODES
            tnTable.Text = String.Concat(tnTable.Text.Split(" "c).First, " (", tnTable.GetNodeCount(False).ToString(), ")")
            ' Record nodes keep their text and Integer id; only their image key is set again.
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
        ' Nothing happens until a model with an archive exists.
        If node Is Nothing OrElse ViewModel Is Nothing OrElse ViewModel.Archive Is Nothing Then Exit Sub

        ''TABLES, RELATIONS AND ENTRIES OF THE ARCHIVE ITSELF
        If Not TypeOf node.Tag Is String AndAlso Not TypeOf node.Tag Is Integer Then
            SelectArchiveObject(node)
            Exit Sub
        End If

        Select Case node.ImageKey
            Case "entry", "table"
                ' Only record nodes act here; a table node changes neither the entry nor the grid
                ' and only retargets refViewer below.
                If TypeOf node.Tag Is Integer AndAlso node.Parent IsNot Nothing Then
                    ''REPLACE PLUGIN ENTRY with PARENT ENTRY
                    If TypeOf node.Tag Is Integer AndAlso Not ViewModel.Archive.GetArchiveEntry(ParseTable(node.Parent.Tag)).Selected = CType(node.Tag, Integer) Then refViewer.SelectedReference = CType(node.Tag, Integer)
                    ViewModel.Archive.SetSelectedReference(CType(node.Tag, Integer), ParseTable(node.Parent.Tag))

                    ViewModel.Entry = ViewModel.Archive.GetArchiveEntry(ParseTable(node.Parent.Tag))

                    ' The grid now shows the first table of the parent table's entry.
                    SetDataTable(ViewModel.Entry.DataSet.Tables(0))

                    ''SET CURRENT TABLE
                    For Each dat As DataTable In cbTable.Items
                        ' cbTable still lists the tables of the last archive object shown. For a
                        ' DataSet with at most one relation, the entry's first table is selected
                        ' when it is named after the parent table. Otherwise a table with the
                        ' parent's name and exactly three rows is shown when the entry's first
                        ' table is named differently, or the entry's first table is shown when it
                        ' carries the parent's name; the first of these two that applies ends the
                        ' loop.
                        Select Case dat.DataSet.Relations.Count
                            Case 0, 1
                                If ViewModel.Entry.DataSet.Tables(0).TableName = ParseTable(node.Parent.Tag).ToString Then
                                    cbTable.SelectedItem = ViewModel.Entry.DataSet.Tables(0)
                                End If
                            Case Else
                                If dat.TableName.Equals(ParseTable(node.Parent.Tag).ToString) AndAlso dat.Rows.Count = 3 AndAlso Not ViewModel.Entry.DataSet.Tables(0).TableName = ParseTable(node.Parent.Tag).ToString Then
                                    cbTable.SelectedItem = dat
                                    SetDataTable(dat)
                                    Exit For
                                ElseIf Not dat.TableName.Equals(ParseTable(node.Parent.Tag).ToString) AndAlso ViewModel.Entry.DataSet.Tables(0).TableName = ParseTable(node.Parent.Tag).ToString Then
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
        ' A table node's own String tag, or a record's parent tag, names the entry for the
        ' reference viewer.
        refViewer.TableEntry = ViewModel.Archive.GetArchiveEntry(ParseTable(If(TypeOf node.Tag Is String, node.Tag, node.Parent.Tag)))

        propGrid.SelectedObject = node.Tag

        ' The data panel is hidden for table nodes and shown for records and other nodes.
        splitData.Panel2Collapsed = node.ImageKey = "table"
    End Sub

    Private Sub DeleteBrowserDocument()
        If ViewModel Is Nothing Then Exit Sub
        Dim file As String = ViewModel.Name
        ' Only PathTooLongException is caught; any other error deleting the file reaches the
        ' caller.
        Try

            If IO.File.Exists(file) Then IO.File.Delete(file)
        Catch ex As IO.PathTooLongException
            System.Windows.Forms.MessageBox.Show("Length Exception occured trying to delete temporary file " & file)
        End Try
    End Sub

    Private Sub UpdateBrowser()
        If ViewModel Is Nothing Then Exit Sub
        ' The preview file path is ViewModel.Name.
        UpdateBrowser(ViewModel.Entry, ViewModel.Name)
    End Sub

    ''' <summary>
    ''' Writes the preview of the entry's data to file and shows it: HTML made by the options'
    ''' style sheet, or the original XML. Without data the browser is blank.
    ''' </summary>
    Private Sub UpdateBrowser(ByVal ae As ArchiveEntry, ByVal file As String)
        ' With no data or no file name, the old preview is deleted and the browser cleared.
        If ae Is Nothing OrElse ae.DataSet Is Nothing OrElse String.IsNullOrEmpty(file) Then
            DeleteBrowserDocument()
            wbData.Navigate("about:blank")
            Exit Sub
        End If

        Dim html As String
        If ViewModel.Options.ViewXslt Then
            ' Options.Data receives the DataSet before rendering with the style sheet.
            ViewModel.Options.Data = ae.DataSet
            html = New ArchiveToXslt(ae.DataSet, ViewModel.Options.ViewModelXslt).GetDataHtml()
        Else
            ' The raw XML is HTML-encoded inside pre tags, so "<a>" shows literally as text rather
            ' than as markup.
            html = String.Concat("<html><body><pre>", System.Net.WebUtility.HtmlEncode(ae.DataSet.GetXml()), "</pre></body></html>")
        End If

        ' The style sheet output was written to a String (UTF-16); the file is UTF-8.
        IO.File.WriteAllText(file, html.Replace("charset=utf-16", "charset=utf-8"), System.Text.Encoding.UTF8)
        wbData.Navigate(System.IO.Path.GetFullPath(file))
    End Sub

    Private Shared Sub UpdateNodeCount(ByVal node As TreeNode)
        ' The text is cut at its first space and given the direct child count, so "Reference (3)"
        ' with five children becomes "Reference (5)"; the loop below does the same for every
        ' sibling, this node included.
        node.Text = String.Concat(node.Text.Split(" "c).First, " (", node.GetNodeCount(False).ToString(), ")")

        If node.Parent IsNot Nothing Then
            For Each sibling As TreeNode In node.Parent.Nodes
                sibling.Text = String.Concat(sibling.Text.Split(" "c).First, " (", sibling.GetNodeCount(False).ToString(), ")")
            Next
        End If
    End Sub

    ''' <summary>
    ''' Validation errors of the shown entry appear at the data group.
    ''' </summary>
    Private Sub UpdateErrorInformation()
        Dim ae As ArchiveEntry = If(ViewModel Is Nothing, Nothing, ViewModel.Entry)
        ' ErrorProvider clears the icon for an empty string; otherwise each validation error goes
        ' on its own line of the tooltip.
        If ae Is Nothing OrElse ae.IsValid Then
            epMain.SetError(groupData, String.Empty)
        Else
            epMain.SetError(groupData, String.Join(Environment.NewLine, ae.ValidationErrors))
        End If
    End Sub

    Private Sub ExpandAll()
        ' BeginUpdate stops redraws until the whole tree has changed; CollapseAll does the same.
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
    ''' tab's controls are shown first. Tree nodes are matched with Object.Equals, so a reference id
    ''' boxed anew matches the Tag that holds the same id; objects match by identity.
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
        ' Pre-order: a node is tested before its children, so the first match in tree order wins.
        ' Setting SelectedNode raises AfterSelect, which runs SelectionChanged.
        If Object.Equals(node.Tag, obj) Then
            tvArchive.SelectedNode = node
            Return True
        Else
            For Each tn As TreeNode In node.Nodes
                If SelectObject(tn, obj) Then Return True
            Next
        End If
        Return False
    End Function

    Private Sub SearchNext()
        ''LOOK DEEPEST NODE SELECTED FOR CONTINUATION
        Dim node As TreeNode = SearchNextNode(tvArchive.SelectedNode, Me.txSearch.Text, Not m_IncludeSelectedNode)

        ' Also reached when no node is selected, since SearchNextNode returns Nothing for a
        ' Nothing start; the search does not wrap to the top.
        If node Is Nothing Then
            System.Windows.Forms.MessageBox.Show(My.Resources.SearchedToBottom, My.Resources.SearchBottomReached, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        ElseIf Not SearchNextNode(Nothing, Me.txSearch.Text, False) Is node Then
            ''CONTINUE TO SEARCH INCASE ANOTHER ENTRY EXISTS
            m_IncludeSelectedNode = True
        End If

        ' EnsureVisible expands the ancestors and scrolls to the node; selecting it raises
        ' AfterSelect, which shows the node's data.
        node.EnsureVisible()
        tvArchive.SelectedNode = node
        m_IncludeSelectedNode = False
    End Sub

    Private Shared Function SearchNextNode(ByVal currentNode As TreeNode, ByVal criteria As String, ByVal ignoreCurrentNode As Boolean) As TreeNode
        If currentNode Is Nothing Then Return Nothing

        ''QUERY CURRENT NODE AND ITS CHILD NODES
        Dim result As TreeNode = SearchNextChildNode(currentNode, criteria, ignoreCurrentNode)
        ' Order: the current subtree (without the node itself when ignored), then each following
        ' sibling's subtree, then the following siblings of each ancestor in turn. From B with
        ' child B1, sibling C and parent A followed by D, the order is B1, C and its subtree, then
        ' D and its subtree.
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

        ' A node is tested before its children; children are always tested, even when the node
        ' itself is ignored.
        If Not ignoreCurrentNode AndAlso IsMatch(currentNode, criteria) Then
            ''CHECK FOR A MATCH AT CURRENT LEVEL FIRST
            Return currentNode
        End If

        ''QUERY EACH CHILD NODE
        For Each child As TreeNode In currentNode.Nodes
            Dim searchResult As TreeNode = SearchNextChildNode(child, criteria, False)

            If searchResult IsNot Nothing Then
                Return searchResult
            End If
        Next

        Return Nothing
    End Function

    Private Shared Function IsMatch(ByVal node As TreeNode, ByVal criteria As String) As Boolean
        ' A node matches on its text, its Tag as text or its parent's text; Check turns Nothing
        ' into an empty string.
        Return IsMatch(criteria, Check(node.Text), Check(Convert.ToString(node.Tag)), Check(If(node.Parent Is Nothing, Nothing, node.Parent.Text)))
    End Function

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
        ' Gives InStr empty text instead of Nothing.
        Return If(String.IsNullOrEmpty(s), String.Empty, s)
    End Function

    Private Shared Sub UpdateRowNumbers(ByVal dataGridView As DataGridView)
        ''UPDATE LINE NUMBERS DISPLAYED OF VALUES IN GRID
        For Each r As DataGridViewRow In dataGridView.Rows
            ' Only empty headers are set, so a header keeps its number once given; row index 0
            ' shows "1".
            If r.HeaderCell.Value Is Nothing Then
                r.HeaderCell.Value = CStr((r.Index + 1))
            End If
        Next
    End Sub

#End Region

End Class
End Namespace
