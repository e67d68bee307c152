Imports Jalnoto.Rennovex.Framework.Core
Imports Jalnoto.Rennovex.Framework.Core.UI.Model
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

Namespace DefaultUI
''' <summary>
''' Main form base: adds a status strip with state and date labels, a date timer and a progress bar,
''' plus overridable hooks for saving and restoring settings.
''' </summary>
Public Class BaseForm

    ''' <summary>
    ''' WithEvents lets this form handle events of the assigned model; handlers bound with Handles
    ''' move to the new instance when the field is reassigned.
    ''' </summary>
    Private WithEvents m_Model As BaseModel
    Private WithEvents m_ProgressSource As IProgressSource

    Protected Overridable Property Model() As BaseModel
        Get
            Return Nothing
        End Get
        Set(ByVal value As BaseModel)
        End Set
    End Property


    Protected Overridable Property ProgressSource() As IProgressSource
        Get
            Return Nothing
        End Get
        Set(ByVal value As IProgressSource)
        End Set
    End Property

    ''' <summary>
    ''' Overloads are picked by the static type of value, so pass an Integer, Boolean or String to
    ''' reach the matching store.
    ''' </summary>
    Protected Overridable Sub SaveSetting(ByVal key As String, ByVal value As Integer)


    End Sub
    Protected Overridable Sub SaveSetting(ByVal key As String, ByVal value As Boolean)


    End Sub
    Protected Overridable Sub SaveSetting(ByVal key As String, ByVal value As String)

    End Sub
    ''' <summary>
    ''' The type of defaultValue selects the overload, so it also fixes the return type.
    ''' </summary>
    Protected Overridable Function ReadSetting(ByVal key As String, ByVal defaultValue As Integer) As Integer
        Return 0
    End Function

    Protected Overridable Function ReadSetting(ByVal key As String, ByVal defaultValue As Boolean) As Boolean
        Return True
    End Function

    Protected Overridable Function ReadSetting(ByVal key As String, ByVal defaultValue As String) As String
        Return Nothing
    End Function

    Protected Overridable Sub DeleteSetting(ByVal key As String)


    End Sub

    Protected Overridable Sub RestoreSettings()


    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
    End Sub

    Private Sub BaseForm_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
    End Sub

    Private Sub BaseForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if attached with AddHandler.
    ''' </summary>
    Private Sub BaseForm_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub BaseForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    End Sub

    Private Sub tmDate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub m_Model_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
    End Sub

    Private Sub m_Model_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
    End Sub

    Private Sub m_ProgressSource_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
    End Sub

    Private Sub tsProgress_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Protected Overridable Sub ModelPropertyChanged(ByVal name As String)
    End Sub
    Protected Overridable Sub UpdateDate()
    End Sub

    Protected Overridable Sub UpdateStatusText()
    End Sub
End Class
End Namespace
