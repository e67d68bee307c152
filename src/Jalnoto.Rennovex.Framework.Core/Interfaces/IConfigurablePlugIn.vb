' Adds no members of its own; configurable plug-ins are marked by inheriting IExtensionComponent
' through this interface.
Namespace Interfaces
    Public Interface IConfigurablePlugIn

        Inherits Interfaces.IExtensionComponent

    End Interface

End Namespace
