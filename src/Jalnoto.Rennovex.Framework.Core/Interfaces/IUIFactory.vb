' Gives direct access to the error and message dialogs and returns any other UI through GetUI by
' interface type.
Namespace Interfaces

    Public Interface IUIFactory

        ReadOnly Property ErrorDialog As IErrorDialog
        ReadOnly Property MessageDialog As IMessageDialog

        Function GetUI(ByVal interfaceType As System.Type) As Interfaces.IUI

    End Interface


End Namespace
