Imports System.IO
Imports System.IO.Compression

''' <summary>
''' Window of the Debug.FileViewer transformer: shows the content of the file being transformed.
''' </summary>
''' <remarks></remarks>
Partial Class FileViewer

    ''' <summary>
    ''' Shows the file's content and its path in the title. A zip container (an archive file) is
    ''' shown entry by entry; an entry that is not text shows only its size.
    ''' </summary>
    Public Sub ShowFile(ByVal fileName As String)
        Me.Text = String.Concat("FileViewer - ", fileName)
        If String.IsNullOrEmpty(fileName) OrElse Not File.Exists(fileName) Then
            Me.txContent.Text = String.Empty
            Exit Sub
        End If

        Dim bytes() As Byte = File.ReadAllBytes(fileName)
        If bytes.Length >= 4 AndAlso bytes(0) = &H50 AndAlso bytes(1) = &H4B AndAlso bytes(2) = 3 AndAlso bytes(3) = 4 Then
            Dim text As New System.Text.StringBuilder()
            Using zip As New ZipArchive(New MemoryStream(bytes), ZipArchiveMode.Read)
                For Each entry As ZipArchiveEntry In zip.Entries
                    text.AppendLine(String.Format("----- {0} ({1} bytes) -----", entry.FullName, entry.Length))
                    Using ms As New MemoryStream()
                        Using es As Stream = entry.Open()
                            es.CopyTo(ms)
                        End Using
                        text.AppendLine(ToText(ms.ToArray()))
                    End Using
                Next
            End Using
            Me.txContent.Text = text.ToString()
        Else
            Me.txContent.Text = ToText(bytes)
        End If
        Me.txContent.Select(0, 0)
    End Sub

    Private Shared Function ToText(ByVal bytes() As Byte) As String
        If Array.IndexOf(bytes, CByte(0)) >= 0 Then
            Return String.Empty
        End If
        Dim text As String = System.Text.Encoding.UTF8.GetString(bytes)
        ' A TextBox needs CR LF to break lines.
        Return text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
    End Function

End Class
