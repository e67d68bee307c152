Namespace Interfaces
    ''' <summary>
    ''' Plug-in that extends a profile and may supply a configuration UI (Nothing when it has none).
    ''' </summary>
    Public Interface IExtensionComponent

        Inherits Interfaces.IPlugIn

        ReadOnly Property ConfigurationUI As Interfaces.IConfigurationUI

    End Interface

End Namespace
