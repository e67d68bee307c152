' Disposable plug-in that edits a profile's structure over an owner window and returns a Boolean
' result.
Namespace Interfaces

    Public Interface IDataDesigner
        Inherits Interfaces.IPlugIn, IDisposable

        Function EditStructure(ByVal owner As System.Windows.Forms.IWin32Window, ByVal profile As Jalnoto.Rennovex.Framework.Core.ProfileConfiguration) As Boolean

    End Interface

End Namespace
