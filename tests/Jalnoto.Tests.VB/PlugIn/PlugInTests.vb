Imports System.Windows.Forms
Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core
Imports Jalnoto.Rennovex.Framework.Core.Interfaces
Imports Jalnoto.Rennovex.Framework.PlugIn

Namespace PlugIn

    ''' <summary>Storage of a SQLite file (Mono.Data.Sqlite, loaded at run time) that only hands out connections.</summary>
    Public Class SqliteConnectionStorage
        Implements IStorage

        ''' <summary>
        ''' Path of the SQLite file that each new connection opens.
        ''' </summary>
        Private ReadOnly m_File As String

        Public Sub New(ByVal file As String)
            m_File = file
        End Sub

        ''' <summary>A new open connection, as ProfileConnection.Create asks the storage for.</summary>
        Public Function CreateConnection() As IDbConnection
            ' The provider is loaded by reflection from a fixed Mono path on each call, so no
            ' compile-time reference to it is needed.
            Dim asm = Reflection.Assembly.LoadFrom("/usr/lib/mono/4.5/Mono.Data.Sqlite.dll")
            ' Uses the SqliteConnection constructor that takes a connection string; the result is
            ' used only through IDbConnection.
            Dim con = DirectCast(Activator.CreateInstance(asm.GetType("Mono.Data.Sqlite.SqliteConnection"), "Data Source=" & m_File), IDbConnection)
            ' The connection is opened before it is returned, and the caller disposes it. If the
            ' file's folder does not exist, this call throws, and
            ' FilterDesigner_ShowsAFailedLoadInItsStatusBar relies on that message.
            con.Open()
            Return con
        End Function

        ''' <summary>
        ''' The IStorage members from here on hold nothing. Profile loads return empty, settings
        ''' return the default passed in, data loads return Nothing, and every store or lifecycle
        ''' call does nothing.
        ''' </summary>
        Public Function LoadProfileConfiguration(name As String) As String Implements IStorage.LoadProfileConfiguration
            Return String.Empty
        End Function
        Public Sub SaveProfileConfiguration(name As String, data As String) Implements IStorage.SaveProfileConfiguration
        End Sub
        Public Sub DeleteProfileConfiguration(name As String) Implements IStorage.DeleteProfileConfiguration
        End Sub
        Public Function ListProfileConfigurations() As String() Implements IStorage.ListProfileConfigurations
            Return New String() {}
        End Function
        Public Sub SaveSetting(section As String, key As String, value As String) Implements IStorage.SaveSetting
        End Sub
        Public Function ReadSetting(section As String, key As String, defaultValue As String) As String Implements IStorage.ReadSetting
            Return defaultValue
        End Function
        Public Function ListSettings(section As String) As IList(Of String) Implements IStorage.ListSettings
            Return New List(Of String)
        End Function
        Public Sub DeleteSetting(section As String, key As String) Implements IStorage.DeleteSetting
        End Sub
        Public Sub InitializeNewArchive(profile As ProfileConfiguration, arch As Archive) Implements IStorage.InitializeNewArchive
        End Sub
        Public Sub StartExport(profile As ProfileConfiguration, arch As Archive) Implements IStorage.StartExport
        End Sub
        Public Sub FinishExport(profile As ProfileConfiguration, arch As Archive, success As Boolean) Implements IStorage.FinishExport
        End Sub
        Public Function LoadData(profile As ProfileConfiguration, arch As Archive, tableDefinition As Table, currentData As DataTable, relationData As DataTable, sourceRelation As Relation) As DataTable Implements IStorage.LoadData
            Return Nothing
        End Function
        Public Sub AddAnnex(profile As ProfileConfiguration, arch As Archive) Implements IStorage.AddAnnex
        End Sub
        Public Sub StartImport(profile As ProfileConfiguration, arch As Archive) Implements IStorage.StartImport
        End Sub
        Public Sub FinishImport(profile As ProfileConfiguration, arch As Archive, success As Boolean) Implements IStorage.FinishImport
        End Sub
        Public Sub StoreData(profile As ProfileConfiguration, arch As Archive, tableDefinition As Table, currentData As DataTable, relationData As DataTable, sourceRelation As Relation) Implements IStorage.StoreData
        End Sub
        Public Sub StoreAnnex(profile As ProfileConfiguration, arch As Archive) Implements IStorage.StoreAnnex
        End Sub
    End Class

    Public Class PlugInTests
        Implements IDisposable

        ''' <summary>
        ''' xUnit creates a new class instance for each test, so each test gets its own folder.
        ''' Dispose removes that folder afterwards.
        ''' </summary>
        Private ReadOnly m_Dir As String = Path.Combine(Path.GetTempPath(), "p005-" & Guid.NewGuid().ToString("N"))

        Public Sub New()
            Directory.CreateDirectory(m_Dir)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Directory.Delete(m_Dir, True)
        End Sub

        ''' <summary>
        ''' Runs check on the UI thread once a form of type T (and name, if given) is shown. A failure
        ''' in check, or a form still open 30 s later, closes it and is thrown on Dispose, so no
        ''' modal dialog is ever left waiting.
        ''' </summary>
        Private NotInheritable Class WhenShown(Of T As Form)
            Implements IDisposable

            ''' <summary>
            ''' This is a Windows Forms timer, so its ticks run on the UI thread. They still run
            ''' inside a modal dialog's message loop, every 100 ms.
            ''' </summary>
            Private ReadOnly m_Timer As New Timer With {.Interval = 100}
            Private m_Form As T
            ''' <summary>
            ''' Counts ticks after the form is found; 300 ticks at 100 ms each give the 30 s limit.
            ''' </summary>
            Private m_Ticks As Integer
            ''' <summary>
            ''' A failure is held here and raised from Dispose, so it surfaces on the test thread
            ''' after the dialog has returned.
            ''' </summary>
            Private m_Failure As Exception

            Public Sub New(ByVal check As Action(Of T), Optional ByVal name As String = Nothing)
                AddHandler m_Timer.Tick, Sub()
                                             If m_Form Is Nothing Then
                                                 ' Until a visible form of type T with a matching
                                                 ' name (or any name, when none is given) is open,
                                                 ' the tick does nothing else.
                                                 m_Form = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso (name Is Nothing OrElse f.Name = name))
                                                 If m_Form Is Nothing Then Exit Sub
                                                 Try
                                                     ' check runs only once. After m_Form is set, later
                                                     ' ticks take only the timeout branch.
                                                     check(m_Form)
                                                 Catch ex As Exception
                                                     m_Failure = ex
                                                     ' Closing the form lets the blocked ShowDialog or
                                                     ' Show call return, so the test reaches Dispose
                                                     ' instead of hanging.
                                                     m_Form.Close()
                                                 End Try
                                             Else
                                                 m_Ticks += 1
                                                 ' Testing for exactly 300 means the timeout fires
                                                 ' once. A form that check already closed is no
                                                 ' longer visible and records no failure.
                                                 If m_Ticks = 300 AndAlso m_Form.Visible Then
                                                     m_Failure = New TimeoutException(m_Form.Name & " was not closed")
                                                     m_Form.Close()
                                                 End If
                                             End If
                                         End Sub
                ' The timer starts at once, so the test must open the form on this same thread
                ' afterwards, where its message loop pumps the ticks.
                m_Timer.Start()
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                ' The timer is disposed before the throw, so no further ticks can run.
                m_Timer.Dispose()
                ' The original failure stays available as the inner exception.
                If m_Failure IsNot Nothing Then Throw New Exception("UI check failed", m_Failure)
            End Sub
        End Class

        <Fact>
        Public Sub FileCommunicator_SendsToConfiguredFolderAndReceivesFromIt()
            ' The path parameter below refers to %PLUGIN_OUT%, so the test can check that Send
            ' expands environment variables.
            Environment.SetEnvironmentVariable("PLUGIN_OUT", m_Dir)
            Dim source = Path.Combine(m_Dir, "export.smx")
            File.WriteAllText(source, "archive")
            Dim profile As New ProfileConfiguration(Nothing)
            Using comm As New FileCommunicator()
                profile.Add(comm.FileParameter.Name, "delivered.smx")
                profile.Add(comm.PathParameter.Name, "%PLUGIN_OUT%/out")

                ' The "out" folder does not exist yet, so a True result with the file in place
                ' shows that Send creates the target folder.
                Assert.True(comm.Send(profile, Nothing, source))
                Dim target = Path.Combine(m_Dir, "out", "delivered.smx")
                Assert.Equal("archive", File.ReadAllText(target))
                ' Both sides go through GetFullPath, so differences in separators or relative
                ' parts do not fail the comparison.
                Assert.Equal(Path.GetFullPath(target), Path.GetFullPath(comm.Receive(profile)))
            End Using
        End Sub

        <Fact>
        Public Sub FileCommunicator_ReceiveWithoutFileAndSendWithoutSourceFail()
            Dim profile As New ProfileConfiguration(Nothing)
            Using comm As New FileCommunicator()
                profile.Add(comm.FileParameter.Name, "missing.smx")
                profile.Add(comm.PathParameter.Name, m_Dir)
                ' Receive gives Nothing when the configured file is absent, and Send gives False
                ' when the source file is absent.
                Assert.Null(comm.Receive(profile))
                Assert.False(comm.Send(profile, Nothing, Path.Combine(m_Dir, "none.smx")))
            End Using
        End Sub

        <Fact>
        Public Sub FileConfigurationUI_SavesTypedValuesAndShowsEachProfilesOwn()
            ' Only demo has a file name, so reading host afterwards tests whether the shared page
            ' clears values left over from the previous profile.
            Dim demo As New ProfileConfiguration(Nothing), host As New ProfileConfiguration(Nothing)
            demo.Add(FileConfigurationModel.c_FileName, "Demo.smx")
            Using comm As New FileCommunicator(), f As New Form()
                ' One page for all profiles, as the profile dialog shows it: read, type, save.
                Dim ui = DirectCast(comm.ConfigurationUI, FileConfigurationUI)
                f.Controls.Add(ui)
                f.Show()
                ui.ReadConfiguration(demo)
                ui.ReadConfiguration(host)
                ' After reading host, the field must be empty rather than still showing "Demo.smx"
                ' from demo.
                Assert.Equal(String.Empty, ui.Controls("txFileName").Text)
                ui.Controls("txFileName").Text = "host1.smx"
                ui.Controls("txPath").Text = "/tmp/x"
                ' Saving host must write only host; the final assert checks that demo keeps
                ' "Demo.smx".
                ui.SaveConfiguration(host)
            End Using
            Assert.Equal({"host1.smx", "/tmp/x", "Demo.smx"}, {host.Get(FileConfigurationModel.c_FileName), host.Get(FileConfigurationModel.c_Path), demo.Get(FileConfigurationModel.c_FileName)})
        End Sub

        <Fact>
        Public Sub FileViewer_ShowsTheFileAndPassesItOn()
            Dim source = Path.Combine(m_Dir, "data.xml")
            File.WriteAllText(source, "<root>shown</root>")
            Dim shown As String = Nothing
            ' The watcher exists before the viewer opens its window, so it finds the form named
            ' "FileViewer", reads its first control's text and closes it.
            Using tm = New WhenShown(Of Form)(Sub(f)
                                              shown = f.Controls(0).Text
                                              f.Close()
                                          End Sub, "FileViewer")
                Using viewer As New Debug.FileViewer()
                    ' Transform hands back the same path it was given, after the window is closed.
                    Assert.Equal(source, viewer.Transform(New ProfileConfiguration(Nothing), Nothing, source))
                End Using
            End Using
            ' Contains is used because the control may show more than the raw file text.
            Assert.Contains("<root>shown</root>", shown)
        End Sub

        ''' <summary>A profile whose first filter write is slow, as on a busy machine.</summary>
        Private NotInheritable Class SlowFilterProfile
            Inherits ProfileConfiguration

            ''' <summary>
            ''' Started is set when the first data-filter write begins, and Written is set once that
            ''' write is finished.
            ''' </summary>
            Public ReadOnly Started As New Threading.ManualResetEventSlim()
            Public ReadOnly Written As New Threading.ManualResetEventSlim()
            Private m_Writes As Integer

            Public Sub New(ByVal framework As RennovexFramework)
                MyBase.New(framework)
            End Sub

            Public Overrides Property Item(ByVal section As String, ByVal key As String) As String
                Get
                    Return MyBase.Item(section, key)
                End Get
                Set(ByVal value As String)
                    ' Because of AndAlso, only writes to c_KeyDataFilter increase the counter.
                    ' Interlocked makes only one write see 1, even when writes come from several
                    ' threads.
                    Dim first = key = c_KeyDataFilter AndAlso Threading.Interlocked.Increment(m_Writes) = 1
                    If first Then
                        Started.Set()
                        ' The 500 ms sleep keeps the first save running while the test changes the
                        ' selection, so a late first save could be seen overwriting newer state.
                        Threading.Thread.Sleep(500)
                    End If
                    MyBase.Item(section, key) = value
                    If first Then Written.Set()
                End Set
            End Property
        End Class

        <Fact>
        Public Sub FilterDesigner_ListsTablesAndStoresCheckedOnOK()
            Dim db = Path.Combine(m_Dir, "demo.db")
            Dim storage As New SqliteConnectionStorage(db)
            Using con = storage.CreateConnection(), cmd = con.CreateCommand()
                ' Opening the connection creates the database file. Two tables are added so the
                ' designer has more than one to list.
                cmd.CommandText = "CREATE TABLE Patient (ID INTEGER PRIMARY KEY, Name TEXT); CREATE TABLE Termin (ID INTEGER PRIMARY KEY, Datum TEXT)"
                cmd.ExecuteNonQuery()
            End Using
            ' The profile's framework reads tables through this storage, whose only working member
            ' is CreateConnection.
            Dim profile As New SlowFilterProfile(New RennovexFramework(storage))
            Dim listed As New List(Of String)
            Using tm = New WhenShown(Of RennovexId.ProfileFilterEditor)(
                Sub(f)
                    ' The tables are loaded by a background worker: wait for the grid to be bound.
                    Dim grid = DirectCast(f.Controls.Find("gridData", True)(0), DataGridView)
                    Dim watch = Stopwatch.StartNew()
                    ' Waits up to 10 s while pumping messages, so the background worker's
                    ' completion can bind the grid.
                    While grid.DataSource Is Nothing AndAlso watch.ElapsedMilliseconds < 10000
                        Application.DoEvents()
                        Threading.Thread.Sleep(20)
                    End While
                    Dim view = DirectCast(grid.DataSource, DataView)
                    For Each r As DataRowView In view
                        listed.Add(CStr(r("TABLE_NAME")))
                    Next
                    ' The first save is still running when the selection changes to Termin alone.
                    grid.Rows(listed.IndexOf("Patient")).Cells("CHECKED").Value = True
                    Assert.True(profile.Started.Wait(5000))
                    grid.Rows(listed.IndexOf("Patient")).Cells("CHECKED").Value = False
                    ' The final selection is Termin alone. The assert at the end expects exactly
                    ' {"Termin"}, so the earlier Patient save must not win.
                    grid.Rows(listed.IndexOf("Termin")).Cells("CHECKED").Value = True
                    ' A wildcard or bracket inside a word is searched as it is.
                    Dim search = f.Controls.Find("txFilter", True)(0)
                    ' No table name contains this text literally, so treating "*" or "[" as
                    ' pattern characters would wrongly make rows match.
                    search.Text = "Ter*min [x"
                    Assert.Equal(0, view.Count)
                    ' The search is cleared before OK so that the search text does not affect the
                    ' stored selection.
                    search.Text = String.Empty
                    DirectCast(f.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                End Sub)
                Using designer As New RennovexId.ProfileDataFilter()
                    ' EditFilter returns True when the dialog closes through OK.
                    Assert.True(designer.EditFilter(Nothing, profile))
                End Using
            End Using
            ' Waits for the slow first write to finish before reading the profile, so the assert
            ' sees the state after every save has ended.
            Assert.True(profile.Written.Wait(5000))
            Assert.Contains("Patient", listed)
            Assert.Equal({"Termin"}, profile.DataFilter.Config.ValidatedTables.Select(Function(t) t.Name).ToArray())
        End Sub

        <Fact>
        Public Sub FilterDesigner_ShowsAFailedLoadInItsStatusBar()
            ' The database's folder is missing, so the worker cannot open it.
            Dim storage As New SqliteConnectionStorage(Path.Combine(m_Dir, "missing", "demo.db"))
            ' The expected text comes from the same failing CreateConnection call, so the status
            ' bar must show exactly the exception's message.
            Dim expected = Assert.ThrowsAny(Of Exception)(Sub() storage.CreateConnection()).Message
            Dim state As String = Nothing
            Using tm = New WhenShown(Of RennovexId.ProfileFilterEditor)(
                Sub(f)
                    Dim label = DirectCast(f.Controls.Find("ssMain", True)(0), StatusStrip).Items("tslState")
                    Dim watch = Stopwatch.StartNew()
                    ' Polls for up to 10 s, pumping messages, until the worker's error reaches the
                    ' label. On timeout the last text is kept and the final assert fails.
                    While label.Text <> expected AndAlso watch.ElapsedMilliseconds < 10000
                        Application.DoEvents()
                        Threading.Thread.Sleep(20)
                    End While
                    state = label.Text
                    ' Cancel makes EditFilter return False, which is asserted below.
                    DirectCast(f.Controls.Find("cmdCancel", True)(0), Button).PerformClick()
                End Sub)
                Using designer As New RennovexId.ProfileDataFilter()
                    Assert.False(designer.EditFilter(Nothing, New ProfileConfiguration(New RennovexFramework(storage))))
                End Using
            End Using
            Assert.Equal(expected, state)
        End Sub

        <Fact>
        Public Sub ProfileChooser_ListsStoredProfilesAndReturnsTheChosenOne()
            Using con = New SqliteConnectionStorage(Path.Combine(m_Dir, "profiles.db")).CreateConnection()
                Using cmd = con.CreateCommand()
                    ' Zweites is inserted before Demo. The expected list {"Demo", "Zweites"}
                    ' therefore checks that the chooser orders the names instead of keeping insert
                    ' order.
                    cmd.CommandText = "CREATE TABLE RENNOVEX_Profil (ProfilName TEXT, ProfilDaten TEXT); INSERT INTO RENNOVEX_Profil VALUES ('Zweites', '<ProfileConfiguration/>'), ('Demo', '<ProfileConfiguration><Section name=""General""><Item key=""Description"">Demo export</Item></Section></ProfileConfiguration>')"
                    cmd.ExecuteNonQuery()
                End Using
                Dim listed As String() = Nothing
                ' The chooser reads the profiles table through this already open connection.
                Using dlg As New RennovexId.ProfileChooser(con)
                    ' The watcher is created before ShowDialog, whose modal loop then runs its
                    ' ticks.
                    Using tm = New WhenShown(Of RennovexId.ProfileChooser)(
                        Sub(f)
                            Dim cb = DirectCast(f.Controls.Find("cbProfiles", True)(0), ComboBox)
                            listed = cb.Items.Cast(Of String)().ToArray()
                            cb.SelectedItem = "Demo"
                            DirectCast(f.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                        End Sub)
                        ' ShowDialog returns OK only because the check picks Demo and clicks OK.
                        Assert.Equal(DialogResult.OK, dlg.ShowDialog())
                    End Using
                    Assert.Equal({"Demo", "Zweites"}, listed)
                    Assert.Equal("Demo", dlg.ProfileName)
                    ' Description comes from the stored XML, from the Description item in the
                    ' General section.
                    Assert.Equal("Demo export", dlg.Profile.Description)
                End Using
            End Using
        End Sub

    End Class

End Namespace
