Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core
Imports Jalnoto.Rennovex.Framework.Core.UI

Namespace RennovexId
''' <summary>
''' Edits a profile's table selection. Tables are read on a background worker and shown in a grid
''' with a CHECKED column. Each change is written to the profile's filter config without waiting for
''' OK.
''' </summary>
Partial Public Class ProfileFilterEditor

#Region " Types "

    ''' <summary>
    ''' Carries the worker's output back to the UI thread, where the grid is bound.
    ''' </summary>
    Private Class RebuildResult

        Public Property Archive As Archive

        Public Property View As DataView

    End Class

#End Region

#Region " Fields "

    Private m_Profile As ProfileConfiguration

    Private m_Archive As Archive

    ''' <summary>
    ''' The last save started; OK waits for it.
    ''' </summary>
    Private m_SaveTask As Task

#End Region

#Region " Ctor "

    Public Sub New(ByVal profile As ProfileConfiguration)
        InitializeComponent()
        Me.Profile = profile
    End Sub

#End Region

#Region " Properties "

    Private Property Profile As ProfileConfiguration
        Get
            Return m_Profile
        End Get
        Set(ByVal value As ProfileConfiguration)
            m_Profile = value
        End Set
    End Property

    Private Property SelectionCount As Integer

    ''' <summary>
    ''' -1 means no data is bound yet. It differs from 0, which is a bound view whose filter hides
    ''' every row.
    ''' </summary>
    Private ReadOnly Property RowCount As Integer
        Get
            If gridData.DataSource IsNot Nothing Then
                Return DirectCast(gridData.DataSource, DataView).Count
            Else
                Return -1
            End If
        End Get
    End Property

#End Region

#Region " Control Events "

    Private Sub ProfileFilterEditor_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        DisposeMe()
    End Sub

#End Region

#Region " BGWorker Events "

    Private Sub bgLoad_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgLoad.DoWork
        e.Result = RebuildData()
    End Sub

    Private Sub bgLoad_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgLoad.RunWorkerCompleted
        ' A form closed during the load binds nothing and releases the archive loaded for it.
        If Me.IsDisposed Then
            If e.Error Is Nothing Then DirectCast(e.Result, RebuildResult).Archive.Dispose()
            Exit Sub
        End If
        ' A failed load leaves the grid unbound and shows its error in the status bar.
        If e.Error IsNot Nothing Then
            tslState.Text = e.Error.GetBaseException().Message
            Exit Sub
        End If
        Dim res = TryCast(e.Result, RebuildResult)
        ' m_Archive must be set before the grid is bound, because the check handlers and
        ' SaveFilterRules look up tables in it.
        m_Archive = res.Archive
        UpdateUI(res.View)
        CheckControlState()
    End Sub

    Private Sub bgLoad_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgLoad.ProgressChanged
        tslState.Text = String.Format(My.Resources.RennovexId_ProfileFilterEditor_State_LoadingData, e.UserState)
    End Sub

#End Region

#Region " Filter-Events "

    Private Sub txFilter_TextChanged(sender As Object, e As EventArgs) Handles txFilter.TextChanged
        ' Before loading finishes there is no DataSource, so typing is ignored.
        Dim data = DirectCast(gridData.DataSource, DataView)
        If data IsNot Nothing Then
            ' Quotes are doubled for the RowFilter literal, and the wildcards and brackets are put
            ' in brackets, so they match as themselves. Every word must occur in TABLE_NAME.
            ' For example, "ord item" becomes TABLE_NAME LIKE '%ord%' AND TABLE_NAME LIKE
            ' '%item%'.
            Dim txt = System.Text.RegularExpressions.Regex.Replace(txFilter.Text.Trim, "[\[\]*%]", "[$0]").Replace("'", "''")
            If txt.Length > 0 Then
                Dim filter = String.Format("TABLE_NAME LIKE '%{0}%'", String.Join("%' AND TABLE_NAME LIKE '%", Split(txt)))
                data.RowFilter = filter
            Else
                data.RowFilter = String.Empty
            End If
            ' "Checked only" is added to the text filter.
            If miShowCheckedOnly.Checked Then
                data.RowFilter = String.Concat(If(data.RowFilter.Length > 0, "(" & data.RowFilter & ") AND ", String.Empty), "CHECKED = True")
            End If
        End If
    End Sub

    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        'Reluctant implementation :)
        txFilter.Text = String.Empty
    End Sub

#End Region

#Region " Grid-Events "

    Private Sub gridData_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles gridData.CellContentClick
        ' Commits a checkbox click at once. Otherwise CellValueChanged would fire only when the
        ' cell loses focus.
        gridData.EndEdit()
    End Sub

    Private Sub gridData_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles gridData.CellValueChanged
        ' A header cell (row -1) has no row behind it.
        If e.RowIndex < 0 Then Exit Sub
        Dim row = DirectCast(gridData.Rows(e.RowIndex).DataBoundItem, DataRowView).Row
        ' Commits the row edit, so the saves and the count, which read the table, see the new value.
        Me.BindingContext(gridData.DataSource).EndCurrentEdit()
        RowChanged(row)
        CheckControlState()
    End Sub

    Private Sub miCheckAll_Click(sender As Object, e As EventArgs) Handles miCheckAll.Click
        SetChecked(True)
        CheckControlState()
    End Sub

    Private Sub miUncheckAll_Click(sender As Object, e As EventArgs) Handles miUncheckAll.Click
        SetChecked(False)
        CheckControlState()
    End Sub

    Private Sub miShowCheckedOnly_Click(sender As Object, e As EventArgs) Handles miShowCheckedOnly.Click
        ' The menu item does not check on click by itself.
        miShowCheckedOnly.Checked = Not miShowCheckedOnly.Checked
        FilterData()
        CheckControlState()
    End Sub

    Private Sub miUseRelations_Click(sender As Object, e As EventArgs) Handles miUseRelations.Click
        AddRelatedTables()
        CheckControlState()
    End Sub

#End Region

#Region " Helper methods "

    Protected Overrides Sub RestoreSettings()
        MyBase.RestoreSettings()
        ' Runs after the base settings are restored. RunWorkerAsync throws while the worker is
        ' busy, so only one load may be pending.
        ReloadDataAsync()
    End Sub

    Private Sub ReloadDataAsync()
        bgLoad.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so it touches no controls and reports only through
    ''' ReportProgress. It opens a new connection from the profile.
    ''' </summary>
    Private Function RebuildData() As RebuildResult
        Dim ret = New RebuildResult()

        'Get new data
        ret.Archive = Archive.FromDB(Me.Profile.GetConnection.Create())

        'Create column structure for table data
        Dim tblTables = New DataTable()
        Dim ds = New DataSet()
        ds.Tables.Add(tblTables)
        ' CHECKED is added before the schema columns. UpdateUI also forces it to display first.
        tblTables.Columns.Add(New DataColumn("CHECKED", GetType(Boolean)) With {.Caption = "Status"})
        Archive.BuildDataTable(tblTables)

        'Fill table data
        For Each tbl In ret.Archive.Tables
            ' Reports every 50th table. For 120 tables this gives "0/120", "50/120" and "100/120".
            If ret.Archive.Tables.IndexOf(tbl) Mod 50 = 0 Then
                bgLoad.ReportProgress(1, String.Format("{0}/{1}", ret.Archive.Tables.IndexOf(tbl), ret.Archive.Tables.Count))
            End If
            Dim row = tblTables.NewRow
            row("TABLE_NAME") = tbl.Name
            row("TABLE_CAT") = tbl.CatalogName
            row("TABLE_TYPE") = tbl.TableType
            row("TABLE_SCHEMA") = tbl.Schema
            ' Tables that already have an Element start checked.
            If tbl.Element IsNot Nothing Then
                row("CHECKED") = 1
            Else
                row("CHECKED") = 0
            End If
            tblTables.Rows.Add(row)
            ' Each row is left Unchanged, so only the user's later edits are pending changes.
            tblTables.AcceptChanges()
        Next

        'Get data-view
        Dim view = New DataView(tblTables) With {.AllowNew = False, .AllowEdit = True, .AllowDelete = False}

        'Apply loaded filter-rules
        ApplyFilterRules(view)

        'Create article data columns
        Dim tblArticles = New DataTable()
        Archive.BuildDataTable(tblArticles, True)
        ret.Archive.Articles.CreateColumns(tblArticles)
        view.Table.DataSet.Tables.Add(tblArticles)

        'Save data error resistent
        AddHandler view.ListChanged, Sub(s, args) SaveFilterRules(view)

        'Data is set in main thread on form itself, because ui in detachted threads about after the first step
        ret.View = view

        Return ret
    End Function

    Private Sub UpdateUI(ByVal data As DataView)
        'Set grid data
        gridData.DataSource = data
        ' Every change of a row, also one hidden by a filter, updates the count.
        AddHandler data.ListChanged, Sub(s, args) UpdateSelectionCount()

        'Set view settings
        gridData.Columns("CHECKED").SortMode = DataGridViewColumnSortMode.NotSortable

        ' Only text columns can be sorted, and they are titled with their column names. The
        ' CHECKED checkbox column stays unsortable.
        For Each col As DataGridViewColumn In gridData.Columns
            If TypeOf col Is DataGridViewTextBoxColumn Then
                col.SortMode = DataGridViewColumnSortMode.Automatic
                col.HeaderText = col.DataPropertyName
            End If
        Next

        gridData.Columns("CHECKED").DisplayIndex = 0

        'Clear selection
        gridData.ClearSelection()

        'Mark grid-data as clean
        gridData.EndEdit()

        'Filter displayed data if needed
        If miShowCheckedOnly.Checked Then
            FilterData()
        End If
    End Sub

    Private Sub ApplyFilterRules(ByVal data As DataView)
        'Check if we got tables
        If Me.Profile.DataFilter Is Nothing OrElse Me.Profile.DataFilter.Config Is Nothing Then
            Exit Sub
        End If

        If Me.Profile.DataFilter.Config.ValidatedTables Is Nothing OrElse Me.Profile.DataFilter.Config.ValidatedTables.Count = 0 Then
            Exit Sub
        End If

        'Check in grid-data whether corresponding table is available
        For Each tbl In Me.Profile.DataFilter.Config.ValidatedTables
            ' LIKE without wildcards compares the whole name. A name found in several catalogs or
            ' schemas matches more than once and is left as it is.
            Dim rows = data.Table.Select(String.Format("TABLE_NAME LIKE '{0}'", tbl.Name.Replace("'", "''")))
            If rows.Length = 1 Then
                rows(0)("CHECKED") = 1
            End If
        Next
    End Sub

    Private Sub SaveFilterRules(ByVal data As DataView)
        ' The checked rows are taken here, on the thread that edits them, and each save waits for
        ' the one before (also one that failed), so the newest selection is written last.
        Dim rows = data.Table.Select("CHECKED = True")
        Dim previous = m_SaveTask
        m_SaveTask = Task.Factory.StartNew(Sub()
                                  If previous IsNot Nothing Then Task.WaitAny(previous)
                                  ' Runs on a thread-pool task. The config is rebuilt from every
                                  ' checked row. TableType is copied when m_Archive has a
                                  ' table with the same catalog, schema and name.
                                  Me.Profile.DataFilter.Config = ProfileFilterWorker.CreateConfig(rows.Select(Function(r) As Table
                                                                                                                                              Dim tbl = New Table() With {.CatalogName = DirectCast(r("TABLE_CAT"), String), _
                                                                                                                                                                          .Schema = DirectCast(r("TABLE_SCHEMA"), String), _
                                                                                                                                                                          .Name = DirectCast(r("TABLE_NAME"), String)}
                                                                                                                                              Dim archiveTable = Me.m_Archive.Tables.Find(Function(t) t.CatalogName = tbl.CatalogName AndAlso t.Schema = tbl.Schema AndAlso t.Name = tbl.Name)
                                                                                                                                              If archiveTable IsNot Nothing Then
                                                                                                                                                  tbl.TableType = archiveTable.TableType
                                                                                                                                              End If
                                                                                                                                              Return tbl
                                                                                                                                          End Function))
                              End Sub)

    End Sub

#End Region

#Region " Checked Handler "

    Private Sub RowChanged(ByVal row As DataRow)
        ' CInt(True) is -1 in Visual Basic, so Abs is needed. Checking a row checks its parents,
        ' and unchecking a row unchecks its children.
        If Math.Abs(CInt(row("CHECKED"))) > 0 Then
            CheckParents(row)

        Else
            UncheckChildren(row)

        End If
        ' Saving reads the whole table, so rows hidden by the search filter are saved too.
        SaveFilterRules(row.Table.DefaultView)
    End Sub

    Private Sub CheckParents(ByVal row As DataRow)
        Dim parents = SearchParents(Me.m_Archive.Tables.Find(Function(t) t.CatalogName = DirectCast(row("TABLE_CAT"), String) AndAlso t.Schema = DirectCast(row("TABLE_SCHEMA"), String) AndAlso t.Name = DirectCast(row("TABLE_NAME"), String)))
        If parents Is Nothing Then Exit Sub
        For Each tbl In parents
            SetChecked(tbl, True)
        Next
    End Sub

    Private Sub UncheckChildren(ByVal row As DataRow)
        Dim children = SearchChildren(Me.m_Archive.Tables.Find(Function(t) t.CatalogName = DirectCast(row("TABLE_CAT"), String) AndAlso t.Schema = DirectCast(row("TABLE_SCHEMA"), String) AndAlso t.Name = DirectCast(row("TABLE_NAME"), String)))
        If children Is Nothing Then Exit Sub
        For Each tbl In children
            SetChecked(tbl, False)
        Next
    End Sub

    ''' <summary>
    ''' Changes the archive element, not the grid row.
    ''' </summary>
    Private Sub SetChecked(ByVal tbl As Table, ByVal checked As Boolean)
        If tbl IsNot Nothing AndAlso tbl.Element IsNot Nothing Then
            tbl.Element.Checked = checked
        End If
    End Sub

    Private Sub SetChecked(ByVal checked As Boolean)
        Dim view = DirectCast(gridData.DataSource, DataView)
        If view Is Nothing Then Exit Sub
        ' Only rows visible through the current RowFilter are changed.
        For Each row As DataRowView In view
            row("CHECKED") = If(checked, 1, 0)
        Next
    End Sub

    ''' <summary>
    ''' Every table the given one depends on, following the relations up to their roots. A
    ''' recursion (a table referring to itself) adds nothing.
    ''' </summary>
    Private Function SearchParents(ByVal tbl As Table) As IList(Of Table)
        Dim parents As IList(Of Table) = Nothing
        If tbl Is Nothing Then Return parents
        parents = New List(Of Table)
        Dim pending As New Queue(Of Table)
        pending.Enqueue(tbl)
        While pending.Count > 0
            For Each rel In Me.m_Archive.Relations.GetParentRelations(pending.Dequeue())
                If IsRecursion(rel) OrElse rel.ParentTable Is Nothing OrElse rel.ParentTable Is tbl OrElse parents.Contains(rel.ParentTable) Then Continue For
                parents.Add(rel.ParentTable)
                pending.Enqueue(rel.ParentTable)
            Next
        End While
        Return parents
    End Function

    ''' <summary>
    ''' Every table that depends on the given one, following the relations down to their leaves.
    ''' </summary>
    Private Function SearchChildren(ByVal tbl As Table) As IList(Of Table)
        Dim children As IList(Of Table) = Nothing
        If tbl Is Nothing Then Return children
        children = New List(Of Table)
        Dim pending As New Queue(Of Table)
        pending.Enqueue(tbl)
        While pending.Count > 0
            For Each rel In Me.m_Archive.Relations.GetChildRelations(pending.Dequeue())
                If IsRecursion(rel) OrElse rel.ChildTable Is Nothing OrElse rel.ChildTable Is tbl OrElse children.Contains(rel.ChildTable) Then Continue For
                children.Add(rel.ChildTable)
                pending.Enqueue(rel.ChildTable)
            Next
        End While
        Return children
    End Function

    ''' <summary>
    ''' Checks in the grid every table that a checked table depends on.
    ''' </summary>
    Private Sub AddRelatedTables()
        Dim view = DirectCast(gridData.DataSource, DataView)
        If view Is Nothing OrElse m_Archive Is Nothing Then Exit Sub
        For Each row As DataRow In view.Table.Select("CHECKED = True")
            Dim parents = SearchParents(Me.m_Archive.Tables.Find(Function(t) t.CatalogName = TryCast(row("TABLE_CAT"), String) AndAlso t.Schema = TryCast(row("TABLE_SCHEMA"), String) AndAlso t.Name = TryCast(row("TABLE_NAME"), String)))
            If parents Is Nothing Then Continue For
            For Each tbl In parents
                For Each parentRow As DataRow In view.Table.Rows
                    If TryCast(parentRow("TABLE_NAME"), String) = tbl.Name AndAlso TryCast(parentRow("TABLE_CAT"), String) = tbl.CatalogName AndAlso TryCast(parentRow("TABLE_SCHEMA"), String) = tbl.Schema Then
                        parentRow("CHECKED") = True
                    End If
                Next
            Next
        Next
    End Sub

    Private Shared Function IsBuildingBlock(ByVal rel As Relation) As Boolean
        Return rel IsNot Nothing AndAlso rel.Type = RelationType.BuildingBlock
    End Function

    Private Shared Function IsRecursion(ByVal rel As Relation) As Boolean
        Return rel IsNot Nothing AndAlso rel.Type = RelationType.Recersion
    End Function

    Private Shared Function IsMN(ByVal rel As Relation) As Boolean
        Return rel IsNot Nothing AndAlso rel.Type = RelationType.Recersion
    End Function

    Private Shared Function IsMN(ByVal tbl As Table) As Boolean
        Return tbl IsNot Nothing AndAlso tbl.Element IsNot Nothing
    End Function

