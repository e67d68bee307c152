Imports System.IO

Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core
Imports Jalnoto.Rennovex.Framework.Core.Interfaces


''' <summary>
''' Basic FileSender-Component.
''' </summary>
''' <remarks></remarks>
Public Class FileCommunicator
    Implements ICommunicator, IParameterDeclaration, IDisposable

    Private m_ConfigurationUI As FileConfigurationUI
    Private m_FileParameter As IParameter
    Private m_PathParameter As IParameter

    Private m_Parameters As IList(Of IParameter)

    Public Sub New()
        ' There is one configuration UI per communicator, and it is returned on every
        ' ConfigurationUI call.
        Me.m_ConfigurationUI = New FileConfigurationUI()

        ' The names come from the model's constants, so the declared parameters use the same
        ' profile keys that the configuration model reads and writes. Me is passed as the
        ' owning component.
        Me.m_FileParameter = New Parameters.ProfileParameter(Me, FileConfigurationModel.c_FileName, GetType(String))
        Me.m_PathParameter = New Parameters.ProfileParameter(Me, FileConfigurationModel.c_Path, GetType(String))

        Me.m_Parameters = New List(Of IParameter)()

        ' The declaration order is file name, then path.
        Me.m_Parameters.Add(Me.m_FileParameter)
        Me.m_Parameters.Add(Me.m_PathParameter)
    End Sub

    Public ReadOnly Property FileParameter() As IParameter
        Get
            Return Me.m_FileParameter
        End Get
    End Property


    Public ReadOnly Property PathParameter() As IParameter
        Get
            Return Me.m_PathParameter
        End Get
    End Property

    ''' <summary>
    ''' This returns the live list, so changes made by callers alter what this component
    ''' declares.
    ''' </summary>
    Public ReadOnly Property Parameters() As System.Collections.Generic.IList(Of IParameter) Implements IParameterDeclaration.Parameters
        Get
            Return Me.m_Parameters
        End Get
    End Property

    ''' <summary>
    ''' Returns the path of the file to import: Path\FileName of the profile with its parameters
    ''' expanded, or Nothing if that file does not exist.
    ''' </summary>
    Public Overridable Function Receive(ByVal profile As ProfileConfiguration) As String Implements Core.Interfaces.ICommunicator.Receive
        Dim fileName As String = Me.GetFilePath(profile, Nothing)
        If String.IsNullOrEmpty(fileName) OrElse Not File.Exists(fileName) Then
            Return Nothing
        End If
        Return fileName
    End Function

    Public Overridable Function Send(ByVal profile As Jalnoto.Rennovex.Framework.Core.ProfileConfiguration, ByVal originalData As Archive, ByVal transformedData As String) As Boolean Implements Core.Interfaces.ICommunicator.Send
        ' transformedData is the path of the exported file. It is copied to Path\FileName of the
        ' profile; without a FileName the exported file keeps its own name.
        If String.IsNullOrEmpty(transformedData) OrElse Not File.Exists(transformedData) Then
            Return False
        End If
        Dim target As String = Me.GetFilePath(profile, transformedData)
        If String.IsNullOrEmpty(target) Then
            Return False
        End If
        target = Path.GetFullPath(target)
        Directory.CreateDirectory(Path.GetDirectoryName(target))
        If Not String.Equals(target, Path.GetFullPath(transformedData), StringComparison.OrdinalIgnoreCase) Then
            File.Copy(transformedData, target, True)
        End If
        Return File.Exists(target)
    End Function

    ''' <summary>
    ''' Path\FileName as configured in the profile, with its parameters expanded. sourceFile gives
    ''' the file name when the profile has none.
    ''' </summary>
    Protected Overridable Function GetFilePath(ByVal profile As ProfileConfiguration, ByVal sourceFile As String) As String
        Dim model As New FileConfigurationModel(profile, GetType(ICommunicator))
        Dim fileName As String = model.FileName
        If String.IsNullOrEmpty(fileName) AndAlso Not String.IsNullOrEmpty(sourceFile) Then
            fileName = Path.GetFileName(sourceFile)
        End If
        If String.IsNullOrEmpty(fileName) Then
            Return Nothing
        End If
        Return Me.ReplaceParameters(Path.Combine(If(model.Path, String.Empty), fileName))
    End Function

    Public Overridable ReadOnly Property ConfigurationUI() As IConfigurationUI Implements IExtensionComponent.ConfigurationUI
        Get
            Return Me.m_ConfigurationUI
        End Get
    End Property

    Public Overridable ReadOnly Property Description() As String Implements IExtensionComponent.Description
        Get
            Return My.Resources.FileCommunicator_Description
        End Get
    End Property


    Public Overridable ReadOnly Property Name() As String Implements IExtensionComponent.Name
        Get
            Return My.Resources.FileCommunicator_Name
        End Get
    End Property

#Region "IDisposable Support"
    Private disposedValue As Boolean ' So faengt es ueberfluessige Aufrufe ab.

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Me.m_ConfigurationUI IsNot Nothing Then
                    Me.m_ConfigurationUI.Dispose()
                End If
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

    ''' <summary>
    ''' This delegates to the model's shared method, so paths are expanded the same way as in
    ''' the file chooser. Override it to change the expansion.
    ''' </summary>
    Protected Overridable Function ReplaceParameters(ByVal path As String) As String
        Return FileConfigurationModel.ReplaceParameters(path)
    End Function


End Class
