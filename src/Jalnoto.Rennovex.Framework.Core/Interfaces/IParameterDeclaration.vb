' Plug-in that declares its parameters as a list of IParameter entries.
Namespace Interfaces

    Public Interface IParameterDeclaration
        Inherits Interfaces.IPlugIn

        ReadOnly Property Parameters As System.Collections.Generic.IList(Of IParameter)

    End Interface

End Namespace
