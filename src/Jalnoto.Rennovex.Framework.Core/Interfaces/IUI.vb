Namespace Interfaces

    ''' <summary>
    ''' Marker of every UI component that a UI factory hands out.
    ''' </summary>
    Public Interface IUI

    End Interface

End Namespace
