' Disposable UI contract for choosing one plug-in over an owner window.
Namespace Interfaces

    Public Interface IPlugInChooserDialog
        Inherits IUI, IDisposable

        Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window, ByVal plugInType As System.Type) As Interfaces.IPlugIn
        ''' <summary>
        ''' The generic overload picks from a caller-supplied list and returns the chosen element
        ''' typed as T. The other overload works from a plug-in type instead.
        ''' </summary>
        Function ShowDialog(Of T)(ByVal owner As System.Windows.Forms.IWin32Window, ByVal plugIns As System.Collections.Generic.IList(Of T)) As T

    End Interface
End Namespace
