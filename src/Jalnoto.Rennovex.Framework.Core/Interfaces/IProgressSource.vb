' Shared contract for any component that reports progress through the standard ProgressChanged
' event.
Namespace Interfaces

    Public Interface IProgressSource

        Event ProgressChanged As System.ComponentModel.ProgressChangedEventHandler

    End Interface

End Namespace
