' Disposable UI contract that displays an arbitrary object instance over an owner window, given
' the framework.
Namespace Interfaces

    Public Interface IObjectViewerDialog
        Inherits Interfaces.IUI, IDisposable


        Sub ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window, ByVal framework As RennovexFramework, ByVal instance As Object)

    End Interface

End Namespace
