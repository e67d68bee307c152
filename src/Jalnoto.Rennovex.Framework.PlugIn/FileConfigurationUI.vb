Imports Jalnoto.Rennovex.Framework.Core
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

''' <summary>
''' Configuration UI of the FileCommunicator: edits FileName and Path of a profile through a
''' FileConfigurationModel. The boxes are filled by ReadConfiguration and written by SaveConfiguration
''' (no data binding: Mono keeps cleared bindings alive, so one page shared by all profiles would write
''' into every profile read before).
''' </summary>
''' <remarks></remarks>
Public Class FileConfigurationUI
    Implements IConfigurationUI

    Private WithEvents m_Model As FileConfigurationModel

    ''' <summary>
    ''' The model of the profile last read, or Nothing before ReadConfiguration.
    ''' </summary>
    Public ReadOnly Property Model() As FileConfigurationModel
        Get
            Return Me.m_Model
        End Get
    End Property

    ''' <summary>
    ''' Shows FileName and Path of the profile; a missing value empties its box.
    ''' </summary>
    Public Overridable Sub ReadConfiguration(ByVal profile As ProfileConfiguration) Implements IConfigurationUI.ReadConfiguration
        Me.m_Model = New FileConfigurationModel(profile, GetType(ICommunicator))
        Me.txFileName.Text = Me.m_Model.FileName
        Me.txPath.Text = Me.m_Model.Path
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

    ''' <summary>
    ''' Shows the values chosen through the model (ChoosePath).
    ''' </summary>
    Private Sub m_Model_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles m_Model.PropertyChanged
        If e.PropertyName = FileConfigurationModel.c_FileName Then Me.txFileName.Text = Me.m_Model.FileName Else Me.txPath.Text = Me.m_Model.Path
    End Sub

End Class
