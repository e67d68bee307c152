Imports Jalnoto.Rennovex.Framework.Core.Interfaces

''' <summary>
''' Implementation of the plug-in factory used in the current framework context.
''' </summary>
''' <remarks>Default functionality is implemented by the DefaultPlugInFactory class.</remarks>
Public NotInheritable Class PlugInFactory

#Region " Fields "

  Private Shared m_Singleton As IPlugInFactory
  ''' <summary>
  ''' Lock object for the Singleton accessors. It is private, so no outside code can take the same
  ''' lock. It is created in the shared constructor, before any Singleton access.
  ''' </summary>
  Private Shared ReadOnly c_SyncRoot As Object

#End Region

#Region " Construction "

  ''' <summary>
  ''' A private constructor prevents instances; the class only exposes shared members.
  ''' </summary>
  Private Sub New()
  End Sub

  Shared Sub New()
    c_SyncRoot = New Object()
  End Sub

#End Region

#Region " Public Properties "

  ''' <summary>
  ''' Gets or sets the value of the application's factory.
  ''' </summary>
  ''' <value>This property is thread safe.</value>
  ''' <returns>Returns a thread safe reference to the singleton instance.</returns>
  ''' <remarks>If the factory is set multiple times, each thread that is requesting
  ''' the factory may obtain a different value. Actually, the previous instance is
  ''' replaced by the latest passed to the setter method.
  ''' Do not use this method in normal environments.
  ''' You must use it in applications that must change the default plug-in factory.
  ''' </remarks>
  Public Shared Property Singleton As IPlugInFactory
    Get
      SyncLock c_SyncRoot
        RennovexCounters.PlugInAccess.Increment()
        If m_Singleton Is Nothing Then m_Singleton = New DefaultPlugInFactory()
        Return m_Singleton
      End SyncLock
    End Get
    Set(ByVal value As IPlugInFactory)
      ' Nothing restores the default factory on the next access.
      SyncLock c_SyncRoot
        m_Singleton = value
      End SyncLock
    End Set
  End Property

#End Region

End Class
