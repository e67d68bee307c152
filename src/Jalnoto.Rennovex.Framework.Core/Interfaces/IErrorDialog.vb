' Disposable UI contract for reporting an exception. Starting from the exception alone, the four
' ShowError overloads add, in turn, a message, a title and an owner window.
Namespace Interfaces

    Public Interface IErrorDialog
        Inherits Interfaces.IUI, IDisposable

        Sub ShowError(ByVal ex As Exception)
        Sub ShowError(ByVal message As String, ByVal ex As Exception)
        Sub ShowError(ByVal title As String, ByVal message As String, ByVal ex As Exception)
        Sub ShowError(ByVal owner As System.Windows.Forms.IWin32Window, ByVal title As String, ByVal message As String, ByVal ex As Exception)

    End Interface

End Namespace
