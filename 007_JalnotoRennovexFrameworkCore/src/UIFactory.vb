Imports Jalnoto.Rennovex.Framework.Core.Interfaces


Public NotInheritable Class UIFactory
    ''' <summary>
    ''' The private constructor and NotInheritable mean no instances exist. Only the Shared members
    ''' are used.
    ''' </summary>
    Private Sub New()
    End Sub

    Private Shared m_Singleton As IUIFactory
    Private Shared ReadOnly c_SyncRoot As New Object()

    Public Overloads Shared Property Singleton() As IUIFactory
        Get
        End Get
        Set(ByVal value As IUIFactory)
        End Set
    End Property

    Private Shared Function LoadDefaultFactoryType() As Type
    End Function
End Class
