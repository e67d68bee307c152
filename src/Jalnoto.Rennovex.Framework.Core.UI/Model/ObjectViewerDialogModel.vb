Namespace Model

    ''' <summary>
    ''' The UI model of the object viewer: the object that is shown.
    ''' </summary>
    Public Class ObjectViewerDialogModel
        Inherits BaseModel

        Private m_Instance As Object

        Public Sub New(ByVal framework As RennovexFramework)
            MyBase.New(framework)
        End Sub

        Public Property Instance() As Object
            Get
                Return m_Instance
            End Get
            Set(ByVal value As Object)
                m_Instance = value
                OnPropertyChanged("Instance")
            End Set
        End Property

    End Class

End Namespace
