' Base plug-in contract: a disposable component that exposes a name and a description.
Namespace Interfaces

    Public Interface IPlugIn
        Inherits IDisposable

        ReadOnly Property Name As String
        ReadOnly Property Description As String

    End Interface

End Namespace
