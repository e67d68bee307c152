Namespace ErrorUI

    ''' <summary>
    ''' Puts exported error text on the clipboard.
    ''' </summary>
    Public Class XmlExport

        Public Sub CopyToClipboard(ByVal text As String)
            If String.IsNullOrEmpty(text) Then Return
            Clipboard.SetText(text)
        End Sub

    End Class

End Namespace
