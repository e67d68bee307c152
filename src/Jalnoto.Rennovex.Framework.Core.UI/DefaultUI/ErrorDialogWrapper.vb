' Adapts the shared ErrorUI.ErrorDialog to the IErrorDialog interface, so callers can depend on
' the interface instead of the dialog class. Each of the four ShowError overloads forwards its
' arguments unchanged to the ErrorDialog overload with the same parameters, from owner, title,
' message and exception down to the exception alone. The wrapper holds no resources of its own, so
' disposing it only sets a flag.
Imports System.Windows.Forms
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

Namespace DefaultUI
Public Class ErrorDialogWrapper
    Implements IErrorDialog

    Sub ShowError(ByVal owner As System.Windows.Forms.IWin32Window, ByVal title As String, ByVal message As String, ByVal ex As System.Exception) Implements Jalnoto.Rennovex.Framework.Core.Interfaces.IErrorDialog.ShowError
        ErrorUI.ErrorDialog.ShowError(owner, title, message, ex)
    End Sub

    Sub ShowError(ByVal title As String, ByVal message As String, ByVal ex As System.Exception) Implements Jalnoto.Rennovex.Framework.Core.Interfaces.IErrorDialog.ShowError
        ErrorUI.ErrorDialog.ShowError(title, message, ex)
    End Sub

    Sub ShowError(ByVal message As String, ByVal ex As System.Exception) Implements Jalnoto.Rennovex.Framework.Core.Interfaces.IErrorDialog.ShowError
        ErrorUI.ErrorDialog.ShowError(message, ex)
    End Sub

    Sub ShowError(ByVal ex As System.Exception) Implements Jalnoto.Rennovex.Framework.Core.Interfaces.IErrorDialog.ShowError
        ErrorUI.ErrorDialog.ShowError(ex)
    End Sub

#Region "IDisposable Support"
    ''' <summary>
    ''' Set on the first Dispose call and never cleared, so later calls pass straight through.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(ByVal disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
        ' Asks the runtime not to run a finalizer for this instance once it has been disposed.
        GC.SuppressFinalize(Me)
    End Sub

#End Region
#End Region
End Class
End Namespace
