Namespace DefaultUI

    ''' <summary>
    ''' The values are set explicitly so integer casts keep mapping to the same member.
    ''' </summary>
    Friend Enum ReferenceType As Integer
        PrimaryTable = 0
        ParentTable = 1
        ChildTable = 2
    End Enum

End Namespace
