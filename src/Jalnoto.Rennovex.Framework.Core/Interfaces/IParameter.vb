' Read-only description of one named parameter, with its default value held as a string.
Namespace Interfaces

    Public Interface IParameter

        ReadOnly Property Name As String
        ReadOnly Property Description As String
        ReadOnly Property DefaultValue As String

    End Interface

End Namespace
