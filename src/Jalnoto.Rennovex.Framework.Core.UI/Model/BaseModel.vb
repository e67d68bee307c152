Imports System.ComponentModel
Imports Jalnoto.Rennovex.Framework.Core

Namespace Model

	''' <summary>
	''' Base of the dialog models: holds the framework the dialog works on and raises
	''' PropertyChanged for the form bound to it.
	''' </summary>
	Public Class BaseModel
		Implements INotifyPropertyChanged

		Private m_Framework As RennovexFramework

		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		Public Sub New()
			Me.New(Nothing)
		End Sub

		Public Sub New(ByVal framework As RennovexFramework)
			m_Framework = framework
		End Sub

		''' <summary>
		''' The framework the model works on; Nothing when the model stands alone.
		''' </summary>
		Public ReadOnly Property Framework() As RennovexFramework
			Get
				Return m_Framework
			End Get
		End Property

		Protected Overridable Sub OnPropertyChanged(ByVal name As String)
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
		End Sub

	End Class

End Namespace
