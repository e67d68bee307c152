Namespace Interfaces

    ''' <summary>
    ''' Message box handed out by IUIFactory.MessageDialog.
    ''' </summary>
    Public Interface IMessageDialog
        Inherits Interfaces.IUI, IDisposable

    End Interface

End Namespace
