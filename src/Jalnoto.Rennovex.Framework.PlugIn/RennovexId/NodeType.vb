' Lists value kinds, from numbers and strings to dates, IDs and binary; unknown comes first, so it
' is the zero default.
Imports Jalnoto.Rennovex.Framework.Common

Namespace RennovexId

    Public Enum NodeType
        unknown
        arBuildingBlock
        ptrType
        tokenList
        int '4 bytes
        [long] 'variable
        [double] 'variable
        [string] 'variable
        [date]
        timeDate
        base64Binary 'page45
        ID
        IDREF
        [boolean]
        timeDuration
    End Enum

End Namespace
