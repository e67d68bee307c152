Imports Jalnoto.Rennovex.Framework.Com
Imports ProfileConfiguration = Jalnoto.Rennovex.Framework.Core.ProfileConfiguration
Imports ComCommon = Jalnoto.Rennovex.Framework.Com.Common

Namespace Com

    ''' <summary>A COM client's storage in memory: one profile, rows for LoadData, calls recorded.</summary>
    Friend Class MemoryStorage
        Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage

        ''' <summary>
        ''' Profile XML for the name "p": a General section with Name "p" and DataStructure. The
        ''' structure is XML escaped as text (&amp;lt; and &amp;gt;) inside the Item element. It
        ''' defines one table, Person, with an Int column ID and a String column Name, and LoadData
        ''' and FinishExport both depend on that table name.
        ''' </summary>
        Public Const Profile As String = "<ProfileConfiguration><Section name=""General""><Item key=""Name"">p</Item><Item key=""DataStructure"">" &
            "&lt;structure&gt;&lt;table name=""Person""&gt;&lt;column name=""ID"" type=""Int"" /&gt;&lt;column name=""Name"" type=""String"" /&gt;&lt;/table&gt;&lt;/structure&gt;" &
            "</Item></Section></ProfileConfiguration>"
        ''' <summary>
        ''' Each storage callback appends one entry here. The export test compares the whole list,
        ''' so both the order and the exact text of each entry matter.
        ''' </summary>
        Public ReadOnly Calls As New List(Of String)
        ''' <summary>
        ''' Stays -1 until FinishExport runs, so a value of 2 shows that FinishExport was reached
        ''' and saw the rows LoadData added.
        ''' </summary>
        Public ExportedRows As Integer = -1
        ''' <summary>
        ''' Holds the DataType read back after "Int32" is set on a column made by NewColumn, so the
        ''' test can check that the wrapper keeps the assigned type.
        ''' </summary>
        Public NewColumnType As String

        Public Function LoadProfileConfiguration(name As String) As String Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.LoadProfileConfiguration
            ' Only the name "p" is known; any other name yields an empty string.
            Return If(name = "p", Profile, String.Empty)
        End Function
        Public Sub SaveProfileConfiguration(name As String, data As String) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.SaveProfileConfiguration
        End Sub
        Public Sub DeleteProfileConfiguration(name As String) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.DeleteProfileConfiguration
        End Sub
        Public Function ListProfileConfigurations() As String() Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.ListProfileConfigurations
            ' The one profile that LoadProfileConfiguration can return.
            Return {"p"}
        End Function
        Public Sub SaveSetting(section As String, key As String, value As String) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.SaveSetting
        End Sub
        Public Function ReadSetting(section As String, key As String, defaultValue As String) As String Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.ReadSetting
            ' Settings are not kept, so every read falls back to the caller's default.
            Return defaultValue
        End Function
        Public Function ListSettings(section As String) As String() Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.ListSettings
            Return New String() {}
        End Function
        Public Sub DeleteSetting(section As String, key As String) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.DeleteSetting
        End Sub
        ''' <summary>
        ''' Sets Author to "test" on the new archive; LoadData later writes it into its call record,
        ''' which shows it received the same archive.
        ''' </summary>
        Public Sub InitializeNewArchive(profile As ProfileConfiguration, arch As ComCommon.Archive) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.InitializeNewArchive
            Calls.Add("InitializeNewArchive")
            arch.Author = "test"
        End Sub
        Public Sub StartExport(profile As ProfileConfiguration, arch As ComCommon.Archive) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.StartExport
            Calls.Add("StartExport")
        End Sub
        Public Sub FinishExport(profile As ProfileConfiguration, arch As ComCommon.Archive, success As Boolean) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.FinishExport
            ' The Boolean is concatenated as "True" or "False", so the record reads like
            ' "FinishExport True".
            Calls.Add("FinishExport " & success)
            ' Reads how many Person rows the archive holds once the export ends; the test expects
            ' the two rows from LoadData.
            ExportedRows = arch.Tables.ItemByKey("Person").RowCount
        End Sub
        Public Function LoadData(profile As ProfileConfiguration, arch As ComCommon.Archive, tableDefinition As ComCommon.Table, currentData As ComDataTable, relationData As ComDataTable, sourceRelation As ComCommon.Relation) As ComDataTable Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.LoadData
            Calls.Add("LoadData " & tableDefinition.Name & " " & arch.Author)
            ' A column is added, typed, read back and removed again, so the table keeps only the
            ' profile's ID and Name columns before any rows are filled.
            Dim col As ComDataColumn = currentData.NewColumn()
            col.DataType = "Int32"
            NewColumnType = col.DataType
            currentData.RemoveColumn(col)
            ' Fills two rows: ID 1 with Name "N1", and ID 2 with Name "N2". No separate add call
            ' follows NewRow, yet the test expects both rows to be counted at FinishExport.
            For i As Integer = 1 To 2
                Dim row As ComDataRow = currentData.NewRow()
                row.SetItemByName("ID", i)
                row.SetItemByName("Name", "N" & i)
            Next
            ' Returns the same table it was given, now filled.
            Return currentData
        End Function
        Public Sub AddAnnex(profile As ProfileConfiguration, arch As ComCommon.Archive) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.AddAnnex
        End Sub
        Public Sub StartImport(profile As ProfileConfiguration, arch As ComCommon.Archive) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.StartImport
        End Sub
        Public Sub FinishImport(profile As ProfileConfiguration, arch As ComCommon.Archive, success As Boolean) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.FinishImport
        End Sub
        Public Sub StoreData(profile As ProfileConfiguration, arch As ComCommon.Archive, tableDefinition As ComCommon.Table, currentData As ComDataTable, relationData As ComDataTable, sourceRelation As ComCommon.Relation) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.StoreData
        End Sub
        Public Sub StoreAnnex(profile As ProfileConfiguration, arch As ComCommon.Archive) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.StoreAnnex
        End Sub
    End Class

    Public Class ComTests

        ''' <summary>
        ''' Runs an export through RennovexFramework on the in-memory storage. In "LoadData Person
        ''' test", the final word is the Author that InitializeNewArchive set, so the archive is
        ''' shared across the callbacks.
        ''' </summary>
        <Fact>
        Public Sub ExportRunsOnTheClientStorageThroughWrappers()
            Dim storage As New MemoryStorage()
            ' The framework is disposed before the assertions below run, so they check what the
            ' storage recorded during the export itself.
            Using framework As New RennovexFramework()
                framework.Initialize(storage)
                ' The export of profile "p" must report success.
                Assert.True(framework.Export(0, "p"))
            End Using
            ' "FinishExport True" shows that the export's success flag reached the storage.
            Assert.Equal({"InitializeNewArchive", "StartExport", "LoadData Person test", "FinishExport True"}, storage.Calls)
            Assert.Equal(2, storage.ExportedRows)
            Assert.Equal("Int32", storage.NewColumnType)
        End Sub

        ''' <summary>
        ''' A second Initialize on the same framework must throw. The thrown message must also
        ''' appear in the text returned by GetLastExceptionInformation.
        ''' </summary>
        <Fact>
        Public Sub SecondInitializeIsRefused()
            Using framework As New RennovexFramework()
                framework.Initialize(New MemoryStorage())
                Dim ex As InvalidOperationException = Assert.Throws(Of InvalidOperationException)(Sub() framework.Initialize(New MemoryStorage()))
                Assert.Contains(ex.Message, framework.GetLastExceptionInformation())
            End Using
        End Sub

        ''' <summary>
        ''' Builds an archive by hand with no framework, saves it to a temporary file and reads it
        ''' back through ResetFromFile.
        ''' </summary>
        <Fact>
        Public Sub AuthoredArchiveReadsBack()
            ' The "N" format gives 32 hex digits without hyphens, so each run writes to its own
            ' file name.
            Dim archiveFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".smx")
            Try
                Using arch As New ComCommon.Archive()
                    Dim table As New ComCommon.Table() With {.Name = "Person"}
                    table.Columns.Add(New ComCommon.Column() With {.Name = "ID", .Type = GlobalDeclarations.ColumnType.Int})
                    arch.Tables.Add(table)
                    ' One Person row with ID 7, under a RennovexData root element.
                    arch.AddData("<RennovexData><Person><ID>7</ID></Person></RennovexData>", "Person")
                    arch.SaveToFile(archiveFile)
                End Using
                Using back As New ComCommon.Archive()
                    back.ResetFromFile(archiveFile)
                    Dim table As ComCommon.Table = back.Tables(0)
                    ' The three values are compared as strings in a single array: table name,
                    ' first column name and a RowCount of 1.
                    Assert.Equal({"Person", "ID", "1"}, {table.Name, table.Columns(0).Name, CStr(table.RowCount)})
                    ' The data entry is looked up by both name and entry type, and its content
                    ' must still contain the row's XML.
                    Assert.True(back.Entries.Contains("Person", GlobalDeclarations.EntryType.Data))
                    Assert.Contains("<ID>7</ID>", back.GetData(back.Entries.ItemByName("Person", GlobalDeclarations.EntryType.Data)))
                End Using
            Finally
                ' Runs even when an assertion fails; File.Delete does not throw if the file is
                ' missing.
                File.Delete(archiveFile)
            End Try
        End Sub

    End Class

End Namespace
