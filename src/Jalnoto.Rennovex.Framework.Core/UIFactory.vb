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

    Public Shared Property Singleton() As IUIFactory
        Get
            SyncLock c_SyncRoot
                RennovexCounters.UIAccess.Increment()
                If m_Singleton Is Nothing Then
                    m_Singleton = DirectCast(Activator.CreateInstance(LoadDefaultFactoryType()), IUIFactory)
                    RennovexCounters.UICount.Increment()
                End If
                Return m_Singleton
            End SyncLock
        End Get
        Set(ByVal value As IUIFactory)
            ' Nothing restores the default factory on the next access.
            SyncLock c_SyncRoot
                m_Singleton = value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Type name of the default UI factory. The UI assembly references this one, so the type is
    ''' found by name at run time.
    ''' </summary>
    Private Const c_DefaultFactoryTypeName As String = "Jalnoto.Rennovex.Framework.Core.UI.DefaultUI.Factory"
    Private Const c_DefaultFactoryAssemblyName As String = "JalnotoRennovexFrameworkCoreUI"

    Private Shared Function LoadDefaultFactoryType() As Type
        ' A loaded UI assembly is used first, then the one beside this assembly.
        For Each ass As Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
            Dim t As Type = ass.GetType(c_DefaultFactoryTypeName, False)
            If t IsNot Nothing Then Return t
        Next
        Dim found As Type = Type.GetType(c_DefaultFactoryTypeName & ", " & c_DefaultFactoryAssemblyName, False)
        If found Is Nothing Then
            Dim file As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(UIFactory).Assembly.Location), c_DefaultFactoryAssemblyName & ".dll")
            If IO.File.Exists(file) Then found = Reflection.Assembly.LoadFrom(file).GetType(c_DefaultFactoryTypeName, False)
        End If
        If found Is Nothing Then
            Throw New TypeLoadException(String.Format(Globalization.CultureInfo.InvariantCulture, "The default UI factory '{0}, {1}' cannot be loaded.", c_DefaultFactoryTypeName, c_DefaultFactoryAssemblyName))
        End If
        Return found
    End Function
End Class
