Imports System.Reflection

''' <summary>
''' Reflection helpers used to show objects (e. g. exceptions) as property lists.
''' </summary>
Public NotInheritable Class ObjectHelper

  Private Sub New()
  End Sub

  ''' <summary>
  ''' Returns the value of the public instance property with the specified name; Nothing if the
  ''' property does not exist or cannot be read.
  ''' </summary>
  Public Shared Function GetProperty(ByVal name As String, ByVal o As Object) As Object
    If o Is Nothing OrElse String.IsNullOrEmpty(name) Then Return Nothing
    Try
      ' A property hidden by a derived class (Shadows) resolves to the most derived one
      Dim info As PropertyInfo = Nothing
      Dim t As Type = o.GetType()
      Do While info Is Nothing AndAlso t IsNot Nothing
        info = t.GetProperty(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
        t = t.BaseType
      Loop
      If info Is Nothing OrElse Not info.CanRead OrElse info.GetIndexParameters().Length > 0 Then Return Nothing
      Return info.GetValue(o, Nothing)
    Catch ex As TargetInvocationException
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Returns a displayable value of the object: the name of a type, the items of a list joined
  ''' by line breaks, or the object itself.
  ''' </summary>
  Public Shared Function GetSpecialValue(ByVal o As Object) As Object
    If o Is Nothing OrElse TypeOf o Is DBNull Then Return Nothing
    If TypeOf o Is Type Then Return DirectCast(o, Type).FullName
    If TypeOf o Is String Then Return o
    If TypeOf o Is IEnumerable Then
      Dim items As New List(Of String)
      For Each item As Object In DirectCast(o, IEnumerable)
        items.Add(If(item Is Nothing, String.Empty, item.ToString()))
      Next
      Return String.Join(Environment.NewLine, items)
    End If
    Return o
  End Function

End Class
