Imports Jalnoto.Rennovex.Framework.Core
Namespace DefaultUI
''' <summary>
''' Default UI factory: all instances read and write one shared type registry.
''' </summary>
Public Class Factory
    Inherits MutableUIFactory

    ''' <summary>
    ''' Shared by all Factory instances; Dictionary keys are unique, so each interface type maps to
    ''' at most one implementation type.
    ''' </summary>
    Private Shared m_Registry As New Dictionary(Of Type, Type)

    ''' <summary>
    ''' Lock object that guards every read and write of the shared registry.
    ''' </summary>
    Private Shared m_SyncRoot As Object = New Object

    ''' <summary>
    ''' A new factory seeds the shared registry with the default UI when it is still empty.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Each construction checks the registry, so the first factory created against an empty
        ' registry fills in the defaults.
        CheckRegistry(Me)
    End Sub

    Public Shared Sub RegisterUI(ByVal interfaceType As Type, ByVal implementationType As Type)
        ' A throwaway instance is built so its constructor seeds the defaults first; the cast
        ' binds the call to the inherited instance method rather than this Shared one of the same
        ' name.
        Dim instance As New Factory
        DirectCast(instance, MutableUIFactory).RegisterUI(interfaceType, implementationType)
    End Sub

    Public Shared Sub UnregisterUI(ByVal interfaceType As Type, ByVal implementationType As Type)
        Dim instance As New Factory
        DirectCast(instance, MutableUIFactory).UnregisterUI(interfaceType, implementationType)
    End Sub

    ''' <summary>
    ''' Shadows hides the inherited member; calls through a MutableUIFactory reference do not reach
    ''' this one.
    ''' </summary>
    Public Shared Shadows Sub ReplaceUI(ByVal interfaceType As Type, ByVal implementationType As Type)
        Dim instance As New Factory
        DirectCast(instance, MutableUIFactory).ReplaceUI(interfaceType, implementationType)
    End Sub

    Private Shared Sub CheckRegistry(ByVal instance As Factory)
        Dim empty As Boolean
        ' Only the count is read under the lock; seeding runs after the lock is released.
        SyncLock m_SyncRoot
            empty = (m_Registry.Count = 0)
        End SyncLock
        If empty Then
            instance.ResetRegistry()
        End If
    End Sub

    ''' <summary>
    ''' Despite its name, this only adds the default interface-to-UI pairs and never clears the
    ''' registry; a derived factory can override it to seed other pairs.
    ''' </summary>
    Protected Overridable Sub ResetRegistry()
        MyBase.RegisterUI(GetType(Interfaces.IErrorDialog), GetType(ErrorDialogWrapper))
        MyBase.RegisterUI(GetType(Interfaces.IProfileConfigurationDialog), GetType(ProfileConfigurationDialog))
        MyBase.RegisterUI(GetType(Interfaces.IArchiveViewerDialog), GetType(ArchiveViewerDialog))
        MyBase.RegisterUI(GetType(Interfaces.IObjectViewerDialog), GetType(ObjectViewerDialog))
        MyBase.RegisterUI(GetType(Interfaces.IPlugInChooserDialog), GetType(PlugInChooserDialog))
        MyBase.RegisterUI(GetType(Interfaces.IFolderBrowserDialog), GetType(FolderBrowserWrapper))
        MyBase.RegisterUI(GetType(Interfaces.IOpenFileDialog), GetType(OpenFileDialogWrapper))
        MyBase.RegisterUI(GetType(Interfaces.ISaveFileDialog), GetType(SaveFileDialogWrapper))
        MyBase.RegisterUI(GetType(Interfaces.IViewerEntryList), GetType(ViewerEntryList))
        MyBase.RegisterUI(GetType(Interfaces.IAboutDialog), GetType(AboutDialog))
    End Sub

    Protected Overrides Function GetImplementation(ByVal interfaceType As System.Type) As System.Type
        Dim implementationType As Type = Nothing
        SyncLock m_SyncRoot
            ' A missing key throws UIRegistrationException here, and SyncLock releases the lock as
            ' the exception leaves the block.
            If Not m_Registry.TryGetValue(interfaceType, implementationType) Then
                Throw New UIRegistrationException(String.Format("No UI is registered for {0}.", interfaceType))
            End If
        End SyncLock
        Return implementationType
    End Function

    Protected Overrides Sub SetImplementation(ByVal interfaceType As System.Type, ByVal implementationType As System.Type)
        SyncLock m_SyncRoot
            ' Nothing removes the registration
            If implementationType Is Nothing Then
                ' Removing a key that is not registered does nothing and raises no error.
                m_Registry.Remove(interfaceType)
            Else
                ' Assigning through the indexer replaces any existing mapping, where Add would
                ' throw on a duplicate key.
                m_Registry(interfaceType) = implementationType
            End If
        End SyncLock
    End Sub

End Class
End Namespace
