' Lets the user pick one profile by name from the database behind the connection passed to the
' constructor, showing that profile's icon and HTML description. On load the combo box is filled
' first, then the icon and description are shown for any Profile set beforehand, and then a
' selection is chosen. Each selection change loads the profile for that name through the same
' connection, refreshes the icon and description, and enables OK only while an item is selected.
Imports Jalnoto.Rennovex.Framework.Core
Imports Jalnoto.Rennovex.Framework.Common

Namespace RennovexId
Public Class ProfileChooser

    Private m_DBConnection As IDbConnection

    Public Sub New(ByVal con As IDbConnection)
        InitializeComponent()
        Me.m_DBConnection = con
    End Sub

    Public Property Profile As ProfileInformation

    Public Property ProfileName As String

    Private ReadOnly Property Connection As IDbConnection
        Get
            Return m_DBConnection
        End Get
    End Property

    Private Sub CheckDataLoaded()
        ' A preset ProfileName takes priority. Otherwise a single name is selected automatically,
        ' while zero or several names leave the choice to the user.
        If Not String.IsNullOrEmpty(ProfileName) Then
            cbProfiles.SelectedItem = ProfileName
        ElseIf cbProfiles.Items.Count > 1 OrElse cbProfiles.Items.Count = 0 Then
            cbProfiles.SelectedIndex = -1
        ElseIf cbProfiles.Items.Count = 1 Then
            cbProfiles.SelectedIndex = 0
        End If
        CheckButtonState()
    End Sub

    Private Sub CheckButtonState()
        ' OK stays disabled while nothing is selected, for example with two names and no preset.
        cmdOK.Enabled = Not cbProfiles.SelectedIndex = -1
    End Sub

    Private Sub LoadData()
        ' The names must be in the combo box before CheckDataLoaded runs, because it selects by
        ' item or index.
        For Each name As String In ProfileInformation.GetProfileNames(Connection)
            cbProfiles.Items.Add(name)
        Next
    End Sub

    Private Sub LoadIcon()
        If Profile IsNot Nothing AndAlso Profile.Icon IsNot Nothing Then
            picImage.Image = Profile.Icon
        Else
            picImage.Image = Nothing
        End If
    End Sub


    Private Sub UpdateDescription()
        If Profile IsNot Nothing Then
            ' The description is appended as HTML inside the style's div.
            wbDescription.DocumentText = String.Concat(GetDefaultHTMLStyle(), Profile.Description)
        Else
            wbDescription.DocumentText = String.Concat(GetDefaultHTMLStyle(), "")
        End If
    End Sub

    Private Function GetDefaultHTMLStyle() As String
        Return "<div style='font-family:Tahoma; font-size:8.5pt;color:#101010'>"
    End Function

    Private Sub ProfileChooser_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        LoadData()
        LoadIcon()
        UpdateDescription()
        CheckDataLoaded()
    End Sub

    Private Sub cbProfiles_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cbProfiles.SelectedIndexChanged
        ' Changing the selection in code, as CheckDataLoaded does, also runs this handler, so
        ' Profile is always reloaded for the name now shown.
        Me.ProfileName = CStr(cbProfiles.SelectedItem)
        Me.Profile = ProfileInformation.GetProfile(Me.Connection, ProfileName)
        LoadIcon()
        UpdateDescription()
        CheckButtonState()
    End Sub


    Private Sub picImage_DoubleClick(sender As Object, e As System.EventArgs) Handles picImage.DoubleClick
    End Sub
End Class
End Namespace
