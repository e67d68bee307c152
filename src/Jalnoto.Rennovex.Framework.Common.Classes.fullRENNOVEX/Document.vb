''' <summary>
'''   A document of the demo database, referenced by ResultText.DocumentRefIDCollection.
''' </summary>
Public Class Document
    Inherits BaseClass

    ''' <summary>
    '''   Loads the document with the given key.
    ''' </summary>
    Public Sub New(ByVal id As Guid)
        MyBase.New(id)
    End Sub
End Class
