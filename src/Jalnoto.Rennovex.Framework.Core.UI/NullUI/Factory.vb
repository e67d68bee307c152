' Keeps one shared interface-to-implementation map for the null UI. The shared register methods
' each build a temporary instance, load the defaults if the map is empty, and then go through the
' inherited instance method to reach SetImplementation.
Imports System.Collections.Generic

Namespace NullUI

	Public Class Factory
		Inherits MutableUIFactory

		Private Shared m_Registry As New Dictionary(Of Type, Type)

		Public Sub New()
			MyBase.New()
			' A factory created through UIFactory starts with the default registrations
			CheckRegistry(Me)
		End Sub

		Public Shared Sub RegisterUI(ByVal interfaceType As Type, ByVal implementationType As Type)
			Dim instance As New Factory
			CheckRegistry(instance)
			' The cast reaches the inherited instance method; without it, the call would resolve
			' to this shared method of the same signature and call itself.
			DirectCast(instance, MutableUIFactory).RegisterUI(interfaceType, implementationType)
		End Sub

		Public Shared Sub UnregisterUI(ByVal interfaceType As Type, ByVal implementationType As Type)
			Dim instance As New Factory
			CheckRegistry(instance)
			DirectCast(instance, MutableUIFactory).UnregisterUI(interfaceType, implementationType)
		End Sub

		Public Shared Sub ReplaceUI(ByVal interfaceType As Type, ByVal implementationType As Type)
			Dim instance As New Factory
			CheckRegistry(instance)
			DirectCast(instance, MutableUIFactory).ReplaceUI(interfaceType, implementationType)
		End Sub


		Private Shared Sub CheckRegistry(ByVal instance As Factory)
			' An empty map triggers a reload of the defaults, so unregistering every entry brings
			' the IErrorDialog mapping back at the next construction.
			If m_Registry.Count = 0 Then
				instance.ResetRegistry()
			End If
		End Sub

		Protected Overridable Sub ResetRegistry()
			MyBase.RegisterUI(GetType(Jalnoto.Rennovex.Framework.Core.Interfaces.IErrorDialog), _
				GetType(NullErrorDialog))
		End Sub

		Protected Overrides Function GetImplementation(ByVal interfaceType As System.Type) As System.Type
			' The Dictionary indexer throws KeyNotFoundException for an interface with no
			' registration.
			Return m_Registry(interfaceType)
		End Function

		Protected Overrides Sub SetImplementation(ByVal interfaceType As System.Type, ByVal implementationType As System.Type)
			SyncLock DirectCast(m_Registry, ICollection).SyncRoot
				' Nothing means removal, and removing an absent key does nothing; otherwise the
				' indexer adds the key or overwrites its existing mapping.
				If implementationType Is Nothing Then
					m_Registry.Remove(interfaceType)
				Else
					m_Registry(interfaceType) = implementationType
				End If
			End SyncLock
		End Sub

	End Class

End Namespace
