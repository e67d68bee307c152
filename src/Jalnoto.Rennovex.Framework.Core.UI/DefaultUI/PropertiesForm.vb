Namespace DefaultUI

    ''' <summary>
    ''' Edits the properties of one object (its DataContext) in a property grid.
    ''' </summary>
    Public Class PropertiesForm
        Inherits Form

        Private WithEvents propGrid As PropertyGrid
        Private WithEvents cmdOK As Button
        Private WithEvents panelButtons As Panel

        Public Sub New()
            Me.propGrid = New PropertyGrid()
            Me.cmdOK = New Button()
            Me.panelButtons = New Panel()
            Me.SuspendLayout()
            Me.propGrid.Dock = DockStyle.Fill
            Me.propGrid.Name = "propGrid"
            Me.panelButtons.Dock = DockStyle.Bottom
            Me.panelButtons.Height = 35
            Me.panelButtons.Controls.Add(Me.cmdOK)
            Me.cmdOK.Text = "OK"
            Me.cmdOK.Size = New Size(75, 23)
            ' 205 + 75 = 280 leaves a 10 px gap to the 290 px client edge, and the right anchor
            ' keeps that gap when the form is resized.
            Me.cmdOK.Location = New Point(205, 6)
            Me.cmdOK.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            Me.cmdOK.DialogResult = DialogResult.OK
            Me.ClientSize = New Size(290, 320)
            ' The grid is added first, so it sits on top of the z-order and is docked last. The
            ' bottom panel takes its 35 px first, and the grid fills what remains.
            Me.Controls.Add(Me.propGrid)
            Me.Controls.Add(Me.panelButtons)
            Me.AcceptButton = Me.cmdOK
            ' Esc is mapped to the same OK button, so closing by keyboard also yields
            ' DialogResult.OK.
            Me.CancelButton = Me.cmdOK
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Text = "Properties"
            Me.Name = "PropertiesForm"
            Me.ResumeLayout(False)
        End Sub

        ''' <summary>
        ''' DataContext is the grid's SelectedObject, and the grid writes edits into that object
        ''' directly.
        ''' </summary>
        Public Property DataContext() As Object
            Get
                Return Me.propGrid.SelectedObject
            End Get
            Set(ByVal value As Object)
                Me.propGrid.SelectedObject = value
            End Set
        End Property

    End Class

End Namespace
