#Region "Imports Statements"


#End Region

#Region "Namespace Enumerations"

'''<summary>
'''Column data type
'''</summary>
Public Enum ColumnType
    ''' <summary>
    ''' Values count up from 0 in order, so inserting or reordering members renumbers the ones
    ''' after.
    ''' </summary>
    Base64Binary
    [Boolean]
    [Byte]
    DateTime
    [Decimal]
    [Double]
    Duration
    [Float]
    [Int]
    [Long]
    [Short]
    [String]
End Enum

'''<summary>
'''Entry type
'''</summary>
Public Enum EntryType
    Index
    Data
    Annex
End Enum

'''<summary>
'''Validation state
'''</summary>
Public Enum ValidationMode
    ''' <summary>
    ''' As value 0, None is what an unset ValidationMode field holds.
    ''' </summary>
    None
    NewData
    All
End Enum

#End Region
