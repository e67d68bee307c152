' Gives a Windows form remembered bounds, a status strip and model or progress hookups. Window
' position, size and maximized state are read from the per-user VB settings store in OnLoad and
' written back in FormClosing, with the normal-state bounds tracked by resize handlers in between.
' A model and a progress source attached through their properties have their events marshalled to
' the form's thread: model changes reach the ModelPropertyChanged hook, and progress updates drive
' the status strip's bar and state label. A timer keeps the date label current while the form is
' open.
Imports Jalnoto.Rennovex.Framework.Core
Imports Jalnoto.Rennovex.Framework.Core.UI.Model
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

Namespace DefaultUI
Public Class BaseForm

    ''' <summary>
    ''' Assign through Model rather than this field, since only the property setter attaches the
    ''' PropertyChanged handler.
    ''' </summary>
    Private WithEvents m_Model As BaseModel
    ''' <summary>
    ''' Assign through ProgressSource rather than this field, since only its setter attaches the
    ''' ProgressChanged handler.
    ''' </summary>
    Private WithEvents m_ProgressSource As IProgressSource

    Protected Overridable Property Model() As BaseModel
        Get
            Return m_Model
        End Get
        Set(ByVal value As BaseModel)
            ' Detaching from the old model first stops it from updating this form; reassigning the
            ' same instance removes and re-adds, leaving one subscription.
            If m_Model IsNot Nothing Then
                RemoveHandler m_Model.PropertyChanged, AddressOf m_Model_PropertyChanged
            End If
            m_Model = value
            If m_Model IsNot Nothing Then
                AddHandler m_Model.PropertyChanged, AddressOf m_Model_PropertyChanged
            End If
        End Set
    End Property


    Protected Overridable Property ProgressSource() As IProgressSource
        Get
            Return m_ProgressSource
        End Get
        Set(ByVal value As IProgressSource)
            ' Detaching first keeps a replaced source from driving this form's progress bar.
            If m_ProgressSource IsNot Nothing Then
                RemoveHandler m_ProgressSource.ProgressChanged, AddressOf m_ProgressSource_ProgressChanged
            End If
            m_ProgressSource = value
            If m_ProgressSource IsNot Nothing Then
                AddHandler m_ProgressSource.ProgressChanged, AddressOf m_ProgressSource_ProgressChanged
            End If
        End Set
    End Property

    ''' <summary>
    ''' Application name under which the settings of every form are stored; each form has its own section.
    ''' </summary>
    Private Const c_SettingsApplication As String = "Jalnoto.Rennovex"

    ''' <summary>
    ''' Bounds of the form while it was last in the normal window state.
    ''' </summary>
    Private m_NormalBounds As Rectangle

    ''' <summary>
    ''' The runtime type's full name gives each derived form its own section, while two instances of
    ''' the same form share one.
    ''' </summary>
    Private ReadOnly Property SettingsSection() As String
        Get
            Return Me.GetType.FullName
        End Get
    End Property

    Protected Overridable Sub SaveSetting(ByVal key As String, ByVal value As Integer)
        Interaction.SaveSetting(c_SettingsApplication, SettingsSection, key, value.ToString(Globalization.CultureInfo.InvariantCulture))
    End Sub
    Protected Overridable Sub SaveSetting(ByVal key As String, ByVal value As Boolean)
        Interaction.SaveSetting(c_SettingsApplication, SettingsSection, key, value.ToString(Globalization.CultureInfo.InvariantCulture))
    End Sub
    Protected Overridable Sub SaveSetting(ByVal key As String, ByVal value As String)
        Interaction.SaveSetting(c_SettingsApplication, SettingsSection, key, value)
    End Sub
    ''' <summary>
    ''' A missing key yields Nothing from the string overload and TryParse fails, so the default is
    ''' returned; stored "640" gives 640 and stored "abc" gives the default.
    ''' </summary>
    Protected Overridable Function ReadSetting(ByVal key As String, ByVal defaultValue As Integer) As Integer
        Dim result As Integer
        If Integer.TryParse(ReadSetting(key, CStr(Nothing)), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, result) Then
            Return result
        End If
        Return defaultValue
    End Function

    ''' <summary>
    ''' Values are written as "True" or "False", which Boolean.TryParse reads back; anything else
    ''' falls back to the default.
    ''' </summary>
    Protected Overridable Function ReadSetting(ByVal key As String, ByVal defaultValue As Boolean) As Boolean
        Dim result As Boolean
        If Boolean.TryParse(ReadSetting(key, CStr(Nothing)), result) Then
            Return result
        End If
        Return defaultValue
    End Function

    Protected Overridable Function ReadSetting(ByVal key As String, ByVal defaultValue As String) As String
        Return Interaction.GetSetting(c_SettingsApplication, SettingsSection, key, defaultValue)
    End Function

    Protected Overridable Sub DeleteSetting(ByVal key As String)


    End Sub

    ''' <summary>
    ''' A window saved while minimized reads back as Normal, so only Maximized is ever restored
    ''' here.
    ''' </summary>
    Protected Overridable Sub RestoreSettings()
        ' Nothing saved yet (width -1) keeps the designer's size and start position
        Dim bounds As New Rectangle(ReadSetting("Left", 0), ReadSetting("Top", 0), _
                                    ReadSetting("Width", -1), ReadSetting("Height", -1))
        ' Saved bounds that lie on no screen any more are ignored
        If bounds.Width > 0 AndAlso bounds.Height > 0 AndAlso Screen.FromRectangle(bounds).WorkingArea.IntersectsWith(bounds) Then
            Me.StartPosition = FormStartPosition.Manual
            Me.Bounds = bounds
        End If
        If ReadSetting("WindowState", CInt(FormWindowState.Normal)) = CInt(FormWindowState.Maximized) Then
            Me.WindowState = FormWindowState.Maximized
        End If
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' The status strip docks before the controls of derived forms
        ssMain.SendToBack()
        ' Restored before the Load handlers run, so what they set is not undone
        RestoreSettings()
        MyBase.OnLoad(e)
        ' Closing stops the date timer; a form shown again starts it again
        tmDate.Enabled = True
        ' Called once here so the label shows the time at once instead of after the first tick.
        UpdateDate()
    End Sub

    Private Sub BaseForm_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        ' A disabled form shows the wait cursor and gets the normal cursor back when re-enabled.
        Me.UseWaitCursor = Not Me.Enabled
    End Sub

    Private Sub BaseForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        m_Model_FormClosing(sender, e)
        ' If the close was cancelled, nothing is saved and the timer keeps running.
        If e.Cancel Then Exit Sub

        tmDate.Enabled = False
        ' m_NormalBounds holds the last normal-state bounds from Resize, so a maximized form still
        ' saves the size it returns to.
        If Me.WindowState = FormWindowState.Normal Then m_NormalBounds = Me.Bounds
        ' Stays empty if the form was never in the normal state, in which case no bounds are
        ' written.
        If Not m_NormalBounds.IsEmpty Then
            SaveSetting("Left", m_NormalBounds.Left)
            SaveSetting("Top", m_NormalBounds.Top)
            SaveSetting("Width", m_NormalBounds.Width)
            SaveSetting("Height", m_NormalBounds.Height)
        End If
        ' A minimized form is saved as Normal so it never reopens minimized.
        SaveSetting("WindowState", CInt(If(Me.WindowState = FormWindowState.Maximized, FormWindowState.Maximized, FormWindowState.Normal)))
    End Sub

    Private Sub BaseForm_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Records bounds only in the normal state, so moves made while maximized or minimized do
        ' not overwrite them.
        If Me.WindowState = FormWindowState.Normal Then m_NormalBounds = Me.Bounds
    End Sub

    Private Sub BaseForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.WindowState = FormWindowState.Normal Then m_NormalBounds = Me.Bounds
    End Sub

    Private Sub tmDate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UpdateDate()
    End Sub

    Private Sub m_Model_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' Derived forms ask their model themselves (Handles Me.FormClosing)
    End Sub

    Private Sub m_Model_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        ' Models may change on worker threads; the form is updated on its own thread
        If Me.InvokeRequired Then
            ' Only the property name is handed to the form's thread, and BeginInvoke returns
            ' without waiting.
            Me.BeginInvoke(New Action(Of String)(AddressOf ModelPropertyChanged), e.PropertyName)
        Else
            ModelPropertyChanged(e.PropertyName)
        End If
    End Sub

    Private Sub m_ProgressSource_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        ' BeginInvoke re-enters this same handler on the form's thread, where the IsDisposed check
        ' runs again.
        If Me.IsDisposed Then Exit Sub
        If Me.InvokeRequired Then
            Me.BeginInvoke(New System.ComponentModel.ProgressChangedEventHandler(AddressOf m_ProgressSource_ProgressChanged), sender, e)
            Exit Sub
        End If
        ' Clamped to the bar's range; with 0 to 100, 130 sets 100 and hides the bar, and -5 sets 0
        ' with the bar shown.
        tsProgress.Value = Math.Max(tsProgress.Minimum, Math.Min(tsProgress.Maximum, e.ProgressPercentage))
        ' The bar shows while the work runs and hides when it is complete
        tsProgress.Visible = e.ProgressPercentage < tsProgress.Maximum
        ' A progress report without a UserState keeps the previous state text.
        If e.UserState IsNot Nothing Then
            tslState.Text = e.UserState.ToString
        End If
    End Sub

    Private Sub tsProgress_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The placeholder shows exactly while the bar is hidden.
        tslProgressPlaceholder.Visible = Not tsProgress.Visible
    End Sub

    ''' <summary>
    ''' Hook for derived forms, always called on the form's thread via m_Model_PropertyChanged.
    ''' </summary>
    Protected Overridable Sub ModelPropertyChanged(ByVal name As String)
    End Sub
    Protected Overridable Sub UpdateDate()
        ' "g" gives the current culture's short date and short time.
        tslDate.Text = DateTime.Now.ToString("g")
    End Sub

    Protected Overridable Sub UpdateStatusText()
    End Sub
End Class
End Namespace
