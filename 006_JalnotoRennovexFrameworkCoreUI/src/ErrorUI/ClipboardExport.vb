Namespace ErrorUI
    ''' <summary>
    ''' Export that targets the clipboard. It supplies ExportSTA, which AbstractExport requires.
    ''' </summary>
    Public Class ClipboardExport : Inherits AbstractExport

        Public Sub New()

        End Sub

        Public Sub New(ByVal displayText As String)

        End Sub

        ''' <summary>
        ''' Required override of the abstract ExportSTA in AbstractExport.
        ''' </summary>
        Protected Overrides Function ExportSTA(ByVal owner As System.Windows.Forms.IWin32Window, ByVal ds As System.Data.DataSet, ByVal ex As System.Exception) As Boolean

        End Function

        Private Shared Function CheckDisplayText(ByVal s As String) As String

        End Function
    End Class
End Namespace
