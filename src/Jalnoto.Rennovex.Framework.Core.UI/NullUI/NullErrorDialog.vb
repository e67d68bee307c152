Imports System.Windows.Forms
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

Namespace NullUI

	''' <summary>
	''' IErrorDialog that discards every error, so errors can be reported where no visible dialog is
	''' wanted.
	''' </summary>
	Public Class NullErrorDialog
		Implements IErrorDialog
		Implements IDisposable

		'To detect redundant calls
		Private disposedValue As Boolean = False

		''' <summary>
		''' Every overload returns without showing anything.
		''' </summary>
		Public Sub ShowError(ByVal owner As System.Windows.Forms.IWin32Window, _
			ByVal title As String, ByVal message As String, ByVal ex As System.Exception) _
			Implements Jalnoto.Rennovex.Framework.Core.Interfaces.IErrorDialog.ShowError
			'Do nothing
		End Sub

		Public Sub ShowError(ByVal title As String, ByVal message As String, ByVal ex As System.Exception) Implements Jalnoto.Rennovex.Framework.Core.Interfaces.IErrorDialog.ShowError
			'Do nothing
		End Sub

		Public Sub ShowError(ByVal message As String, ByVal ex As System.Exception) Implements Jalnoto.Rennovex.Framework.Core.Interfaces.IErrorDialog.ShowError
			'Do nothing
		End Sub

		Public Sub ShowError(ByVal ex As System.Exception) Implements Jalnoto.Rennovex.Framework.Core.Interfaces.IErrorDialog.ShowError
			'Do nothing
		End Sub

		''' <summary>
		''' There are no resources, so this only records disposal, and repeated calls are harmless.
		''' </summary>
		Protected Overridable Sub Dispose(ByVal disposing As Boolean)
			If Not Me.disposedValue Then
				If disposing Then
					' No managed resources to dispose
				End If

				' No unmanaged resources to free
			End If
			Me.disposedValue = True
		End Sub

		' This code added by Visual Basic to correctly implement the disposable pattern.
		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code. Put cleanup code in Dispose(disposing As Boolean) above.
			Me.Dispose(True)
			' The class declares no finalizer, so this call only follows the standard pattern.
			GC.SuppressFinalize(Me)
		End Sub

	End Class

End Namespace
