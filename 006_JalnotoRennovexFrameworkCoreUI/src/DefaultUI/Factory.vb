Imports Jalnoto.Rennovex.Framework.Core
Namespace DefaultUI
Public Class Factory
    Inherits MutableUIFactory

    ''' <summary>
    ''' Shared by all Factory instances; Dictionary keys are unique, so each interface type maps to
    ''' at most one implementation type.
    ''' </summary>
    Private Shared m_Registry As New Dictionary(Of Type, Type)

    Private Shared m_SyncRoot As Object = New Object

    Public Shared Sub RegisterUI(ByVal interfaceType As Type, ByVal implementationType As Type)
    End Sub

    Public Shared Sub UnregisterUI(ByVal interfaceType As Type, ByVal implementationType As Type)
    End Sub

    ''' <summary>
    ''' Shadows hides the inherited member; calls through a MutableUIFactory reference do not reach
    ''' this one.
    ''' </summary>
    Public Shared Shadows Sub ReplaceUI(ByVal interfaceType As Type, ByVal implementationType As Type)
    End Sub

    Private Shared Sub CheckRegistry(ByVal instance As Factory)
    End Sub

    Protected Overridable Sub ResetRegistry()

    End Sub

    Protected Overrides Function GetImplementation(ByVal interfaceType As System.Type) As System.Type
        Return Nothing
    End Function

    Protected Overrides Sub SetImplementation(ByVal interfaceType As System.Type, ByVal implementationType As System.Type)
    End Sub

End Class
End Namespace
