#Region "Imports Statements"


#End Region

Namespace Global.Jalnoto.Rennovex.Tables

    '''<summary>
    '''Reference tables an archive viewer lists; an archive holds each as a data entry of the same name.
    '''</summary>
    Public Enum RennovexTable
        Reference
        BitWord
        BitArray
        DataType
    End Enum

    '''<summary>
    '''Column names shared by the reference tables.
    '''</summary>
    Public NotInheritable Class RennovexSchema
        Private Sub New()
        End Sub

        '''<summary>Key column of a reference table row (Integer).</summary>
        Public Const REFERENCE_ID As String = "REFERENCE_ID"

        '''<summary>Display column of a reference table row.</summary>
        Public Const REFERENCE_TEXT As String = "REFERENCE_TEXT"
    End Class

End Namespace
