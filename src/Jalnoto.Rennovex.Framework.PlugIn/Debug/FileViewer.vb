Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

Namespace Debug


    Public Class FileViewer
        Implements ITransformer, IDisposable

        Public ReadOnly Property ConfigurationUI() As Core.Interfaces.IConfigurationUI Implements Core.Interfaces.IExtensionComponent.ConfigurationUI
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Description() As String Implements Core.Interfaces.IExtensionComponent.Description
            Get
                Return My.Resources.FileViewer_Description
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements Core.Interfaces.IExtensionComponent.Name
            Get
                Return My.Resources.FileViewer_Name
            End Get
        End Property

        Public Function Transform(ByVal profile As Jalnoto.Rennovex.Framework.Core.ProfileConfiguration, ByVal data As Jalnoto.Rennovex.Framework.Common.Archive, ByVal lastTransform As String) As String Implements Core.Interfaces.ITransformer.Transform
            ' Inside the Debug namespace this name resolves to the form in the PlugIn namespace,
            ' not to this class.
            Dim viewer As New PlugIn.FileViewer
            ' The string handed between the stages is the path of the file being transformed.
            viewer.ShowFile(lastTransform)
            ' ShowDialog is modal, so the transform step waits until the viewer window is closed.
            viewer.ShowDialog()
            ' A form shown with ShowDialog is not disposed when it closes.
            viewer.Dispose()
            ' The incoming result goes on unchanged, and profile and data are not touched.
            Return lastTransform
        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean ' So faengt es ueberfluessige Aufrufe ab.

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Ändern Sie diesen Code nicht. Fügen Sie Bereinigungscode in der obigen Dispose(ByVal disposing As Boolean)-Überladung ein.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
