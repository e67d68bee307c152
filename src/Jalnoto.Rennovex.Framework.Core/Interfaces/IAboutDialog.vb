' Declares a disposable UI component that is shown against a given owner window.
Namespace Interfaces

    Public Interface IAboutDialog
        Inherits Interfaces.IUI, IDisposable

        Sub ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window)

    End Interface

End Namespace
