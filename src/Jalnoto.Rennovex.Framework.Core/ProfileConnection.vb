''' <summary>
''' Source of new database connections for a profile, taken from the framework's storage.
''' </summary>
''' <remarks>The storage must offer a public method CreateConnection() As IDbConnection that
''' returns a new open connection to its database (e. g. the demo database's StorageHandler).</remarks>
Public Class ProfileConnection

  Private ReadOnly m_Profile As ProfileConfiguration

  Public Sub New(ByVal profile As ProfileConfiguration)
    If profile Is Nothing Then Throw New ArgumentNullException("profile")
    m_Profile = profile
  End Sub

  ''' <summary>
  ''' Creates a new open connection; the caller disposes it.
  ''' </summary>
  Public Function Create() As IDbConnection
    If m_Profile.Framework Is Nothing OrElse m_Profile.Framework.Storage Is Nothing Then
      Throw New InvalidOperationException("The profile has no framework storage.")
    End If
    Dim storage As Object = m_Profile.Framework.Storage
    Dim method As Reflection.MethodInfo = storage.GetType().GetMethod("CreateConnection", Type.EmptyTypes)
    If method Is Nothing OrElse Not GetType(IDbConnection).IsAssignableFrom(method.ReturnType) Then
      Throw New NotSupportedException("The storage does not create database connections.")
    End If
    Return DirectCast(method.Invoke(storage, Nothing), IDbConnection)
  End Function

End Class