#End Region

#Region " Filter "

    ''' <summary>
    ''' Applies the text filter and, when "checked only" is on, shows only checked tables.
    ''' </summary>
    Private Sub FilterData()
        txFilter_TextChanged(txFilter, EventArgs.Empty)
    End Sub

#End Region

#Region " Selection checks "

    ''' <summary>
    ''' Counts the checked tables (also those hidden by a filter) and shows "checked/all" in the
    ''' status bar.
    ''' </summary>
    Private Sub UpdateSelectionCount()
        Dim view = TryCast(gridData.DataSource, DataView)
        If view Is Nothing Then
            SelectionCount = 0
            Exit Sub
        End If
        SelectionCount = view.Table.Select("CHECKED = True").Length
        tslState.Text = String.Format("{0}/{1}", SelectionCount, view.Table.Rows.Count)
    End Sub

#End Region

#Region " UI management "

    Private Sub CheckControlState()
        cmdOK.Enabled = True
        UpdateSelectionCount()
    End Sub

    ''' <summary>
    ''' Writes the final selection into the profile's data filter and waits until every pending
    ''' save is done, then closes with OK.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        gridData.EndEdit()
        Dim view = TryCast(gridData.DataSource, DataView)
        If view IsNot Nothing Then
            SaveFilterRules(view)
            m_SaveTask.Wait()
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub DisposeMe()
        ' Releases the archive loaded by the worker once the form has closed.
        If m_Archive IsNot Nothing Then
            m_Archive.Dispose()
            m_Archive = Nothing
        End If
    End Sub


#End Region


End Class
End Namespace
