Imports System.Diagnostics
Imports Jalnoto.Rennovex.Framework.Common

Namespace Common

    ''' <summary>Listener keeping what LogFacade hands it.</summary>
    Friend Class RecordingListener
        Inherits TraceListener

        ''' <summary>
        ''' One entry per event: source, event type, and message text.
        ''' </summary>
        Public ReadOnly Records As New List(Of Tuple(Of String, TraceEventType, String))

        Public Overrides Sub TraceEvent(ByVal eventCache As TraceEventCache, ByVal source As String, ByVal eventType As TraceEventType, ByVal id As Integer, ByVal message As String)
            ' Checks that LogFacade passes an event cache along with each event.
            Assert.NotNull(eventCache)
            Records.Add(Tuple.Create(source, eventType, message))
        End Sub

        Public Overrides Sub TraceData(ByVal eventCache As TraceEventCache, ByVal source As String, ByVal eventType As TraceEventType, ByVal id As Integer, ByVal data As Object)
            Assert.NotNull(eventCache)
            ' A Nothing payload is recorded as an empty string, so Item3 is never Nothing.
            Records.Add(Tuple.Create(source, eventType, If(data Is Nothing, "", data.ToString())))
        End Sub

        ''' <summary>
        ''' Write and WriteLine are MustOverride on TraceListener. They are left empty so only the
        ''' structured TraceEvent and TraceData calls are recorded.
        ''' </summary>
        Public Overrides Sub Write(ByVal message As String)
        End Sub

        Public Overrides Sub WriteLine(ByVal message As String)
        End Sub
    End Class

    Public Class CommonLogFacadeTests

        <Fact>
        Public Sub RegisteredListenerReceivesWhatLevelAllows()
            Dim listener As New RecordingListener
            ' LogFacade.Level is read through the type, so it is shared with other tests; it is
            ' saved here and restored in Finally.
            Dim before As SourceLevels = LogFacade.Level
            LogFacade.Register(listener)
            Try
                ' At Information level, info and error messages pass and debug does not, so
                ' exactly two records are expected.
                LogFacade.Level = SourceLevels.Information
                Assert.True(LogFacade.IsInfoEnabled)
                LogFacade.LogInfo("Common.Test", "hello")
                LogFacade.LogDebug("Common.Test", "hidden")
                ' Logged from an exception with no source; the record must carry the Error type
                ' and the exception's message.
                LogFacade.LogError(New InvalidOperationException("boom"))
                Assert.Equal(2, listener.Records.Count)
                Assert.Equal("Common.Test", listener.Records(0).Item1)
                Assert.Equal(TraceEventType.Information, listener.Records(0).Item2)
                Assert.Equal("hello", listener.Records(0).Item3)
                Assert.Equal(TraceEventType.Error, listener.Records(1).Item2)
                Assert.Contains("boom", listener.Records(1).Item3)

                listener.Records.Clear()
                ' At Warning level, info is dropped through both LogInfo overloads: with a source
                ' and without one.
                LogFacade.Level = SourceLevels.Warning
                Assert.False(LogFacade.IsInfoEnabled)
                LogFacade.LogInfo("Common.Test", "dropped")
                LogFacade.LogInfo("dropped too")
                Assert.Empty(listener.Records)
            Finally
                ' Unregistering in Finally keeps this listener from collecting events logged by
                ' other tests.
                LogFacade.Unregister(listener)
                LogFacade.Level = before
            End Try
        End Sub

    End Class

    Public Class CommonArchiveTests

        ''' <summary>
        ''' Two tables, Person and Address. Person.Name has a length of 10, which ValidateData later
        ''' checks. The relation PersonAddress links Person.ID to Address.PersonID. Columns can be
        ''' looked up by their rennovexId, for example "0.0.0.1.2" for City.
        ''' </summary>
        Private Const c_Structure As String =
            "<structure>" &
            "<table name='Person' friendlyName='Personen' rennovexId='0.0.0.0'>" &
            "<column name='ID' rennovexId='0.0.0.0' type='Int' allowNull='false'/>" &
            "<column name='Name' rennovexId='0.0.0.0.1' type='String' length='10' allowNull='false'/>" &
            "</table>" &
            "<table name='Address' rennovexId='0.0.0.1'>" &
            "<column name='ID' rennovexId='0.0.0.1' type='Int' allowNull='false'/>" &
            "<column name='PersonID' rennovexId='0.0.0.1.1' type='Int' allowNull='false'/>" &
            "<column name='City' rennovexId='0.0.0.1.2' type='String'/>" &
            "</table>" &
            "<relation name='PersonAddress' parent='Person' child='Address' dependencyParent='true'><key parent='ID' child='PersonID'/></relation>" &
            "</structure>"

        ''' <summary>
        ''' Loads the structure, then builds each entry from a DataTable made by the table's own
        ''' CreateDataTable, so the column order matches the definition. Address is added with the
        ''' friendly name "Adressen".
        ''' </summary>
        Private Shared Function BuildArchive() As Archive
            Dim arch As New Archive
            arch.LoadStructure(c_Structure)
            Dim ds As New DataSet
            ds.Tables.Add(arch.Tables.Find("Person").CreateDataTable())
            ' Values are given in column order, ID then Name.
            ds.Tables(0).Rows.Add(1, "Anna")
            ds.Tables(0).Rows.Add(2, "Beat")
            arch.AddData(ds.GetXml(), "Person")
            Dim ds2 As New DataSet
            ds2.Tables.Add(arch.Tables.Find("Address").CreateDataTable())
            ' Address 7 belongs to person 1 and lies in Bern.
            ds2.Tables(0).Rows.Add(7, 1, "Bern")
            arch.AddDataEx(ds2.GetXml(), "Address", "Adressen")
            Return arch
        End Function

        <Fact>
        Public Sub SavedArchiveReadsBackAndDisposeRemovesTempFiles()
            ' A fresh directory per run holds the annex, the archive, the copy and the extra file;
            ' Finally deletes it recursively.
            Dim dir As String = Path.Combine(Path.GetTempPath(), "p001-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(dir)
            Try
                Dim annex As String = Path.Combine(dir, "photo.png")
                ' Four known bytes, compared byte for byte after extraction.
                File.WriteAllBytes(annex, New Byte() {1, 2, 3, 4})
                Dim smx As String = Path.Combine(dir, "a.smx")
                Using arch As Archive = BuildArchive()
                    arch.Author = "Tester"
                    ' The date includes a time of day, so the round trip is checked down to the
                    ' second.
                    arch.Date = New Date(2020, 5, 6, 7, 8, 9)
                    arch.RennovexId = "1.2.3"
                    arch.Validation = ValidationMode.NewData
                    arch.Item("origin") = "unit"
                    arch.AddAnnex(New FileInfo(annex), "Foto")
                    arch.SaveToFile(smx)
                End Using

                ' A file outside the archive is registered as a temp path of the opened archive;
                ' it must be gone after Dispose.
                Dim extra As String = Path.Combine(dir, "extra.tmp")
                File.WriteAllText(extra, "x")
                Dim temp As String
                Using back As New Archive
                    back.ResetFromFile(smx)
                    ' TempPath is captured while the archive is open, so the directory can be
                    ' checked after disposal.
                    temp = back.TempPath
                    FileHelper.RegisterTempPath(back, extra)
                    Assert.Equal(smx, back.Path)
                    Assert.Equal("Tester", back.Author)
                    Assert.Equal(New Date(2020, 5, 6, 7, 8, 9), back.Date)
                    Assert.Equal("1.2.3", back.RennovexId)
                    Assert.Equal(ValidationMode.NewData, back.Validation)
                    Assert.Equal("unit", back.Item("origin"))
                    ' Table order and column order come back as they were in the structure.
                    Assert.Equal(New String() {"Person", "Address"}, back.Tables.Select(Function(t) t.Name).ToArray())
                    Assert.Equal(New String() {"ID", "PersonID", "City"}, back.Tables(1).Columns.Select(Function(c) c.Name).ToArray())
                    ' Columns indexed by the string "0.0.0.1.2" finds City, which is that column's
                    ' rennovexId.
                    Assert.Equal("City", back.Tables(1).Columns("0.0.0.1.2").Name)
                    Dim rel As Relation = back.Relations.Single()
                    ' Assert.Same: after loading, the relation and ReferenceFrom point to the
                    ' archive's own table and column objects, not to copies.
                    Assert.Same(back.Tables(0), rel.ParentTable)
                    Assert.Same(back.Tables(1).GetColumn("PersonID"), rel.ChildColumns.Single())
                    Assert.Same(back.Tables(1), back.Tables(0).ReferenceFrom.Single())

                    Dim person As DataTable = back.Entries.Find("Person", EntryType.Data).DataSet.Tables(0)
                    Assert.Equal(2, person.Rows.Count)
                    ' The second Person row read back has ID 2.
                    Assert.Equal(2, person.Rows(1)("ID"))
                    Assert.Equal("Adressen", back.Entries.Find("Address", EntryType.Data).FriendlyName)
                    Assert.Equal("Bern", back.Entries.Find("Address", EntryType.Data).DataSet.Tables(0).Rows(0)("City"))

                    Assert.True(back.Entries.Contains("photo.png", EntryType.Annex))
                    Dim copy As String = Path.Combine(dir, "copy.png")
                    back.GetEntryFile(back.Entries.Find("photo.png", EntryType.Annex), copy)
                    Assert.Equal(New Byte() {1, 2, 3, 4}, File.ReadAllBytes(copy))
                    ' The temp directory exists while the archive is open.
                    Assert.True(Directory.Exists(temp))
                End Using
                ' Disposing the archive removed both its temp directory and the registered extra
                ' file.
                Assert.False(Directory.Exists(temp))
                Assert.False(File.Exists(extra))
            Finally
                Directory.Delete(dir, True)
            End Try
        End Sub

        <Fact>
        Public Sub ValidateDataReportsEntryNotFittingItsTable()
            Using arch As Archive = BuildArchive()
                ' The entries made by BuildArchive pass validation.
                Assert.True(arch.ValidateData())
                ' This entry breaks its table definition in several ways: an ID of "x" for an Int
                ' column, a Name longer than 10, an unknown Age element, and an Address element
                ' inside a Person entry. The test expects five errors from it.
                Dim bad As ArchiveEntry = arch.AddData("<NewDataSet><Person><ID>x</ID><Name>far too long a name</Name><Age>3</Age></Person><Address><ID>1</ID></Address></NewDataSet>", "Person")
                Assert.False(arch.ValidateData())
                Assert.False(arch.IsValid)
                Assert.False(bad.IsValid)
                Assert.Equal(5, bad.ValidationErrors.Length)
                ' Every archive-level error is prefixed with the entry's name and a colon.
                Assert.All(arch.ValidationErrors, Sub(e) Assert.StartsWith("Person: ", e))
                ' Validation is per entry: the earlier Address entry stays valid.
                Assert.True(arch.Entries.Find("Address", EntryType.Data).IsValid)
            End Using
        End Sub

    End Class

End Namespace
