' Copies error details to the clipboard as plain text inside ExportSTA, which AbstractExport runs
' on an STA thread as clipboard access requires. The text of the exception chain comes first, with
' the DataSet XML as a fallback, and False is returned when both are empty.
Namespace ErrorUI
    Public Class ClipboardExport : Inherits AbstractExport

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' CheckDisplayText turns empty or blank text, such as "  ", into the resource default, and
        ''' the result is used as both name and display text.
        ''' </summary>
        Public Sub New(ByVal displayText As String)
            MyBase.New(CheckDisplayText(displayText))
        End Sub

        Protected Overrides Function ExportSTA(ByVal owner As System.Windows.Forms.IWin32Window, ByVal ds As System.Data.DataSet, ByVal ex As System.Exception) As Boolean
            ' The text of the whole exception chain
            Dim text As String = ErrorHelper.CreateString(ex, True)
            If String.IsNullOrEmpty(text) AndAlso ds IsNot Nothing Then
                text = ds.GetXml()
            End If
            If String.IsNullOrEmpty(text) Then
                Return False
            End If
            Clipboard.SetText(text)
            Return True
        End Function

        Private Shared Function CheckDisplayText(ByVal displayText As String) As String
            ' Check if the displayText is not defined
            If (Not String.IsNullOrEmpty(displayText) AndAlso (Not displayText.Trim = "")) Then
                Return displayText
            End If

            ' Return default value
            Return My.Resources.ClipboardExport_DisplayText
        End Function
    End Class
End Namespace
