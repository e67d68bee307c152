' Presents a framework plug-in parameter through the COM-side IParameter interface. It reads the
' name, description and default value straight from the wrapped framework parameter on each
' access.
Namespace Core
    Friend Class ParameterAdapter
        Implements IParameter

        ''' <summary>
        ''' Set once by the constructor and read by every property; after Dispose it is Nothing, so
        ''' a property read then throws a NullReferenceException.
        ''' </summary>
        Private m_Parameter As Jalnoto.Rennovex.Framework.Core.Interfaces.IParameter

        Public Sub New(ByVal param As Jalnoto.Rennovex.Framework.Core.Interfaces.IParameter)
            Me.m_Parameter = param
        End Sub

        Public ReadOnly Property DefaultValue() As String Implements IParameter.DefaultValue
            Get
                Return Me.m_Parameter.DefaultValue
            End Get
        End Property

        Public ReadOnly Property Description() As String Implements IParameter.Description
            Get
                Return Me.m_Parameter.Description
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements IParameter.Name
            Get
                Return Me.m_Parameter.Name
            End Get
        End Property

        ''' <summary>
        ''' Overridable, so a derived adapter can release its own state and then call this one.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            ' The framework parameter belongs to its plug-in; the adapter only lets it go.
            If Not Me.disposedValue AndAlso disposing Then
                Me.m_Parameter = Nothing
            End If
            ' Marked after the first call, so a repeated Dispose leaves the adapter unchanged.
            Me.disposedValue = True
        End Sub

        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Private disposedValue As Boolean

    End Class
End Namespace
