Imports Jalnoto.Rennovex.Framework.Com
Imports Jalnoto.Rennovex.Framework.Core
Imports ComCommon = Jalnoto.Rennovex.Framework.Com.Common

''' <summary>
''' The storage a COM client implements (Com.Core.IStorage), over a folder:
''' profiles\&lt;name&gt;.xml, settings\&lt;section&gt;\&lt;key&gt;.txt, data\&lt;table&gt;.csv (export
''' source, first line the column names) and annex\* (files added to every export). Imported rows
''' are printed, not stored.
''' </summary>
Public Class FolderStorage
    Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage

    ''' <summary>
    ''' Root folder under which every path of this class is built. It is set once and never changed,
    ''' and the profiles, settings, data and annex subfolders all hang below it.
    ''' </summary>
    Private ReadOnly m_Folder As String

    ''' <summary>
    ''' The folder is only stored here and is neither checked nor created. Subfolders come into
    ''' being only when a profile or setting is first saved.
    ''' </summary>
    Public Sub New(ByVal folder As String)
        m_Folder = folder
    End Sub

    Private Function SubFolder(ByVal ParamArray parts() As String) As String
        Return Path.Combine({m_Folder}.Concat(parts).ToArray())
    End Function

#Region "Profiles and settings"

    Public Function LoadProfileConfiguration(ByVal name As String) As String Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.LoadProfileConfiguration
        ' An unknown profile gives an empty string.
        Dim file As String = SubFolder("profiles", name & ".xml")
        ' The whole file text is returned as the profile configuration, with no parsing.
        Return If(IO.File.Exists(file), IO.File.ReadAllText(file), String.Empty)
    End Function

    Public Sub SaveProfileConfiguration(ByVal name As String, ByVal data As String) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.SaveProfileConfiguration
        ' CreateDirectory does nothing when the folder already exists, so the first save works as
        ' well as later ones. WriteAllText then replaces any earlier content of the profile.
        Directory.CreateDirectory(SubFolder("profiles"))
        File.WriteAllText(SubFolder("profiles", name & ".xml"), data)
    End Sub

    Public Sub DeleteProfileConfiguration(ByVal name As String) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.DeleteProfileConfiguration
        ' No existence check is made first. File.Delete returns quietly for a missing file as long
        ' as the profiles folder exists.
        File.Delete(SubFolder("profiles", name & ".xml"))
    End Sub

    Public Function ListProfileConfigurations() As String() Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.ListProfileConfigurations
        ' Without this check, GetFiles would raise an exception for a folder that was never
        ' created, so a store with no saved profiles yields an empty list.
        If Not Directory.Exists(SubFolder("profiles")) Then Return New String() {}
        ' Names are taken without folder and extension and sorted, so profiles b.xml and a.xml are
        ' listed as {"a", "b"}.
        Return Directory.GetFiles(SubFolder("profiles"), "*.xml").Select(Function(f) Path.GetFileNameWithoutExtension(f)).OrderBy(Function(n) n).ToArray()
    End Function

    Public Sub SaveSetting(ByVal section As String, ByVal key As String, ByVal value As String) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.SaveSetting
        Directory.CreateDirectory(SubFolder("settings", section))
        File.WriteAllText(SubFolder("settings", section, key & ".txt"), value)
    End Sub

    Public Function ReadSetting(ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.ReadSetting
        Dim file As String = SubFolder("settings", section, key & ".txt")
        ' Only a missing file yields defaultValue. An existing empty file returns an empty string
        ' instead.
        Return If(IO.File.Exists(file), IO.File.ReadAllText(file), defaultValue)
    End Function

    Public Function ListSettings(ByVal section As String) As String() Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.ListSettings
        ' A section that was never saved gives an empty list rather than an exception.
        If Not Directory.Exists(SubFolder("settings", section)) Then Return New String() {}
        ' Unlike ListProfileConfigurations, the keys are not sorted and come in the order GetFiles
        ' returns them.
        Return Directory.GetFiles(SubFolder("settings", section), "*.txt").Select(Function(f) Path.GetFileNameWithoutExtension(f)).ToArray()
    End Function

    Public Sub DeleteSetting(ByVal section As String, ByVal key As String) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.DeleteSetting
        ' Deletes the key's file only; the section folder stays even when it becomes empty.
        File.Delete(SubFolder("settings", section, key & ".txt"))
    End Sub

#End Region

#Region "Export"

    Public Sub InitializeNewArchive(ByVal profile As ProfileConfiguration, ByVal arch As ComCommon.Archive) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.InitializeNewArchive
        ' Fills author and language on the archive the framework passes in, before export begins.
        arch.Author = "ComHost"
        arch.Language = "en"
        ' The table count printed is what the archive holds when this call is made.
        Console.WriteLine("InitializeNewArchive: profile '{0}', {1} table(s)", profile.Name, arch.Tables.Count)
    End Sub

    Public Sub StartExport(ByVal profile As ProfileConfiguration, ByVal arch As ComCommon.Archive) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.StartExport
        ' Only logs; nothing is prepared in storage for the export.
        Console.WriteLine("StartExport: profile '{0}'", profile.Name)
    End Sub

    Public Sub FinishExport(ByVal profile As ProfileConfiguration, ByVal arch As ComCommon.Archive, ByVal success As Boolean) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.FinishExport
        ' Prints the success flag exactly as the framework reports it.
        Console.WriteLine("FinishExport: profile '{0}', success {1}", profile.Name, success)
    End Sub

    ''' <summary>
    ''' Fills the table the framework hands over from data\&lt;table&gt;.csv.
    ''' </summary>
    Public Function LoadData(ByVal profile As ProfileConfiguration, ByVal arch As ComCommon.Archive, ByVal tableDefinition As ComCommon.Table, ByVal currentData As ComDataTable, ByVal relationData As ComDataTable, ByVal sourceRelation As ComCommon.Relation) As ComDataTable Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.LoadData
        ' The table definition's name picks the file, so a table named Person is read from
        ' data\Person.csv.
        Dim file As String = SubFolder("data", tableDefinition.Name & ".csv")
        Dim count As Integer = 0
        If IO.File.Exists(file) Then
            ' Blank and whitespace-only lines are dropped first, so the first non-blank line is
            ' taken as the header of column names.
            Dim lines() As String = IO.File.ReadAllLines(file).Where(Function(l) l.Trim().Length > 0).ToArray()
            ' Values are split on every comma with no quoting, so each comma in a line starts a
            ' new field.
            Dim names() As String = lines(0).Split(","c)
            For Each line As String In lines.Skip(1)
                Dim values() As String = line.Split(","c)
                ' Each data line gets a fresh row from currentData.NewRow, which is filled by
                ' column name.
                Dim row As ComDataRow = currentData.NewRow()
                For i As Integer = 0 To Math.Min(names.Length, values.Length) - 1
                    ' Empty fields are skipped, so that column keeps whatever NewRow gave it.
                    ' Names and values are trimmed, so " Name " sets Name.
                    If values(i).Length > 0 Then row.SetItemByName(names(i).Trim(), values(i).Trim())
                Next
                ' Counts every data line, including one whose fields were all empty.
                count += 1
            Next
        End If
        ' A missing file still prints a line, with 0 rows and the expected file name.
        Console.WriteLine("LoadData {0}: {1} row(s) from {2}{3}", tableDefinition.Name, count, Path.GetFileName(file),
                          If(sourceRelation Is Nothing, "", " (relation " & sourceRelation.Name & ")"))
        ' Returns the same table instance it was handed; relationData is not read.
        Return currentData
    End Function

    Public Sub AddAnnex(ByVal profile As ProfileConfiguration, ByVal arch As ComCommon.Archive) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.AddAnnex
        If Not Directory.Exists(SubFolder("annex")) Then Return
        ' Only files directly in the annex folder are added, not those in subfolders. Each is
        ' stored under its bare file name.
        For Each file As String In Directory.GetFiles(SubFolder("annex"))
            Dim entry As ComCommon.ArchiveEntry = arch.AddAnnexFileEx(file, Path.GetFileName(file))
            Console.WriteLine("AddAnnex: {0} ({1} bytes)", entry.Name, entry.Size)
        Next
    End Sub

#End Region

#Region "Import"

    Public Sub StartImport(ByVal profile As ProfileConfiguration, ByVal arch As ComCommon.Archive) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.StartImport
        ' Logs the title and author taken from the archive the framework passes in.
        Console.WriteLine("StartImport: profile '{0}', archive '{1}' by {2}", profile.Name, arch.Title, arch.Author)
    End Sub

    Public Sub FinishImport(ByVal profile As ProfileConfiguration, ByVal arch As ComCommon.Archive, ByVal success As Boolean) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.FinishImport
        Console.WriteLine("FinishImport: profile '{0}', success {1}", profile.Name, success)
    End Sub

    ''' <summary>
    ''' Prints the rows the framework delivers for a table.
    ''' </summary>
    Public Sub StoreData(ByVal profile As ProfileConfiguration, ByVal arch As ComCommon.Archive, ByVal tableDefinition As ComCommon.Table, ByVal currentData As ComDataTable, ByVal relationData As ComDataTable, ByVal sourceRelation As ComCommon.Relation) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.StoreData
        Dim columns As ComCollection = currentData.Columns
        Dim rows As ComCollection = currentData.Rows
        Console.WriteLine("StoreData {0}: {1} row(s)", tableDefinition.Name, rows.Count)
        ' Rows are read by index through the ComCollection wrappers, and each value is paired with
        ' the column at the same index.
        For r As Integer = 0 To rows.Count - 1
            Dim row As ComDataRow = CType(rows.GetItem(r), ComDataRow)
            Dim fields As New List(Of String)
            For c As Integer = 0 To columns.Count - 1
                ' Values are formatted with the invariant culture, so 1.5 prints as "1.5" on any
                ' locale. Convert.ToString turns Nothing and DBNull into an empty string.
                fields.Add(CType(columns.GetItem(c), ComDataColumn).ColumnName & "=" & Convert.ToString(row.GetItem(c), Globalization.CultureInfo.InvariantCulture))
            Next
            ' One line per row, for example "  ID=1; Name=Muster".
            Console.WriteLine("  " & String.Join("; ", fields))
        Next
    End Sub

    Public Sub StoreAnnex(ByVal profile As ProfileConfiguration, ByVal arch As ComCommon.Archive) Implements Jalnoto.Rennovex.Framework.Com.Core.IStorage.StoreAnnex
        For Each entry As ComCommon.ArchiveEntry In arch.Entries.GetEnumerator()
            ' Only annex entries are reported, and nothing is written to disk.
            If entry.EntryType = GlobalDeclarations.EntryType.Annex Then
                Console.WriteLine("StoreAnnex: {0} ({1} bytes)", entry.Name, entry.Size)
            End If
        Next
    End Sub

#End Region

End Class
