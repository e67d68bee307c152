Namespace Interfaces
    ''' <summary>
    ''' Plug-in that supplies its own configuration UI for profile settings.
    ''' </summary>
    Public Interface IConfigurablePlugIn

        Inherits Interfaces.IPlugIn

        ReadOnly Property ConfigurationUI As Interfaces.IConfigurationUI

    End Interface

End Namespace
