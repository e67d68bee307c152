Imports Jalnoto.Rennovex.Framework.Com

''' <summary>
''' The COM client's part: ComHost.exe &lt;folder&gt; export &lt;profile&gt; | import &lt;profile&gt; | manage | author &lt;archive&gt;.
''' The classes are created by their ProgId (CreateObject) and used late bound, as a COM client does;
''' the storage is the client's own implementation of Com.Core.IStorage (FolderStorage).
''' </summary>
Module Program

    ''' <summary>
    ''' CreateObject looks these ProgIds up in the registry, so the framework's COM classes must be
    ''' registered for them to resolve.
    ''' </summary>
    Private Const c_FrameworkProgId As String = "Jalnoto.Rennovex.Framework.Com.RennovexFramework"
    Private Const c_ArchiveProgId As String = "Jalnoto.Rennovex.Framework.Com.Common.Archive"
    Private Const c_TableProgId As String = "Jalnoto.Rennovex.Framework.Com.Common.Table"
    Private Const c_ColumnProgId As String = "Jalnoto.Rennovex.Framework.Com.Common.Column"

    ''' <summary>
    ''' The exit code is 0 on success, 1 when an exception was caught, and 2 for a usage error or
    ''' unknown command.
    ''' </summary>
    Function Main(ByVal args() As String) As Integer
        ' Only manage works with folder and command alone; the others need a third argument.
        ' "ComHost.exe data export" therefore returns 2.
        If args.Length < 2 OrElse (args(1) <> "manage" AndAlso args.Length < 3) Then
            Console.WriteLine("Usage: ComHost.exe <folder> export <profile> | import <profile> | manage | author <archive>")
            Return 2
        End If

        ' The folder is made absolute before the working directory changes, so a relative folder
        ' argument is resolved against the caller's directory.
        Dim folder As String = Path.GetFullPath(args(0))
        ' Relative paths of the profiles (e.g. the FileCommunicator's Path) are relative to the folder.
        Environment.CurrentDirectory = folder
        ' Declared outside Try so that Catch and Finally can reach it. It stays Nothing for the
        ' author command, so both skip it there.
        Dim framework As Object = Nothing
        Try
            Select Case args(1).ToLowerInvariant()
                Case "author"
                    ' GetFullPath runs after the directory change, so a relative archive name is
                    ' placed inside the folder.
                    AuthorArchive(Path.GetFullPath(args(2)), folder)
                    Return 0
                Case "export", "import", "manage"
                    framework = CreateObject(c_FrameworkProgId)
                    framework.LogLevel = GlobalDeclarations.SourceLevels.Warning
                    ' The framework receives the client's own FolderStorage and works through its
                    ' IStorage methods during Export, Import and ManageProfileConfigurations.
                    framework.Initialize(New FolderStorage(folder))
                    Select Case args(1).ToLowerInvariant()
                        Case "export"
                            ' The late-bound Export result is used as a Boolean to choose between
                            ' the two messages.
                            Console.WriteLine("Export '{0}': {1}", args(2), If(framework.Export(0, args(2)), "delivered", "not delivered"))
                        Case "import"
                            Console.WriteLine("Import '{0}': {1}", args(2), If(framework.Import(0, args(2)), "done", "failed"))
                        Case Else
                            ' Only manage can reach this branch, because the outer Select admits
                            ' just the three commands.
                            framework.ManageProfileConfigurations(0)
                    End Select
                    ' Returns 0 even when export or import reported False; only an exception
                    ' yields 1.
                    Return 0
                Case Else
                    Console.WriteLine("Unknown command '{0}'.", args(1))
                    Return 2
            End Select
        Catch ex As Exception
            ' Late-bound calls wrap the target's exception in TargetInvocationException, so the
            ' loop unwraps to the innermost cause before its message is printed.
            Do While TypeOf ex Is Reflection.TargetInvocationException AndAlso ex.InnerException IsNot Nothing
                ex = ex.InnerException
            Loop
            Console.WriteLine("Error: " & ex.Message)
            If framework IsNot Nothing Then Console.WriteLine(framework.GetLastExceptionInformation())
            Return 1
        Finally
            ' Runs on every path out of Try, including after Return and after errors, whenever the
            ' framework was created.
            If framework IsNot Nothing Then framework.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Authors an archive through the COM wrappers (a table with columns, its data, an annex),
    ''' saves it and reads it back.
    ''' </summary>
    Private Sub AuthorArchive(ByVal file As String, ByVal folder As String)
        Dim arch As Object = CreateObject(c_ArchiveProgId)
        arch.Title = "Authored by ComHost"
        arch.Author = "ComHost"
        arch.Language = "en"

        Dim table As Object = CreateObject(c_TableProgId)
        table.Name = "Person"
        table.FriendlyName = "Persons"
        table.RennovexId = "0.0.0.0"
        ' Each pair gives a column name and type, and each column is added to the table before the
        ' table goes into the archive.
        For Each c As Tuple(Of String, GlobalDeclarations.ColumnType) In {Tuple.Create("ID", GlobalDeclarations.ColumnType.Int),
                                                                         Tuple.Create("Name", GlobalDeclarations.ColumnType.String)}
            Dim col As Object = CreateObject(c_ColumnProgId)
            col.Name = c.Item1
            col.Type = c.Item2
            table.Columns.Add(col)
        Next
        arch.Tables.Add(table)

        ' The XML elements match the table and column names defined above. The returned entry
        ' wrapper is not kept.
        arch.AddDataEx("<RennovexData><Person><ID>1</ID><Name>Muster</Name></Person><Person><ID>2</ID><Name>Beispiel</Name></Person></RennovexData>", "Person", "Persons")
        Dim annex As String = Path.Combine(folder, "annex")
        ' A missing annex folder gives an empty array, so no annex is added.
        For Each f As String In If(Directory.Exists(annex), Directory.GetFiles(annex), New String() {})
            arch.AddAnnexFileEx(f, Path.GetFileName(f))
        Next
        arch.SaveToFile(file)
        ' Disposing the wrapper also disposes the framework archive it created.
        arch.Dispose()
        Console.WriteLine("Saved {0}", file)

        Dim back As Object = CreateObject(c_ArchiveProgId)
        ' A second, separate archive reads the file, so the output shows what was saved rather
        ' than the in-memory object.
        back.ResetFromFile(file)
        Console.WriteLine("Read back '{0}' by {1} ({2}), valid: {3}", back.Title, back.Author, back.Language, back.ValidateData())
        For Each t As Object In back.Tables.GetEnumerator()
            Dim names As New List(Of String)
            For Each c As Object In t.Columns.GetEnumerator()
                names.Add(c.Name & ":" & c.Type.ToString())
            Next
            Console.WriteLine("  table {0} ({1}), {2} row(s): {3}", t.Name, t.FriendlyName, t.RowCount, String.Join(", ", names))
        Next
        For Each e As Object In back.Entries.GetEnumerator()
            Console.WriteLine("  entry {0} [{1}] {2} bytes", e.Name, e.EntryType.ToString(), e.Size)
            ' Only data entries have their content printed; annex entries show name, type and size
            ' only.
            If e.EntryType = GlobalDeclarations.EntryType.Data Then Console.WriteLine("    " & back.GetData(e))
        Next
        back.Dispose()
    End Sub

End Module
