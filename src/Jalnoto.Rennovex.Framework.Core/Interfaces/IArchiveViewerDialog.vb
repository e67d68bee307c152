' Declares a disposable UI component shown over an owner window, given the framework instance and
' a single archive.
Namespace Interfaces

    Public Interface IArchiveViewerDialog
        Inherits Interfaces.IUI, IDisposable


        Sub ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window, ByVal framework As RennovexFramework, ByVal arch As Jalnoto.Rennovex.Framework.Common.Archive)

    End Interface

End Namespace
