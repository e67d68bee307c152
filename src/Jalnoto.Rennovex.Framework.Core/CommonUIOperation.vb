''' <summary>
''' Helpers shared by the UI components.
''' </summary>
Public NotInheritable Class CommonUIOperation

  Private Sub New()
  End Sub

  ''' <summary>
  ''' Returns defaultObject when obj is Nothing, DBNull or an empty string; otherwise obj.
  ''' </summary>
  Public Shared Function IsNull(ByVal obj As Object, ByVal defaultObject As Object) As Object
    If obj Is Nothing OrElse TypeOf obj Is DBNull Then Return defaultObject
    If TypeOf obj Is String AndAlso DirectCast(obj, String).Length = 0 Then Return defaultObject
    Return obj
  End Function

  ''' <summary>
  ''' Returns the width in pixels of the specified number of average characters (at least 1).
  ''' </summary>
  Public Shared Function GetFontWidthPixels(ByVal font As Font, ByVal chars As Integer) As Integer
    If font Is Nothing Then Throw New ArgumentNullException("font")
    If chars <= 0 Then Return 1
    Dim width As Integer = TextRenderer.MeasureText(New String("x"c, chars), font, New Size(Integer.MaxValue, Integer.MaxValue), TextFormatFlags.NoPadding).Width
    Return Math.Max(1, width)
  End Function

End Class
