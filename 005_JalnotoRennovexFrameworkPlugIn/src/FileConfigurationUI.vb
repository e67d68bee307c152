Imports Jalnoto.Rennovex.Framework.Core
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

''' <summary>
''' Configuration UI of the FileCommunicator: edits FileName and Path of a profile through a
''' FileConfigurationModel. The boxes are bound to the model, so every change is written to the
''' profile at once.
''' </summary>
''' <remarks></remarks>
Public Class FileConfigurationUI
    Implements IConfigurationUI

    Private m_Model As FileConfigurationModel

    ''' <summary>
    ''' The model of the profile last read, or Nothing before ReadConfiguration.
    ''' </summary>
    Public ReadOnly Property Model() As FileConfigurationModel
        Get
            Return Me.m_Model
        End Get
    End Property

    ''' <summary>
    ''' Binds the boxes to FileName and Path of the profile.
    ''' </summary>
    Public Overridable Sub ReadConfiguration(ByVal profile As ProfileConfiguration) Implements IConfigurationUI.ReadConfiguration
        Me.m_Model = New FileConfigurationModel(profile, GetType(ICommunicator))
        Me.txFileName.DataBindings.Clear()
        Me.txPath.DataBindings.Clear()
        Me.txFileName.DataBindings.Add("Text", Me.m_Model, FileConfigurationModel.c_FileName, True, DataSourceUpdateMode.OnPropertyChanged, String.Empty)
        Me.txPath.DataBindings.Add("Text", Me.m_Model, FileConfigurationModel.c_Path, True, DataSourceUpdateMode.OnPropertyChanged, String.Empty)
    End Sub

    ''' <summary>
    ''' Writes the values shown to the profile.
    ''' </summary>
    Public Overridable Sub SaveConfiguration(ByVal profile As ProfileConfiguration) Implements IConfigurationUI.SaveConfiguration
        Dim model As New FileConfigurationModel(profile, GetType(ICommunicator))
        model.FileName = Me.txFileName.Text
        model.Path = Me.txPath.Text
    End Sub

    ''' <summary>
    ''' Removes FileName and Path from the profile.
    ''' </summary>
    Public Overridable Sub DeleteConfiguration(ByVal profile As ProfileConfiguration) Implements IConfigurationUI.DeleteConfiguration
        Dim model As New FileConfigurationModel(profile, GetType(ICommunicator))
        model.FileName = Nothing
        model.Path = Nothing
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        If Me.m_Model IsNot Nothing Then
            Me.m_Model.ChoosePath()
        End If
    End Sub

End Class
