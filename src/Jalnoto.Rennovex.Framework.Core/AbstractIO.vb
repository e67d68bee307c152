Imports System.ComponentModel
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

''' <summary>
''' Base of the export and import plug-ins: plug-in name and description, no configuration UI,
''' progress reporting and disposal.
''' </summary>
Public MustInherit Class AbstractIO
  Implements IConfigurablePlugIn, IProgressSource, IDisposable

  Public Event ProgressChanged As ProgressChangedEventHandler Implements IProgressSource.ProgressChanged

  Protected Sub New()
  End Sub

  Public MustOverride ReadOnly Property Name As String Implements IPlugIn.Name

  Public MustOverride ReadOnly Property Description As String Implements IPlugIn.Description

  ''' <summary>
  ''' The built-in plug-ins have no configuration UI.
  ''' </summary>
  Public Overridable ReadOnly Property ConfigurationUI As IConfigurationUI Implements IExtensionComponent.ConfigurationUI
    Get
      Return Nothing
    End Get
  End Property

  ''' <summary>
  ''' Raises ProgressChanged with the specified percentage and state.
  ''' </summary>
  Protected Sub OnProgressChanged(ByVal progressPercentage As Integer, ByVal userState As Object)
    OnProgressChanged(New ProgressChangedEventArgs(progressPercentage, userState))
  End Sub

  Protected Overridable Sub OnProgressChanged(ByVal e As ProgressChangedEventArgs)
    RaiseEvent ProgressChanged(Me, e)
  End Sub

  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

End Class
