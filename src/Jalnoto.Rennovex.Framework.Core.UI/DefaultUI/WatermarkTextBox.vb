' Overlays a TextBox with a docked Label that shows hint text while the box is empty and
' unfocused. Focus and text changes decide whether the label shows. GotFocus hides it, while
' LostFocus and OnTextChanged show it again when the box is empty and unfocused. A mouse-down on
' the label is forwarded to the box and gives it focus. The Watermark properties write straight
' through to the label, refresh it if it is visible and raise a matching change event.
' DisplayWatermark rebuilds the label when it is missing or disposed, keeping the old settings.
#Region "Compiler-Dateioptionen"

Option Explicit On
Option Infer Off
Option Strict On

#End Region

#Region "Imports"

Imports System.ComponentModel
Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms

Imports EditorBrowsableState = System.ComponentModel.EditorBrowsableState

#End Region

Namespace DefaultUI

#Region "WatermarkTextBox"

''' <summary>
''' A <seealso cref="TextBox">TextBox</seealso> that allows a watermark to be shown
''' </summary>
Partial Public Class WatermarkTextBox
   Inherits TextBox

   #Region "Fields"

   #Region "Local"

   ''' <summary>
   ''' Child label docked over the text box; it is declared WithEvents so that its MouseDown can be
   ''' forwarded.
   ''' </summary>
   Private WithEvents m_Watermark As Label

   ''' <summary>
   ''' Created on the first read of DefaultWatermarkFont and then shared by every instance.
   ''' </summary>
   Private Shared m_DefaultWatermarkFont As Font

   #End Region

   #End Region

   Public Sub New()

      ' A new label is visible by default, so the watermark shows from construction until focus or
      ' text hides it.
      m_Watermark = New Label
      m_Watermark.Parent = Me
      m_Watermark.Text = DefaultWatermarkText
      m_Watermark.Font = DefaultWatermarkFont
      m_Watermark.ForeColor = DefaultWatermarkForeColor
      m_Watermark.BackColor = DefaultWatermarkBackColor
      m_Watermark.AutoSize = False
      m_Watermark.Dock = DockStyle.Fill
      m_Watermark.TextAlign = ContentAlignment.MiddleLeft
      m_Watermark.Cursor = Cursors.IBeam
      m_Watermark.BringToFront()

   End Sub

   #Region "Interface events"

   #Region "Class member"

   ''' <summary>
   ''' Occurs when the watermark's visibility changed
   ''' </summary>
   ''' <remarks></remarks>
   Public Event WatermarkVisibilityChanged As EventHandler

   ''' <summary>
   ''' Occurs when the watermark's backcolor changed
   ''' </summary>
   ''' <remarks></remarks>
   Public Event WatermarkBackColorChanged As EventHandler

   ''' <summary>
   ''' Occurs when the watermark's forecolor changed
   ''' </summary>
   ''' <remarks></remarks>
   Public Event WatermarkForeColorChanged As EventHandler

   ''' <summary>
   ''' Occurs when the watermark's font changed
   ''' </summary>
   ''' <remarks></remarks>
   Public Event WatermarkFontChanged As EventHandler

   ''' <summary>
   ''' Occurs when the watermark's text changed
   ''' </summary>
   ''' <remarks></remarks>
   Public Event WatermarkTextChanged As EventHandler

   ''' <summary>
   ''' Raises the <seealso cref="WatermarkVisibilityChanged">WatermarkVisibilityChanged</seealso> event
   ''' </summary>
   ''' <param name="e">An EventArgs</param><remarks></remarks>
   Protected Overridable Sub OnWatermarkVisibilityChanged( ByVal e As EventArgs )

      RaiseEvent WatermarkVisibilityChanged( Me, e )

   End Sub

   ''' <summary>
   ''' Raises the <seealso cref="WatermarkBackColorChanged">WatermarkBackColorChanged</seealso> event
   ''' </summary>
   ''' <param name="e">An EventArgs</param><remarks></remarks>
   Protected Overridable Sub OnWatermarkBackColorChanged( ByVal e As EventArgs )

      RaiseEvent WatermarkBackColorChanged( Me, e )

   End Sub

   ''' <summary>
   ''' Raises the <seealso cref="WatermarkForeColorChanged">WatermarkForeColorChanged</seealso> event
   ''' </summary>
   ''' <param name="e">An EventArgs</param><remarks></remarks>
   Protected Overridable Sub OnWatermarkForeColorChanged( ByVal e As EventArgs )

      RaiseEvent WatermarkForeColorChanged( Me, e )

   End Sub

   ''' <summary>
   ''' Raises the <seealso cref="WatermarkFontChanged">WatermarkFontChanged</seealso> event
   ''' </summary>
   ''' <param name="e">An EventArgs</param><remarks></remarks>
   Protected Overridable Sub OnWatermarkFontChanged( ByVal e As EventArgs )

      RaiseEvent WatermarkFontChanged( Me, e )

   End Sub

   ''' <summary>
   ''' Raises the <seealso cref="WatermarkTextChanged">WatermarkTextChanged</seealso> event
   ''' </summary>
   ''' <param name="e">An EventArgs</param><remarks></remarks>
   Protected Overridable Sub OnWatermarkTextChanged( ByVal e As EventArgs )

      RaiseEvent WatermarkTextChanged( Me, e )

   End Sub

   #End Region

   #End Region

   #Region "Interface properties"

   #Region " EditorBrowsableState.Advanced, Browsable( False ) "

   <EditorBrowsable( EditorBrowsableState.Advanced ), _
   Browsable( False )> _
   Public Shared ReadOnly Property DefaultWatermarkText As String
      Get
         DefaultWatermarkText = "Text"
      End Get
   End Property

   <EditorBrowsable( EditorBrowsableState.Advanced ), _
   Browsable( False )> _
   Public Shared ReadOnly Property DefaultWatermarkFont As Font
      Get
         If m_DefaultWatermarkFont Is Nothing Then
            ' Tahoma, 12 points, italic, bold and underlined; built once and returned on every
            ' later call.
            m_DefaultWatermarkFont = New Font( "Tahoma", 12, FontStyle.Italic Or FontStyle.Bold Or FontStyle.Underline )
         End If
         DefaultWatermarkFont = m_DefaultWatermarkFont
      End Get
   End Property

   <EditorBrowsable( EditorBrowsableState.Advanced ), _
   Browsable( False )> _
   Public Shared ReadOnly Property DefaultWatermarkForeColor As Color
      Get
         DefaultWatermarkForeColor = SystemColors.GrayText
      End Get
   End Property

   <EditorBrowsable( EditorBrowsableState.Advanced ), _
   Browsable( False )> _
   Public Shared ReadOnly Property DefaultWatermarkBackColor As Color
      Get
         DefaultWatermarkBackColor = SystemColors.Window
      End Get
   End Property

   #End Region

   #Region " Watermark "

   <RedirectCategory( "Appearance" ), _
   Localizable( True )> _
   Public Property WatermarkText As String
      Get
         WatermarkText = m_Watermark.Text
      End Get
      Set( ByVal value As String )
         ' The value lives only on the label, so a hidden watermark keeps the new setting for the
         ' next time it is shown.
         m_Watermark.Text = value
         ' UpdateWatermark hides and re-shows a visible label, so WatermarkVisibilityChanged fires
         ' twice before WatermarkTextChanged.
         UpdateWatermark()
         OnWatermarkTextChanged( EventArgs.Empty )
      End Set
   End Property

   <Localizable( True ), _
   RedirectCategory( "Appearance" )> _
   Public Property WatermarkFont As Font
      Get
         WatermarkFont = m_Watermark.Font
      End Get
      Set( ByVal value As Font )
         m_Watermark.Font = value
         UpdateWatermark()
         OnWatermarkFontChanged( EventArgs.Empty )
      End Set
   End Property

   <RedirectCategory( "Appearance" )> _
   Public Property WatermarkForeColor As Color
      Get
         WatermarkForeColor = m_Watermark.ForeColor
      End Get
      Set( ByVal value As Color )
         m_Watermark.ForeColor = value
         UpdateWatermark()
         OnWatermarkForeColorChanged( EventArgs.Empty )
      End Set
   End Property

   <RedirectCategory( "Appearance" )> _
   Public Property WatermarkBackColor As Color
      Get
         WatermarkBackColor = m_Watermark.BackColor
      End Get
      Set( ByVal value As Color )
         m_Watermark.BackColor = value
         UpdateWatermark()
         OnWatermarkBackColorChanged( EventArgs.Empty )
      End Set
   End Property

   <Browsable( False ), _
   DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )> _
   Public ReadOnly Property IsWatermarkVisible As Boolean
      Get
         ' Control.Visible reports False while the text box itself is hidden, so this can be False
         ' even though the label was last set visible.
         IsWatermarkVisible = (m_Watermark IsNot Nothing) AndAlso m_Watermark.Visible
      End Get
   End Property

   #End Region

   #End Region

   #Region " Public member "

   ''' <summary>
   ''' The hint disappears as soon as the box gains focus, whatever text it holds.
   ''' </summary>
   Private Sub WatermarkTextBox_GotFocus( ByVal sender As Object, ByVal e As System.EventArgs ) Handles Me.GotFocus

      If Me.IsWatermarkVisible Then
         Me.HideWatermark()
      End If

   End Sub

   Private Sub WatermarkTextBox_LostFocus( ByVal sender As Object, ByVal e As System.EventArgs ) Handles Me.LostFocus

      ' Only an empty box gets the hint back; a box left with text keeps it hidden.
      If (Not Me.IsWatermarkVisible) AndAlso (Me.TextLength = 0) Then
         Me.DisplayWatermark()
      End If

   End Sub

   #End Region

   #Region " Local member "

   #Region " Events "

   Private Sub m_Watermark_MouseDown( ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs ) Handles m_Watermark.MouseDown

      Dim offset As Point

      With m_Watermark

         offset = New Point( .Left, .Top )

         ' Adds the label's Left and Top to turn the click into text box coordinates: a click at
         ' (5, 3) on a label at (2, 1) is reported as (7, 4).
         Dim offsetEventArgs As New MouseEventArgs( e.Button, e.Clicks, e.X + offset.X, e.Y + offset.Y, e.Delta )

         OnMouseDown( offsetEventArgs )

         ' Any real button press moves focus into the box, which in turn hides the label through
         ' GotFocus.
         If offsetEventArgs.Button <> Windows.Forms.MouseButtons.None Then

            Me.Focus()

         End If

      End With

   End Sub

   #End Region

   #Region " Member "

   Protected Overrides Sub OnTextChanged( ByVal e As System.EventArgs )

      MyBase.OnTextChanged( e )

      ' Clearing the text in code while the box is unfocused brings the hint back; typing always
      ' hides it.
      If (Me.TextLength > 0) Then

         HideWatermark()

      ElseIf Not Me.Focused Then

         DisplayWatermark()

      End If

   End Sub

   Private Sub UpdateWatermark()

      ' Only a visible watermark is redrawn; a hidden one picks up changes when it is next
      ' displayed.
      If IsWatermarkVisible Then
         HideWatermark()
         DisplayWatermark()
      End If

   End Sub

   Private Sub DisplayWatermark()

      ' The label is rebuilt when it is missing or has been disposed, so the hint can still be
      ' shown.
      If (m_Watermark Is Nothing) OrElse (m_Watermark.IsDisposed) Then
         ' The settings are taken from the label being replaced; a new label has only defaults
         Dim previous As Label = If(m_Watermark, New Label With {.Text = DefaultWatermarkText, .Font = DefaultWatermarkFont, .ForeColor = DefaultWatermarkForeColor, .BackColor = DefaultWatermarkBackColor})
         m_Watermark = New Label
         m_Watermark.Parent = Me
         m_Watermark.Text = previous.Text
         m_Watermark.Font = previous.Font
         m_Watermark.ForeColor = previous.ForeColor
         m_Watermark.BackColor = previous.BackColor
         m_Watermark.AutoSize = False
         m_Watermark.Dock = DockStyle.Fill
         m_Watermark.TextAlign = ContentAlignment.MiddleLeft
         m_Watermark.Cursor = Cursors.IBeam
         m_Watermark.BringToFront()
      End If

      ' The visibility event fires on every call, even when the label was already shown.
      m_Watermark.Visible = True
      OnWatermarkVisibilityChanged( EventArgs.Empty )
   End Sub

   Private Sub HideWatermark()

      ' The event is raised even when the label was already hidden.
      If m_Watermark IsNot Nothing Then
         m_Watermark.Visible = False
         OnWatermarkVisibilityChanged( EventArgs.Empty )
      End If

   End Sub

   #End Region

   #End Region

   #Region " RedirectCategoryAttribute "

   Partial Private NotInheritable Class RedirectCategoryAttribute
      Inherits CategoryAttribute

      ''' <summary>
      ''' Resolves a category name against the public shared properties of CategoryAttribute:
      ''' "Appearance" matches CategoryAttribute.Appearance and yields its Category text, while a
      ''' name with no such property, such as "Watermark", is returned unchanged.
      ''' </summary>
      Private Shared Function GetCategoryAttribute( ByVal propertyName As String ) As String

         Dim info As PropertyInfo = GetType( CategoryAttribute ).GetProperty( propertyName, BindingFlags.Public Or BindingFlags.Static )

         If info IsNot Nothing Then
            Return DirectCast( info.GetValue( Nothing, Nothing ), CategoryAttribute ).Category
         End If

         Return propertyName

      End Function

   End Class

   #End Region

End Class

#End Region

End Namespace
