' UI contract with three operations, read, save and delete, each working on one profile
' configuration.
Namespace Interfaces

    Public Interface IConfigurationUI

        Inherits Interfaces.IUI

        Sub ReadConfiguration(ByVal profile As Framework.Core.ProfileConfiguration)
        Sub SaveConfiguration(ByVal profile As Framework.Core.ProfileConfiguration)
        Sub DeleteConfiguration(ByVal profile As Framework.Core.ProfileConfiguration)

    End Interface

End Namespace
