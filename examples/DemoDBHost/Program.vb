' Does the part of the demo database's own host application, which is not rebuilt: it creates the
' COM class FrameworkWrapper, sets Database and LogLevel, registers an event sink and calls
' ManageProfileConfigurations, ExportEx or ImportEx. "view" opens an archive file in the framework's
' archive viewer.
Imports System.Windows.Forms
Imports Jalnoto.Rennovex.DemoDB.Integration
Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

''' <summary>
''' Receives the framework events; FrameworkWrapper calls EventRaised late-bound.
''' </summary>
Public Class EventSink

    Public Sub EventRaised(ByVal eventName As String, ByVal eventParameter As String)
        Console.WriteLine("{0} {1}", eventName, eventParameter)
    End Sub

End Class

Public Module Program

    Private Const c_Usage As String = _
        "usage: DemoDBHost.exe [--loglevel <Off|Critical|Error|Warning|Information|Verbose|All>] " & _
        "<database> manage | export <profile> [name=value...] | import <profile> [name=value...] | view <archive>"

    <STAThread()>
    Public Function Main(ByVal args() As String) As Integer
        Dim arguments As New List(Of String)(args)
        Dim level As LogLevels = LogLevels.Information

        Dim i As Integer = arguments.FindIndex(Function(a) a.StartsWith("--loglevel", StringComparison.OrdinalIgnoreCase))
        If i >= 0 Then
            Dim value As String
            If arguments(i).Contains("=") Then
                value = arguments(i).Substring(arguments(i).IndexOf("="c) + 1)
                arguments.RemoveAt(i)
            ElseIf i + 1 < arguments.Count Then
                value = arguments(i + 1)
                arguments.RemoveRange(i, 2)
            Else
                Return Usage()
            End If
            If Not [Enum].TryParse(value, True, level) Then
                Return Usage()
            End If
        End If

        If arguments.Count < 2 Then
            Return Usage()
        End If
        Dim command As String = arguments(1).ToLowerInvariant()
        If command <> "manage" AndAlso arguments.Count < 3 Then
            Return Usage()
        End If

        Try
            If command = "view" Then
                Return View(arguments(2))
            End If

            ' What the host does: create the COM class, point it at its database, set the
            ' log level and register its event sink.
            Using wrapper As New FrameworkWrapper()
                wrapper.Database = arguments(0)
                wrapper.LogLevel = level
                wrapper.RegisterEventSink(New EventSink())

                Dim parameters() As String = arguments.Skip(3).ToArray()
                Select Case command
                    Case "manage"
                        wrapper.ManageProfileConfigurations(0)
                    Case "export"
                        wrapper.ExportEx(0, arguments(2), parameters)
                    Case "import"
                        wrapper.ImportEx(0, arguments(2), parameters)
                    Case Else
                        Return Usage()
                End Select
            End Using
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine("Error: {0}: {1}", ex.GetType().FullName, ex.Message)
            Return 1
        End Try
    End Function

    Private Function View(ByVal file As String) As Integer
        ' The viewer opens the file itself and shows its own message for a missing or invalid one.
        Using arch As New Archive() With {.Path = IO.Path.GetFullPath(file)}
            Using viewer As IArchiveViewerDialog = DirectCast(UIFactory.Singleton.GetUI(GetType(IArchiveViewerDialog)), IArchiveViewerDialog)
                viewer.ShowDialog(Nothing, Nothing, arch)
            End Using
        End Using
        Return 0
    End Function

    Private Function Usage() As Integer
        Console.Error.WriteLine(c_Usage)
        Return 2
    End Function

End Module
