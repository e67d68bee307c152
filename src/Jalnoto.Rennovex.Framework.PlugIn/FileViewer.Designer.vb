<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileViewer
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Me.txContent = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'txContent
        '
        Me.txContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txContent.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.txContent.Multiline = True
        Me.txContent.Name = "txContent"
        Me.txContent.ReadOnly = True
        Me.txContent.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txContent.TabIndex = 0
        Me.txContent.WordWrap = False
        '
        'FileViewer
        '
        Me.ClientSize = New System.Drawing.Size(640, 480)
        Me.Controls.Add(Me.txContent)
        Me.Name = "FileViewer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FileViewer"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents txContent As System.Windows.Forms.TextBox
End Class
