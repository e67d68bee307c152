Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports Jalnoto.Rennovex.Framework.Core
Imports Jalnoto.Rennovex.Framework.Core.Interfaces
Imports Jalnoto.Rennovex.Framework.Core.UI
Imports Jalnoto.Rennovex.Framework.Core.UI.DefaultUI
Imports Jalnoto.Rennovex.Framework.Core.UI.ErrorUI

Namespace CoreUI

    ''' <summary>A BaseForm that closes itself from its Load handler.</summary>
    Friend Class SelfClosingForm
        Inherits BaseForm

        ''' <summary>
        ''' Set by the Load handler, so the test can tell that showing the form really ran Load.
        ''' </summary>
        Public Loaded As Boolean

        ''' <summary>
        ''' Setting DialogResult to a value other than None while the form is shown modally ends
        ''' ShowDialog. The form therefore closes itself as soon as it loads, and ShowDialog returns
        ''' OK without any input.
        ''' </summary>
        Private Sub SelfClosingForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            Loaded = True
            DialogResult = DialogResult.OK
        End Sub
    End Class

    ''' <summary>An exception that hides a base property, as database exceptions hide ErrorCode.</summary>
    Friend Class HidingErrorCodeException
        Inherits Runtime.InteropServices.ExternalException

        ''' <summary>
        ''' Shadows hides the inherited Integer ErrorCode behind a String member of the same name.
        ''' The ErrorHelper test expects the text built for this exception to carry this derived
        ''' value, Constraint.
        ''' </summary>
        Public Shadows ReadOnly Property ErrorCode As String
            Get
                Return "Constraint"
            End Get
        End Property
    End Class

    ''' <summary>One-connection SMTP listener on the loopback address that keeps the mail data it receives.</summary>
    Friend Class LoopbackSmtpListener
        ''' <summary>
        ''' Port 0 lets the operating system choose a free port. Port reads the port actually
        ''' assigned once Start has run.
        ''' </summary>
        Private ReadOnly m_Listener As New TcpListener(IPAddress.Loopback, 0)
        Private ReadOnly m_Thread As Threading.Thread
        ''' <summary>
        ''' Written by the server thread when a DATA block ends and read by the test after WaitDone.
        ''' It stays empty if no DATA command arrives or the wait times out.
        ''' </summary>
        Public Data As String = ""

        ''' <summary>
        ''' Listening starts before the thread does, so Port is valid once the constructor returns,
        ''' and a client that connects early is queued until AcceptTcpClient runs. A background
        ''' thread does not keep the process alive if a test leaves it waiting.
        ''' </summary>
        Public Sub New()
            m_Listener.Start()
            m_Thread = New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
            m_Thread.Start()
        End Sub

        Public ReadOnly Property Port As Integer
            Get
                ' LocalEndpoint holds the assigned port only after Start, which the constructor
                ' has already called.
                Return CType(m_Listener.LocalEndpoint, IPEndPoint).Port
            End Get
        End Property

        ''' <summary>
        ''' Serves a single client. It accepts one connection, sends the greeting, then answers one
        ''' reply per command line until QUIT or end of stream. Afterwards the listener stops, so no
        ''' second connection is accepted.
        ''' </summary>
        Private Sub Serve()
            Using client As TcpClient = m_Listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                ' Limits each read to 10 seconds, so a silent client cannot block the thread
                ' indefinitely.
                stream.ReadTimeout = 10000
                Dim reader As New IO.StreamReader(stream)
                ' SMTP lines end in CR LF. AutoFlush sends each reply at once, because the client
                ' waits for it before it goes on.
                Dim writer As New IO.StreamWriter(stream) With {.AutoFlush = True, .NewLine = vbCrLf}
                ' The client sends nothing until it has read this 220 greeting.
                writer.WriteLine("220 localhost")
                Do
                    Dim line As String = reader.ReadLine()
                    If line Is Nothing Then Exit Do
                    ' Upper-casing matches "data" or "Quit" as well. Every other command, such as
                    ' EHLO, MAIL FROM or RCPT TO, simply gets 250 OK.
                    Dim cmd As String = line.ToUpperInvariant()
                    ' After the 354 reply, the client sends message lines up to a line that holds
                    ' only a dot. Those lines, without the dot and each ending in a line break,
                    ' become Data.
                    If cmd.StartsWith("DATA") Then
                        writer.WriteLine("354 end with .")
                        Dim sb As New Text.StringBuilder
                        Do
                            Dim dataLine As String = reader.ReadLine()
                            If dataLine Is Nothing OrElse dataLine = "." Then Exit Do
                            sb.AppendLine(dataLine)
                        Loop
                        Data = sb.ToString()
                        writer.WriteLine("250 OK")
                    ElseIf cmd.StartsWith("QUIT") Then
                        writer.WriteLine("221 bye")
                        Exit Do
                    Else
                        writer.WriteLine("250 OK")
                    End If
                Loop
            End Using
            m_Listener.Stop()
        End Sub

        ''' <summary>
        ''' Waits at most 10 seconds for the session to end. After that it returns even if the
        ''' thread is still running, in which case Data may still be empty.
        ''' </summary>
        Public Sub WaitDone()
            m_Thread.Join(10000)
        End Sub
    End Class

    Public Class BaseUITests

        ''' <summary>
        ''' The interfaces the default factory is expected to create. The first test asks the
        ''' factory for each one in turn.
        ''' </summary>
        Private Shared ReadOnly c_Registered As Type() = {GetType(IErrorDialog), GetType(IProfileConfigurationDialog), GetType(IArchiveViewerDialog),
            GetType(IObjectViewerDialog), GetType(IPlugInChooserDialog), GetType(IFolderBrowserDialog), GetType(IOpenFileDialog),
            GetType(ISaveFileDialog), GetType(IViewerEntryList), GetType(IAboutDialog)}

        ''' <summary>Runs action with UIFactory.Singleton back at its default factory, then restores the previous one.</summary>
        Private Shared Sub WithDefaultFactory(ByVal action As Action)
            Dim previous As IUIFactory = UIFactory.Singleton
            ' Clearing Singleton makes its next read return the default factory, as the first test
            ' checks with IsType.
            UIFactory.Singleton = Nothing
            Try
                action()
            Finally
                ' Restored even when the action throws, so later tests keep whatever factory was
                ' set before.
                UIFactory.Singleton = previous
            End Try
        End Sub

        <Fact>
        Public Sub DefaultFactory_GetUI_CreatesEveryRegisteredInterface()
            WithDefaultFactory(
                Sub()
                    Dim factory As IUIFactory = UIFactory.Singleton
                    Assert.IsType(Of DefaultUI.Factory)(factory)
                    For Each t As Type In c_Registered
                        Dim ui As IUI = factory.GetUI(t)
                        Assert.True(t.IsInstanceOfType(ui), t.Name)
                        ' A UI that is disposable is disposed right away, so forms created by
                        ' GetUI do not stay open after the test.
                        Dim disposable As IDisposable = TryCast(ui, IDisposable)
                        If disposable IsNot Nothing Then disposable.Dispose()
                    Next
                End Sub)
        End Sub

        <Fact>
        Public Sub GetUI_UnregisteredInterface_ThrowsUIRegistrationException()
            ' IMessageDialog is not among the registered interfaces, so asking for it throws
            ' rather than returning Nothing.
            Assert.Throws(Of UIRegistrationException)(Function() New DefaultUI.Factory().GetUI(GetType(IMessageDialog)))
        End Sub

        <Fact>
        Public Sub NullFactory_ErrorDialog_ShowsNothing()
            Dim dlg As IErrorDialog = New NullUI.Factory().ErrorDialog
            Assert.IsType(Of NullUI.NullErrorDialog)(dlg)
            ' Comparing the open-form count before and after the call shows that the null dialog
            ' opens no window.
            Dim before As Integer = Application.OpenForms.Count
            dlg.ShowError("message", New InvalidOperationException("x"))
            Assert.Equal(before, Application.OpenForms.Count)
        End Sub

        <Fact>
        Public Sub BaseForm_ShowDialogWithOwner_RunsLoadAndReturnsResult()
            Using owner As New Form(), dlg As New SelfClosingForm()
                ' The owner is shown first so ShowDialog gets a visible owner window.
                owner.Show()
                ' ShowDialog only returns once Load has set DialogResult, so this line finishes
                ' without input.
                Assert.Equal(DialogResult.OK, dlg.ShowDialog(owner))
                Assert.True(dlg.Loaded)
            End Using
        End Sub

        <Fact>
        Public Sub BaseForm_DateTimer_UpdatesTheDateLabelEachTimeShown()
            ' Declared outside the Using so IsDisposed can still be checked after the block ends.
            Dim frm As New BaseForm()
            Dim updated As New List(Of Boolean)
            Using frm
                Dim dateLabel As ToolStripItem = DirectCast(frm.Controls("ssMain"), StatusStrip).Items("tslDate")
                ' Two passes show that the timer refreshes the label on every showing, not only on
                ' the first.
                For i As Integer = 1 To 2
                    ' Empties the label once shown, then waits up to 3 seconds for the timer to fill it
                    Dim until As Date = Date.MaxValue
                    Dim watch As New Timer With {.Interval = 100}
                    ' A Windows Forms Timer ticks on the UI thread, so this handler runs inside
                    ' the ShowDialog message loop. The first tick clears the label. A later tick
                    ' ends the pass once the label has text again or the 3 seconds have run out.
                    AddHandler watch.Tick, Sub()
                                               If until = Date.MaxValue Then
                                                   dateLabel.Text = String.Empty
                                                   until = Date.Now.AddSeconds(3)
                                               ElseIf dateLabel.Text.Length > 0 OrElse Date.Now > until Then
                                                   watch.Dispose()
                                                   ' A timeout records False, so the final assertion
                                                   ' fails instead of the test hanging.
                                                   updated.Add(dateLabel.Text.Length > 0)
                                                   ' Setting DialogResult hides the form and ends
                                                   ' ShowDialog without disposing it, so the same form
                                                   ' can be shown again on the next pass.
                                                   frm.DialogResult = DialogResult.OK
                                               End If
                                           End Sub
                    watch.Start()
                    frm.ShowDialog()
                Next
            End Using
            Assert.Equal({True, True}, updated.ToArray())
            ' The form is disposed by the Using block, not by ShowDialog.
            Assert.True(frm.IsDisposed)
        End Sub

        <Fact>
        Public Sub IsNotNullBinding_UncheckedBox_ClearsTheValue()
            Dim table As New DataTable
            table.Columns.Add("Name", GetType(String))
            table.Rows.Add("Muster")
            ' The binding is internal to the part
            Dim bindingType As Type = GetType(BaseForm).Assembly.GetType("Jalnoto.Rennovex.Framework.Core.UI.DefaultUI.IsNotNullBinding")
            Using frm As New Form, box As New CheckBox
                frm.Controls.Add(box)
                ' The arguments follow the Binding(propertyName, dataSource, dataMember) pattern:
                ' Checked is bound to the Name column of the table.
                Dim binding As Binding = DirectCast(Activator.CreateInstance(bindingType, "Checked", table, "Name"), Binding)
                box.DataBindings.Add(binding)
                ' Bindings are resolved only once the control is created, so the form is shown
                ' before Checked is read.
                frm.Show()
                ' The row's non-null Name makes the box checked.
                Assert.True(box.Checked)

                box.Checked = False
                ' WriteValue pushes the unchecked state into the row. The test expects DBNull
                ' there, not False or an empty string.
                binding.WriteValue()
                Assert.True(IsDBNull(table.Rows(0)("Name")))
            End Using
        End Sub

        <Fact>
        Public Sub ErrorDialog_ShowError_ShowsMessageChainAndData()
            ' Three-level chain: outer, then middle, then the IOException at the root.
            Dim ex As New InvalidOperationException("outer", New InvalidOperationException("middle", New IO.IOException("disk full")))
            ' ShowError returns with the dialog still open, which is why the dialog is looked up
            ' among the open forms afterwards.
            WithDefaultFactory(Sub() UIFactory.Singleton.ErrorDialog.ShowError("Saving failed", ex))
            ' Processes pending messages so the dialog finishes loading and filling its controls
            ' before they are read.
            Application.DoEvents()
            ' Last picks the newest error dialog if an earlier one is still open.
            Dim frm As ErrorDialog = Application.OpenForms.OfType(Of ErrorDialog)().Last()
            Try
                Assert.Contains("Saving failed", frm.Controls("txMessage").Text)
                ' Root node, then one node per exception of the chain
                Dim tree As TreeView = DirectCast(frm.Controls("tvExceptions"), TreeView)
                Dim names As New List(Of String)
                Dim node As TreeNode = tree.Nodes(0)
                ' Follows the first child at each level, so names lists the chain from the outer
                ' exception down to the root cause.
                While node.Nodes.Count > 0
                    node = node.Nodes(0)
                    names.Add(node.Text)
                End While
                Assert.Equal({"InvalidOperationException", "InvalidOperationException", "IOException"}, names.ToArray())
                Assert.True(tree.Visible)
                Assert.True(DirectCast(frm.Controls("gridDetail"), DataGridView).Rows.Count > 0)
                ' The data the exports write: one table per exception, same types kept apart
                Dim ds As DataSet = DirectCast(GetType(ErrorDialog).GetField("m_Data", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm), DataSet)
                ' Three tables, one per exception, even though two of the exceptions share the
                ' type InvalidOperationException.
                Assert.Equal(3, ds.Tables.Count)
                Assert.Contains("disk full", ds.GetXml())
                ' Shown without an owner, the dialog is modeless: OK closes it all the same
                DirectCast(frm.Controls("btOK"), Button).PerformClick()
                Assert.True(frm.IsDisposed)
            Finally
                frm.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Recursive depth-first walk that lists each match before the matches nested inside it. It
        ''' finds controls at any depth, not only direct children.
        ''' </summary>
        Private Shared Function FindControls(Of T As Control)(ByVal parent As Control) As IEnumerable(Of T)
            Dim result As New List(Of T)
            For Each c As Control In parent.Controls
                If TypeOf c Is T Then result.Add(DirectCast(c, T))
                result.AddRange(FindControls(Of T)(c))
            Next
            Return result
        End Function

        <Fact>
        Public Sub ErrorHelper_HiddenProperty_ShowsTheDerivedValue()
            ' Expects the text built for the exception to carry the shadowing property's value,
            ' not the inherited one.
            Assert.Contains("ErrorCode: Constraint", ErrorHelper.CreateString(New HidingErrorCodeException(), False))
        End Sub

        <Fact>
        Public Sub FileExport_Export_WritesTheChainAsXml()
            ' A GUID in the name keeps repeated or parallel runs from colliding. The file is
            ' deleted once it has been read.
            Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "rennovex-error-" & Guid.NewGuid().ToString("N") & ".xml")
            Dim ex As New InvalidOperationException("outer", New IO.IOException("disk full"))
            Dim ds As New DataSet("ErrorReport")
            ds.Tables.Add(ErrorHelper.CreateDataTable(ex))
            ds.Tables.Add(ErrorHelper.CreateDataTable(ex.InnerException))
            ' Types the file name into the save dialog once it is shown
            Dim typer As New Timer With {.Interval = 700}
            ' Counts timer ticks. At 700 ms per tick, anything past 15 ticks is about 10.5
            ' seconds, after which any modal form is closed.
            Dim ticks As Integer = 0
            AddHandler typer.Tick, Sub()
                                       ticks += 1
                                       ' ToList copies the open-form list first, because clicking
                                       ' Save or closing a form changes Application.OpenForms
                                       ' during the loop.
                                       For Each dlg As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           ' No save dialog found in time: close it so the test fails instead of hanging
                                           If ticks > 15 AndAlso dlg.Modal Then dlg.Close()
                                           ' The file-name box is taken to be the editable combo
                                           ' box, one with DropDown style. Forms without one are
                                           ' skipped.
                                           Dim name As ComboBox = FindControls(Of ComboBox)(dlg).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                                           If name Is Nothing Then Continue For
                                           ' Stopped before typing, so the timer does not act
                                           ' again while the dialog handles the click.
                                           typer.Stop()
                                           name.Text = file
                                           ' First throws if no button is labelled Save.
                                           FindControls(Of Button)(dlg).First(Function(c) c.Text = "Save").PerformClick()
                                       Next
                                   End Sub
            Using owner As New Form(), export As New FileExport()
                owner.Show()
                typer.Start()
                ' Export blocks in the save dialog's modal loop. The timer ticks inside that loop
                ' and fills in the name. The test expects True once the file is written.
                Assert.True(export.Export(owner, ds, ex))
            End Using
            ' Disposed only after Export has returned, since its handler runs during the export.
            typer.Dispose()
            Dim xml As String = IO.File.ReadAllText(file)
            IO.File.Delete(file)
            Assert.Contains("<InvalidOperationException>", xml)
            Assert.Contains("disk full", xml)
        End Sub

        <Fact>
        Public Sub SmtpExport_Export_MailsTheErrorToTheServer()
            ' Created first so its port is known when the export is configured.
            Dim server As New LoopbackSmtpListener()
            Dim ex As New InvalidOperationException("outer", New IO.IOException("disk full"))
            Dim ds As New DataSet("ErrorReport")
            ds.Tables.Add(ErrorHelper.CreateDataTable(ex))
            ' The server is given as host:port, pointing at the listener's loopback port.
            Dim export As New SmtpExport("app@localhost", "support@localhost", "Error", "127.0.0.1:" & server.Port)
            Assert.True(export.Export(Nothing, ds, ex))
            ' Data is written on the server thread, so the session must end before it is read.
            server.WaitDone()
            Assert.Contains("disk full", server.Data)
            ' The mail is expected to carry the data set as an attachment named error.xml.
            Assert.Contains("error.xml", server.Data)
        End Sub

    End Class

End Namespace
