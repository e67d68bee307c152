''' <summary>
'''   An address of the demo database, referenced by MandatorAddress.AddressRefID.
''' </summary>
Public Class Address
    Inherits BaseClass

    ''' <summary>
    '''   Loads the address with the given key.
    ''' </summary>
    Public Sub New(ByVal id As Guid)
        MyBase.New(id)
    End Sub
End Class
