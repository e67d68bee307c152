''' <summary>
''' Exception subclass that adds no members, only the standard constructors; the Serializable
''' attribute and the protected SerializationInfo constructor let instances be serialized and
''' rebuilt.
''' </summary>
<Serializable()> Public Class UIRegistrationException
	Inherits Exception

	Public Sub New()
		MyBase.New()
	End Sub

	Public Sub New(ByVal message As String)
		MyBase.New(message)
	End Sub

	Public Sub New(ByVal message As String, ByVal innerException As Exception)
		MyBase.New(message, innerException)
	End Sub

	Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, _
		ByVal context As Runtime.Serialization.StreamingContext)
		MyBase.New(info, context)
	End Sub

End Class
