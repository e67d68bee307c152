Imports System.Diagnostics
Imports Jalnoto.Rennovex.DemoDB.Integration
Imports Jalnoto.Rennovex.Framework.Common

Namespace DemoDBIntegration

    ''' <summary>Event sink as a COM host registers it; keeps "name param" of each event.</summary>
    Public Class DemoDBIntegrationEventSink
        ''' <summary>
        ''' Keeps events in the order they are raised, so a test can check which one came last as
        ''' well as which ones occurred.
        ''' </summary>
        Public ReadOnly Events As New List(Of String)

        Public Sub EventRaised(ByVal eventName As String, ByVal eventParameter As String)
            ' Each entry is the name and the parameter joined by one space, e.g. "ExportStarted
            ' Demo" or "ProgressChanged 100", which is the form the asserts look for.
            Events.Add(eventName & " " & eventParameter)
        End Sub
    End Class

    ''' <summary>A fresh demo database (stubs/DemoDB/demo.sql) in its own temporary folder.</summary>
    Friend NotInheritable Class DemoDatabase

        Public ReadOnly Folder As String
        Public ReadOnly File As String

        Public Sub New()
            ' A GUID in "N" format gives each instance its own folder, so tests that delete their
            ' folder cannot disturb one another.
            Folder = Path.Combine(Path.GetTempPath(), "DemoDBIntegration_" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(Folder)
            File = Path.Combine(Folder, "demo.mdb")
            ' Walks up from the test binaries' folder until it reaches the folder that holds
            ' stubs/DemoDB/demo.sql. If no ancestor holds it, Parent becomes Nothing and the loop
            ' throws.
            Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            While Not IO.File.Exists(Path.Combine(dir.FullName, "stubs/DemoDB/demo.sql"))
                dir = dir.Parent
            End While
            ' demo.mdb does not exist yet, so sqlite3 creates it and runs the script to build the
            ' schema and rows.
            Sqlite(IO.File.ReadAllText(Path.Combine(dir.FullName, "stubs/DemoDB/demo.sql")))
        End Sub

        ''' <summary>Runs SQL with the sqlite3 shell; returns its output (rows as a|b, one a line).</summary>
        Public Function Sqlite(ByVal sql As String) As String
            ' The path is quoted so that a temp folder containing spaces is passed to sqlite3 as
            ' one argument.
            Dim info As New ProcessStartInfo("sqlite3", """" & File & """")
            info.UseShellExecute = False
            info.RedirectStandardInput = True
            info.RedirectStandardOutput = True
            Using p As Process = Process.Start(info)
                p.StandardInput.Write(sql)
                ' Closing stdin ends the shell's input, so sqlite3 exits after the statements.
                ' Without it, ReadToEnd would never return.
                p.StandardInput.Close()
                ' Output is read before WaitForExit so that a full output pipe cannot block the
                ' child process.
                Dim output As String = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                ' Trimming first drops the trailing newline. Rows "1|a\n2|b\n" therefore become
                ' "1|a;2|b" with no trailing ";".
                Return output.Trim().Replace(vbLf, ";")
            End Using
        End Function

    End Class

    Public Class DemoDBIntegrationTests

        <Fact>
        Public Sub ExportThenImportPutsTheRowsBack()
            Dim db As New DemoDatabase()
            Dim outDir As String = Path.Combine(db.Folder, "out")
            Directory.CreateDirectory(outDir)
            Dim sink As New DemoDBIntegrationEventSink()

            Using wrapper As New FrameworkWrapper()
                wrapper.Database = db.File
                wrapper.LogLevel = LogLevels.Information
                wrapper.RegisterEventSink(sink)
                wrapper.ExportEx(0, "Demo", {"Path=" & outDir})
            End Using

            Assert.Single(Directory.GetFiles(outDir))
            Assert.Contains("ExportStarted Demo", sink.Events)
            Assert.Equal("ExportFinished Demo", sink.Events.Last())
            Assert.Contains("ProgressChanged 100", sink.Events)
            ' The protocol table must hold exactly one row for the export: operation EXPORT,
            ' profile Demo, success flag 1.
            Assert.Equal("EXPORT|Demo|1", db.Sqlite("SELECT Vorgang, Profil, Erfolgreich FROM RENNOVEX_Protokoll;"))
            ' Sqlite returns text, so a count of zero Information log rows shows up as the string
            ' "0".
            Assert.NotEqual("0", db.Sqlite("SELECT COUNT(*) FROM RENNOVEX_Log WHERE Kategorie = 'Information';"))

            ' Patient 2 is gone (insert path), patient 1 changed (update path: its SQL takes the
            ' key last, so the values are bound by position, not by number).
            db.Sqlite("DELETE FROM Patient WHERE ID = 2; UPDATE Patient SET Name = 'Changed', PatientNr = 9 WHERE ID = 1;")
            Using wrapper As New FrameworkWrapper()
                wrapper.Database = db.File
                wrapper.ImportEx(0, "Demo", {"Path=" & outDir})
            End Using

            ' The import must restore patient 2 and return patient 1 to its exported values. Rows
            ' come back joined by ";".
            Assert.Equal("1|1001|Muster;2|1002|Beispiel;3|1003|Probe", db.Sqlite("SELECT ID, PatientNr, Name FROM Patient ORDER BY ID;"))
            ' Row 2 of the protocol is the import, which follows the export in row 1.
            Assert.Equal("IMPORT|1", db.Sqlite("SELECT Vorgang, Erfolgreich FROM RENNOVEX_Protokoll WHERE ID = 2;"))
            Directory.Delete(db.Folder, True)
        End Sub

        <Fact>
        Public Sub FilteredExportBindsTheParameterValue()
            Dim db As New DemoDatabase()
            Using wrapper As New FrameworkWrapper()
                wrapper.Database = db.File
                ' The second entry passes a filter parameter under its key. The assert below
                ' expects it to leave only the Patient row with PatientNr 1001.
                wrapper.ExportEx(0, "Demo", {"Path=" & db.Folder, "2.16.756.5.30.1.106.1.10.10.103.101=Muster"})
            End Using

            Using arch As New Archive
                arch.ResetFromFile(Path.Combine(db.Folder, "Demo.smx"))
                Dim patients As DataTable = arch.Entries.Find("Patient", EntryType.Data).DataSet.Tables(0)
                ' Single throws unless the filter left exactly one Patient row in the archive.
                Assert.Equal(1001, CInt(patients.Rows.Cast(Of DataRow)().Single()("PatientNr")))
            End Using
            Directory.Delete(db.Folder, True)
        End Sub

        <Fact>
        Public Sub LogLevelSetsTheLogFacadeLevel()
            ' LogFacade.Level is shared by all tests, so it is saved here and restored in Finally
            ' even if an assert fails.
            Dim before As SourceLevels = LogFacade.Level
            Try
                Using wrapper As New FrameworkWrapper()
                    wrapper.LogLevel = LogLevels.Verbose
                    ' Setting LogLevel changes the facade's level at once, mapping each LogLevels
                    ' value to the SourceLevels value of the same name.
                    Assert.Equal(SourceLevels.Verbose, LogFacade.Level)
                    wrapper.LogLevel = LogLevels.Warning
                    Assert.Equal(SourceLevels.Warning, LogFacade.Level)
                End Using
            Finally
                LogFacade.Level = before
            End Try
        End Sub

    End Class

End Namespace
