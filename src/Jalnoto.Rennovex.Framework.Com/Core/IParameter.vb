Imports System.Runtime.InteropServices
Namespace Core

    ''' <summary>
    '''   API Interface for CommandParameters.
    ''' </summary>
    <Guid("203B832A-3398-44FC-8708-9E4537E68D78")> _
    Public Interface IParameter
        Inherits IDisposable

        ''' <summary>
        '''   Name of the Parameter.
        ''' </summary>
        ReadOnly Property Name() As String

        ''' <summary>
        '''   Describes the Parameter.
        ''' </summary>
        ReadOnly Property Description() As String

        ''' <summary>
        '''   Default Value
        ''' </summary>
        ReadOnly Property DefaultValue() As String
    End Interface
End Namespace
