' FileConfigurationModel keeps a file name and a folder path as entries of a ProfileConfiguration
' and raises PropertyChanged whenever either is set. ChoosePath lets the user pick a file in an
' open dialog and splits the choice into those two values. FileCommunicator builds its file paths
' from FileName and Path and expands them with ReplaceParameters.
Imports System.IO
Imports System.ComponentModel

Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core


''' <summary>
''' Base Model for InputOutput. Filename and path are read from the main file.
''' </summary>
''' <remarks></remarks>
Public Class FileConfigurationModel
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' These names are the profile keys, the property names sent with PropertyChanged, and the
    ''' parameter names FileCommunicator declares.
    ''' </summary>
    Public Const c_FileName As String = "FileName"
    Public Const c_Path As String = "Path"

    Dim m_Profile As ProfileConfiguration

    Dim m_TargetType As Type

    ''' <summary>
    ''' The profile holds all state, and targetType is only handed back by TargetType.
    ''' </summary>
    Public Sub New(ByVal profile As ProfileConfiguration, ByVal targetType As Type)
        Me.m_Profile = profile

        Me.m_TargetType = targetType
    End Sub

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged


    Protected Overridable Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(Me, e)
    End Sub

    Public Overridable ReadOnly Property TargetType() As System.Type
        Get
            Return Me.m_TargetType
        End Get
    End Property

    Public Overridable Property FileName() As String
        Get
            ' Each read goes to the profile, so nothing is cached here.
            Return Me.m_Profile.Get(c_FileName)
        End Get
        Set(ByVal value As String)
            Me.m_Profile.Add(c_FileName, value)
            Me.OnPropertyChanged(New PropertyChangedEventArgs(c_FileName))
        End Set
    End Property

    Public Overridable Property Path() As String
        Get
            Return Me.m_Profile.Get(c_Path)
        End Get
        Set(ByVal value As String)
            Me.m_Profile.Add(c_Path, value)
            Me.OnPropertyChanged(New PropertyChangedEventArgs(c_Path))
        End Set
    End Property


    Public Overridable Sub ChoosePath()
        Dim ofdlg As New OpenFileDialog()
        ofdlg.Filter = My.Resources.RennovexId_ProfileImport_Chooser_Filter

        ofdlg.Title = My.Resources.RennovexId_ProfileImport_Chooser_Title


        Dim result As DialogResult = ofdlg.ShowDialog()

        ' On Cancel both values stay unchanged.
        If result = DialogResult.OK Then

            Me.FileName = System.IO.Path.GetFileName(ofdlg.FileName)

            ' FileName keeps the chosen name as it is, while the directory is taken from the path
            ' after parameter expansion.
            Me.Path = System.IO.Path.GetDirectoryName(ReplaceParameters(ofdlg.FileName))
        End If
    End Sub

    Public Shared Function ReplaceParameters(ByVal path As String) As String
        Return path.ReplaceParameters()
    End Function



End Class
