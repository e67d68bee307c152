''' <summary>
''' Exposes public register, unregister and replace operations over the inherited SetImplementation.
''' UnregisterUI ignores its implementation argument and passes Nothing, and ReplaceUI simply
''' re-registers unless a subclass overrides it.
''' </summary>
Public MustInherit Class MutableUIFactory
	Inherits AbstractUIFactory

	Protected Sub New()
		MyBase.New()
	End Sub

	Public Sub RegisterUI(ByVal interfaceType As Type, ByVal implementationType As Type)
		SetImplementation(interfaceType, implementationType)
	End Sub

	Public Sub UnregisterUI(ByVal interfaceType As Type, ByVal implementationType As Type)
		SetImplementation(interfaceType, Nothing)
	End Sub

	Public Overridable Sub ReplaceUI(ByVal interfaceType As Type, ByVal implementationType As Type)
		RegisterUI(interfaceType, implementationType)
	End Sub

End Class
