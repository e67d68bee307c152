' Disposable UI contract shown over an owner window and handed the framework instance.
#Region "Imports"

Imports Jalnoto.Rennovex.Framework.Common

#End Region
Namespace Interfaces

    Public Interface IProfileConfigurationDialog
        Inherits Interfaces.IUI, IDisposable

        Sub ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window, ByVal framework As RennovexFramework)

    End Interface

End Namespace
