Imports System.Windows.Forms
Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core
Imports Jalnoto.Rennovex.Framework.Core.Interfaces
Imports Jalnoto.Rennovex.Framework.Core.UI.DefaultUI
Imports Jalnoto.Rennovex.Framework.Core.UI.Model

Namespace CoreUI

    ''' <summary>A communicator the profile dialog can add; it sends nothing.</summary>
    Public Class CoreUIDialogCommunicator
        Implements ICommunicator

        ''' <summary>
        ''' Nothing here means this communicator offers no configuration UI.
        ''' </summary>
        Public ReadOnly Property ConfigurationUI As IConfigurationUI Implements IExtensionComponent.ConfigurationUI
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IPlugIn.Name
            Get
                Return "CoreUI communicator"
            End Get
        End Property

        Public ReadOnly Property Description As String Implements IPlugIn.Description
            Get
                Return "Sends nothing."
            End Get
        End Property

        Public Function Send(ByVal profile As ProfileConfiguration, ByVal originalData As Archive, ByVal transformedData As String) As Boolean Implements ICommunicator.Send
            ' Reports success without sending anything.
            Return True
        End Function

        Public Function Receive(ByVal profile As ProfileConfiguration) As String Implements ICommunicator.Receive
            Return Nothing
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>The dialog's model with the name prompt answered by the test.</summary>
    Friend Class AnsweringDialogModel
        Inherits ProfileConfigurationDialogModel

        ''' <summary>
        ''' Returned for every name prompt. Nothing or a blank string stands for a cancelled or
        ''' empty entry, as the tests below use it.
        ''' </summary>
        Public Answer As String

        Public Sub New(ByVal framework As RennovexFramework)
            MyBase.New(framework)
        End Sub

        ''' <summary>
        ''' Replacing the interactive prompt lets the model's profile operations run without any
        ''' window.
        ''' </summary>
        Protected Overrides Function AskProfileName(ByVal text As String, ByVal title As String, ByVal value As String) As String
            Return Answer
        End Function
    End Class

    ''' <summary>The archive viewer with its error messages kept instead of shown.</summary>
    Friend Class RecordingArchiveViewer
        Inherits ArchiveViewerDialog

        ''' <summary>
        ''' Each text given to ShowErrorMessage, in order. The tests expect it to stay empty for
        ''' valid archives and to hold one entry for a file that is not an archive.
        ''' </summary>
        Public ReadOnly Errors As New List(Of String)

        Protected Overrides Sub ShowErrorMessage(ByVal text As String)
            ' Not calling the base keeps a message box from blocking the dialog's modal loop.
            Errors.Add(text)
        End Sub
    End Class

    Public Class DialogTests

        ''' <summary>Runs check on the first tick of the modal loop of the next form shown, then closes it.</summary>
        Private Shared Sub OnShown(ByVal check As Action(Of Form))
            ' The timer is started before the dialog is shown and ticks inside its modal loop. The
            ' 300 ms interval gives ShowDialog time to create and show the form before the check
            ' runs.
            Dim timer As New Timer With {.Interval = 300}
            AddHandler timer.Tick, Sub()
                                       ' Stopped first, so a check that runs long or shows another
                                       ' form does not re-enter the handler.
                                       timer.Stop()
                                       ' The newest open form is taken to be the dialog just
                                       ' shown.
                                       Dim frm As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault()
                                       Try
                                           If frm IsNot Nothing Then check(frm)
                                       Finally
                                           ' Closes the form only if the check has not already
                                           ' ended the dialog, for example by clicking OK, so
                                           ' ShowDialog returns and the test cannot hang. Running
                                           ' in Finally, this and the timer disposal happen even
                                           ' when the check throws.
                                           If frm IsNot Nothing AndAlso frm.DialogResult = DialogResult.None Then frm.Close()
                                           timer.Dispose()
                                       End Try
                                   End Sub
            timer.Start()
        End Sub

        Private Shared Function FindControl(Of T As Control)(ByVal frm As Form, ByVal name As String) As T
            ' Searches nested controls by name. First throws if no control has the name, and
            ' DirectCast throws if it has a different type.
            Return DirectCast(frm.Controls.Find(name, True).First(), T)
        End Function

        <Fact>
        Public Sub ProfileModel_NewProfileWithCommunicator_IsSavedAndListedAgain()
            Dim storage As New Core.CoreStorage
            ' The test reads the same storage directly afterwards to see what Save wrote.
            Dim fw As New RennovexFramework(storage)
            Dim model As New AnsweringDialogModel(fw) With {.Answer = "Daily"}
            ' Loads the stored profiles before any change is made.
            model.Refresh()

            ' NewProfile gets the name from AskProfileName, here "Daily".
            model.NewProfile()
            model.SelectedProfile.CommunicatorStackModel.Add(New CoreUIDialogCommunicator)
            model.Save()

            Assert.True(storage.Profiles.ContainsKey("Daily"))
            ' A second model on the same framework reads the profiles again. This shows that the
            ' communicator came back from storage and was not merely held by the first model.
            Dim reopened As New AnsweringDialogModel(fw)
            reopened.Refresh()
            Dim profile As ProfileConfigurationModel = reopened.Profiles.Single()
            Assert.Equal("Daily", profile.Name)
            Assert.IsType(Of CoreUIDialogCommunicator)(profile.CommunicatorStackModel.PlugIns.Single())
            ' A freshly loaded model reports no unsaved changes.
            Assert.False(reopened.HasChanges)
        End Sub

        <Fact>
        Public Sub ProfileModel_CancelledOrEmptyName_CreatesNoProfile()
            Dim model As New AnsweringDialogModel(New RennovexFramework(New Core.CoreStorage))
            model.Refresh()

            ' Nothing stands for a cancelled prompt and "   " for a name of blanks only. The test
            ' expects neither to create or select a profile.
            model.Answer = Nothing
            model.NewProfile()
            model.Answer = "   "
            model.NewProfile()

            Assert.Empty(model.Profiles)
            Assert.Null(model.SelectedProfile)
        End Sub

        <Fact>
        Public Sub ProfileModel_CloneIsSavedUnderItsNameAndDeleted()
            Dim storage As New Core.CoreStorage
            Dim fw As New RennovexFramework(storage)
            Dim source As New ProfileConfiguration(fw) With {.Name = "Daily", .Description = "every day"}
            ' Seeds storage directly with the source profile's data, keyed by its name.
            storage.Profiles("Daily") = source.ConfigurationData
            Dim model As New AnsweringDialogModel(fw) With {.Answer = "Weekly"}
            model.Refresh()

            ' Clones the selected profile, Daily, under the answered name Weekly. After Save, the
            ' clone read back from storage carries the source's description.
            model.CloneProfile()
            model.Save()
            Assert.Equal("every day", New ProfileConfiguration(fw, storage.Profiles("Weekly")).Description)

            ' Deletes the selected clone. Daily remains and becomes the selection again.
            model.Delete()
            Assert.False(storage.Profiles.ContainsKey("Weekly"))
            Assert.True(storage.Profiles.ContainsKey("Daily"))
            Assert.Equal("Daily", model.SelectedProfile.Name)
        End Sub

        <Fact>
        Public Sub ManageProfiles_DialogListsStoredProfiles()
            Dim storage As New Core.CoreStorage
            Dim fw As New RennovexFramework(storage)
            storage.Profiles("Daily") = New ProfileConfiguration(fw) With {.Name = "Daily"}.ConfigurationData
            Dim listed As New List(Of String)
            Dim shownName As String = Nothing

            ' Registered before the call, because ManageProfileConfigurations blocks in the
            ' dialog's modal loop until OnShown closes it.
            OnShown(Sub(frm)
                        For Each item As Object In FindControl(Of ListBox)(frm, "listProfiles").Items
                            listed.Add(item.ToString())
                        Next
                        shownName = FindControl(Of TextBox)(frm, "txName").Text
                    End Sub)
            fw.ManageProfileConfigurations(Nothing)

            Assert.Equal(New String() {"Daily"}, listed.ToArray())
            ' The stored profile is expected to be selected on open, with its name shown in
            ' txName.
            Assert.Equal("Daily", shownName)
        End Sub

        <Fact>
        Public Sub PlugInChooser_ReturnsTheChosenPlugInEachTimeShown()
            Dim first As New CoreUIDialogCommunicator
            Dim second As New CoreUIDialogCommunicator
            Dim shown As New List(Of Integer)
            Dim chosen As New List(Of ICommunicator)

            ' Declared outside the Using so IsDisposed can be checked afterwards. The same dialog
            ' instance is shown twice.
            Dim dlg As New PlugInChooserDialog
            Using dlg
                For i As Integer = 1 To 2
                    ' Each pass registers its own timer, since OnShown stops its timer after one
                    ' tick.
                    OnShown(Sub(frm)
                                Dim view As ListView = FindControl(Of ListView)(frm, "viewPlugIns")
                                shown.Add(view.Items.Count)
                                ' Index 1 is the second plug-in, as the items follow the order of
                                ' the list passed in.
                                view.Items(1).Selected = True
                                FindControl(Of Button)(frm, "cmdOK").PerformClick()
                            End Sub)
                    ' The generic ShowDialog returns the plug-in chosen when OK is clicked.
                    chosen.Add(dlg.ShowDialog(Of ICommunicator)(Nothing, New List(Of ICommunicator) From {first, second}))
                Next
            End Using

            ' Two items on both showings shows that the list is rebuilt each time, not appended
            ' to.
            Assert.Equal({2, 2}, shown.ToArray())
            Assert.Equal({second, second}, chosen.ToArray())
            Assert.True(dlg.IsDisposed)
        End Sub

        <Fact>
        Public Sub PlugInList_RemoveRebindsTheListAndNoSelectionDoesNothing()
            Dim fw As New RennovexFramework(New Core.CoreStorage)
            Dim profile As New ProfileConfigurationModel(fw, New ProfileConfiguration(fw) With {.Name = "Daily"}, False)
            profile.CommunicatorStackModel.Add(New CoreUIDialogCommunicator)
            profile.CommunicatorStackModel.Add(New CoreUIDialogCommunicator)

            ' Communicator mode makes the control work on the profile's communicator stack.
            Using frm As New Form, list As New PlugInListControl With {.Mode = PlugInListControl.PlugInType.Communicator}
                frm.Controls.Add(list)
                ' PerformClick raises Click only when the button can be selected, which requires
                ' the form to be shown.
                frm.Show()
                ' Without a profile or a selection the buttons change nothing
                For Each name As String In {"cmdRemove", "cmdUp", "cmdDown"}
                    DirectCast(list.Controls.Find(name, True).First(), Button).PerformClick()
                Next
                list.Model = profile
                ' Selects the second of the two communicators. Removing it is expected to leave
                ' one item in both the list box and the model.
                list.SelectedIndex = 1
                DirectCast(list.Controls.Find("cmdRemove", True).First(), Button).PerformClick()

                Assert.Equal(1, DirectCast(list.Controls.Find("listItems", True).First(), ListBox).Items.Count)
                Assert.Single(profile.CommunicatorStackModel.PlugIns)
            End Using
        End Sub

        <Fact>
        Public Sub ObjectViewer_SearchGoesOnFromTheSelectedNodeAndWrapsAround()
            Dim found As New List(Of String)
            Dim failure As Exception = Nothing

            ' Exceptions from the check are stored in failure and asserted after ShowDialog
            ' returns, instead of escaping from the timer handler.
            Using dlg As New ObjectViewerDialog
                OnShown(Sub(frm)
                            Try
                                Dim search As WatermarkTextBox = FindControl(Of WatermarkTextBox)(frm, "txSearch")
                                search.WatermarkText = String.Empty
                                search.Text = "alpha"
                                ' Nothing is selected at first
                                For i As Integer = 1 To 3
                                    ' Each search starts after the selected node. The first finds
                                    ' [0] alpha, the second skips [1] beta and finds [2] alpha2,
                                    ' which also contains "alpha", and the third wraps around to
                                    ' [0] alpha.
                                    FindControl(Of Button)(frm, "cmdSearch").PerformClick()
                                    found.Add(FindControl(Of TreeView)(frm, "tvObject").SelectedNode.Text)
                                Next
                            Catch ex As Exception
                                failure = ex
                            End Try
                        End Sub)
                ' The nodes are expected to read as the item's index in brackets followed by its
                ' text.
                dlg.ShowDialog(Nothing, New RennovexFramework(New Core.CoreStorage), New List(Of String) From {"alpha", "beta", "alpha2"})
            End Using

            Assert.Null(failure)
            Assert.Equal({"[0] alpha", "[2] alpha2", "[0] alpha"}, found.ToArray())
        End Sub

        ''' <summary>
        ''' Builds an archive with one table, Person, whose single entry holds two rows, and saves
        ''' it to the given file.
        ''' </summary>
        Private Shared Function WriteArchive(ByVal file As String) As String
            Using arch As New Archive
                arch.LoadStructure("<structure><table name=""Person""><column name=""ID"" type=""Int"" allowNull=""false"" /><column name=""Name"" type=""String"" length=""50"" /></table></structure>")
                Dim ds As New DataSet("RennovexData")
                Dim dt As DataTable = ds.Tables.Add("Person")
                dt.Columns.Add("ID", GetType(Integer))
                dt.Columns.Add("Name", GetType(String))
                dt.Rows.Add(1, "Muster")
                dt.Rows.Add(2, "Beispiel")
                Dim sw As New StringWriter
                ' WriteSchema writes the column types along with the rows.
                ds.WriteXml(sw, XmlWriteMode.WriteSchema)
                arch.AddDataEx(sw.ToString(), "Person", "Person")
                ' The fixed file name in the temp folder is overwritten on every run.
                arch.SaveToFile(file)
            End Using
            Return file
        End Function

        <Fact>
        Public Sub ArchiveViewer_ShowsTableRowsAndWritesPreview()
            Dim file As String = WriteArchive(Path.Combine(Path.GetTempPath(), "CoreUIViewer.smx"))
            Dim previewRoot As String = Path.Combine(Path.GetTempPath(), "RennovexFramework")
            ' Deletes earlier ArchiveViewer.html previews, so any preview read later can only come
            ' from this run.
            If Directory.Exists(previewRoot) Then
                For Each stale As String In Directory.GetFiles(previewRoot, "ArchiveViewer.html", SearchOption.AllDirectories)
                    IO.File.Delete(stale)
                Next
            End If
            Dim rows As Integer = -1
            Dim preview As String = Nothing
            Dim tree As New List(Of String)
            Dim title As String = Nothing

            Using dlg As New RecordingArchiveViewer
                OnShown(Sub(frm)
                            title = frm.Text
                            Dim tv As TreeView = FindControl(Of TreeView)(frm, "tvArchive")
                            For Each n As TreeNode In tv.Nodes(0).Nodes
                                tree.Add(n.Text)
                            Next
                            ' Selecting the first node under the first group is expected to fill
                            ' the grid with the entry's two rows and write the HTML preview.
                            tv.SelectedNode = tv.Nodes(0).Nodes(0).Nodes(0)
                            rows = FindControl(Of DataGridView)(frm, "gridData").RowCount
                            ' The preview can sit in any subfolder, so all matching files are read
                            ' and joined.
                            preview = String.Join("", Directory.GetFiles(previewRoot, "ArchiveViewer.html", SearchOption.AllDirectories).Select(Function(f) IO.File.ReadAllText(f)))
                        End Sub)
                dlg.ShowDialog(Nothing, New RennovexFramework(New Core.CoreStorage), New Archive With {.Path = file})
                Assert.Empty(dlg.Errors)
            End Using

            ' Tables, relations and entries of the archive, with their counts.
            Assert.StartsWith("CoreUIViewer.smx", title)
            Assert.Equal(3, tree.Count)
            Assert.EndsWith("(1)", tree(0))
            Assert.EndsWith("(0)", tree(1))
            Assert.EndsWith("(1)", tree(2))
            ' Two rows, Muster and Beispiel.
            Assert.Equal(2, rows)
            Assert.Contains("<td>Beispiel</td>", preview)
        End Sub

        ''' <summary>
        ''' Reference tables: the rows of Reference point at DataType rows 1 and 2 (its column
        ''' Reference), DataType belongs to BitWord, which has no rows.
        ''' </summary>
        Private Shared Function WriteReferenceArchive(ByVal file As String) As String
            Using arch As New Archive
                arch.LoadStructure("<structure>" &
                    "<table name=""Reference""><column name=""REFERENCE_TEXT"" type=""String"" length=""20"" /><column name=""REFERENCE_ID"" type=""Int"" /><column name=""Reference"" type=""Int"" /></table>" &
                    "<table name=""DataType""><column name=""REFERENCE_TEXT"" type=""String"" length=""20"" /><column name=""REFERENCE_ID"" type=""Int"" /><column name=""BitWord"" type=""Int"" /></table>" &
                    "<table name=""BitWord""><column name=""REFERENCE_TEXT"" type=""String"" length=""20"" /><column name=""REFERENCE_ID"" type=""Int"" /></table>" &
                    "<relation name=""ReferenceType"" parent=""DataType"" child=""Reference""><key parent=""REFERENCE_ID"" child=""Reference"" /></relation>" &
                    "<relation name=""TypeWord"" parent=""BitWord"" child=""DataType""><key parent=""REFERENCE_ID"" child=""BitWord"" /></relation>" &
                    "</structure>")
                ' Only Reference and DataType get rows. BitWord stays empty.
                For Each name As String In New String() {"Reference", "DataType"}
                    Dim ds As New DataSet("RennovexData")
                    ' CreateDataTable builds the columns from the structure, so rows are added
                    ' positionally in column order.
                    Dim dt As DataTable = arch.Tables.Find(name).CreateDataTable()
                    ds.Tables.Add(dt)
                    For i As Integer = 1 To 3
                        ' Mod binds tighter than minus. For Reference, i = 1, 2, 3 gives
                        ' REFERENCE_ID 11, 12, 13 and Reference 2-1=1, 2-0=2, 2-1=1, so its rows
                        ' point at DataType 1, 2 and 1. For DataType, REFERENCE_ID is 1, 2, 3 and
                        ' BitWord is DBNull. CObj gives both branches of If the common type
                        ' Object.
                        dt.Rows.Add(name & i, If(name = "Reference", 10 + i, i), If(name = "Reference", CObj(2 - i Mod 2), DBNull.Value))
                    Next
                    Dim sw As New StringWriter
                    ds.WriteXml(sw, XmlWriteMode.WriteSchema)
                    arch.AddDataEx(sw.ToString(), name, name)
                Next
                arch.SaveToFile(file)
            End Using
            Return file
        End Function

        <Fact>
        Public Sub ArchiveViewer_ReferencedEntriesAreGroupedOnce()
            ' A separate file name per test keeps the tests from overwriting each other's archive.
            Dim file As String = WriteReferenceArchive(Path.Combine(Path.GetTempPath(), "CoreUIReference.smx"))
            Dim tree As New List(Of String)
            Dim rows As Integer = -1

            Using dlg As New RecordingArchiveViewer
                OnShown(Sub(frm)
                            Dim tv As TreeView = FindControl(Of TreeView)(frm, "tvArchive")
                            For Each n As TreeNode In tv.Nodes(0).Nodes
                                tree.Add(n.Text)
                            Next
                            ' The DataType entry no Reference row points at.
                            tv.SelectedNode = tv.Nodes(0).Nodes(1).Nodes(0)
                            rows = FindControl(Of DataGridView)(frm, "gridData").RowCount
                        End Sub)
                dlg.ShowDialog(Nothing, New RennovexFramework(New Core.CoreStorage), New Archive With {.Path = file})
                Assert.Empty(dlg.Errors)
            End Using

            ' DataType 1 and 2 are moved together under one Reference node, DataType 3 stays.
            Assert.Equal(New String() {"Reference (3)", "DataType (1)", "Reference (2)"}, tree.Take(3).ToArray())
            ' The grid is expected to show three rows for the selected entry.
            Assert.Equal(3, rows)
        End Sub

        <Fact>
        Public Sub ArchiveViewer_ReferenceDiagramShowsTablesReachedThroughOthers()
            Dim file As String = WriteReferenceArchive(Path.Combine(Path.GetTempPath(), "CoreUIDiagram.smx"))
            Dim tables As New List(Of Control)
            Dim heights As New List(Of Integer)

            Using dlg As New RecordingArchiveViewer
                OnShown(Sub(frm)
                            Dim tv As TreeView = FindControl(Of TreeView)(frm, "tvArchive")
                            ' The structure's table Reference, which refers to DataType, which refers to BitWord.
                            Dim group As TreeNode = tv.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) TypeOf n.Tag Is TableCollection)
                            tv.SelectedNode = group.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "Reference")
                            ' One child control per table shown in the diagram: Reference,
                            ' DataType reached directly, and BitWord reached through DataType.
                            tables.AddRange(FindControl(Of Control)(frm, "refViewer").Controls.Cast(Of Control)())
                            ' A double-click on the table's name collapses it, a second one expands it again.
                            Dim header As Control = tables(0).Controls.Cast(Of Control)().First(Function(c) TypeOf c Is Panel)
                            Dim name As Control = header.Controls.Cast(Of Control)().First(Function(c) c.Text = "Reference")
                            ' OnDoubleClick is protected. Invoking it through reflection raises
                            ' DoubleClick on the name label as a real double-click would.
                            Dim doubleClick As Reflection.MethodInfo = GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                            heights.Add(tables(0).Height)
                            doubleClick.Invoke(name, New Object() {EventArgs.Empty})
                            heights.Add(tables(0).Height)
                            doubleClick.Invoke(name, New Object() {EventArgs.Empty})
                            heights.Add(tables(0).Height)
                        End Sub)
                dlg.ShowDialog(Nothing, New RennovexFramework(New Core.CoreStorage), New Archive With {.Path = file})
                Assert.Empty(dlg.Errors)
            End Using

            Assert.Equal(3, tables.Count)
            ' Three distinct locations show that the table boxes are laid out apart and not
            ' stacked on one spot.
            Assert.Equal(3, tables.Select(Function(t) t.Location).Distinct().Count())
            Assert.True(heights(1) < heights(0))
            ' Collapsing makes the box shorter, and expanding restores exactly the original
            ' height.
            Assert.Equal(heights(0), heights(2))
        End Sub

        <Fact>
        Public Sub ArchiveViewer_NonArchiveFile_ShowsInvalidFileMessage()
            Dim file As String = Path.Combine(Path.GetTempPath(), "CoreUINoArchive.smx")
            ' A plain text file that only carries the archive extension.
            IO.File.WriteAllText(file, "no archive")

            Using dlg As New RecordingArchiveViewer
                ' The check does nothing. OnShown is still needed so a form that opens gets closed
                ' and ShowDialog returns.
                OnShown(Sub(frm)
                        End Sub)
                dlg.ShowDialog(Nothing, New RennovexFramework(New Core.CoreStorage), New Archive With {.Path = file})
                Assert.Single(dlg.Errors)
                ' The test expects the message to name the file's path.
                Assert.Contains(file, dlg.Errors(0))
            End Using
        End Sub

    End Class

End Namespace
