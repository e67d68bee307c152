Imports Jalnoto.Rennovex.Framework.Core.Interfaces

''' <summary>
''' Base of the UI factories: GetUI creates the implementation that GetImplementation names for an
''' interface; an interface without implementation throws UIRegistrationException.
''' </summary>
Public MustInherit Class AbstractUIFactory
	Implements IUIFactory

	Protected Sub New()
	End Sub

	''' <summary>
	''' Returns the implementation type registered for interfaceType.
	''' </summary>
	Protected MustOverride Function GetImplementation(ByVal interfaceType As Type) As Type

	''' <summary>
	''' Registers implementationType for interfaceType; Nothing removes the registration.
	''' </summary>
	Protected MustOverride Sub SetImplementation(ByVal interfaceType As Type, ByVal implementationType As Type)

	''' <summary>
	''' Creates a new instance of the UI registered for interfaceType.
	''' </summary>
	Public Overridable Function GetUI(ByVal interfaceType As Type) As IUI Implements IUIFactory.GetUI
		Dim impl As Type
		Try
			impl = GetImplementation(interfaceType)
		Catch ex As KeyNotFoundException
			Throw New UIRegistrationException(String.Format("No UI registered for {0}.", interfaceType), ex)
		End Try
		If impl Is Nothing Then
			Throw New UIRegistrationException(String.Format("No UI registered for {0}.", interfaceType))
		End If
		Return CType(Activator.CreateInstance(impl), IUI)
	End Function

	Public Overridable ReadOnly Property ErrorDialog() As IErrorDialog Implements IUIFactory.ErrorDialog
		Get
			Return CType(GetUI(GetType(IErrorDialog)), IErrorDialog)
		End Get
	End Property

	Public Overridable ReadOnly Property MessageDialog() As IMessageDialog Implements IUIFactory.MessageDialog
		Get
			Return CType(GetUI(GetType(IMessageDialog)), IMessageDialog)
		End Get
	End Property

End Class
