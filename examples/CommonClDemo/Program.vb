Imports Jalnoto.Rennovex.Framework.Common.Classes.fullRENNOVEX
Imports Jalnoto.Rennovex.Framework.Common.Classes.vbclasses

''' <summary>
'''   Builds a MandatorAddress and a TextEntry from data rows and reads their references back.
''' </summary>
Module Program

    ''' <summary>
    '''   The data-row constructor of MandatorAddress is Protected Friend, so an outside program
    '''   reaches it through a derived class.
    ''' </summary>
    Private Class RowMandatorAddress
        Inherits MandatorAddress
        Public Sub New(ByVal data As DataRow)
            MyBase.New(data)
        End Sub
    End Class

    Sub Main()
        ' A row of the mandator address table: its key and the key of the address.
        Dim mandators As New DataTable("MandatorAddress")
        mandators.Columns.Add("ID", GetType(Guid))
        mandators.Columns.Add("AddressRefID", GetType(Guid))
        Dim mandatorRow As DataRow = mandators.Rows.Add(Guid.NewGuid(), Guid.NewGuid())
        Console.WriteLine("Row MandatorAddress: ID={0} AddressRefID={1}", mandatorRow("ID"), mandatorRow("AddressRefID"))

        Dim mandator As New RowMandatorAddress(mandatorRow)
        Console.WriteLine("MandatorAddress.ID           = {0}", mandator.ID)
        Console.WriteLine("MandatorAddress.AddressRefID = {0} (ID {1})", mandator.AddressRefID.GetType().Name, mandator.AddressRefID.ID)

        ' Rows linking a text entry to its allergies: the keys go into the reference collection
        ' and are loaded into Allergy objects on first read.
        Dim links As New DataTable("TextEntryAllergy")
        links.Columns.Add("AllergyRefID", GetType(Guid))
        links.Rows.Add(Guid.NewGuid())
        links.Rows.Add(Guid.NewGuid())

        Dim entry As New TextEntry()
        Dim allergies As New TextEntry.AllergyRefIDCollection()
        For i As Integer = 0 To links.Rows.Count - 1
            allergies.Insert(i, links.Rows(i)("AllergyRefID"))
            Console.WriteLine("Row TextEntryAllergy[{0}]: AllergyRefID={1}", i, links.Rows(i)("AllergyRefID"))
        Next
        Console.WriteLine("TextEntry: {0}", entry.GetType().FullName)
        For i As Integer = 0 To links.Rows.Count - 1
            Dim allergy As Allergy = allergies(i)
            Console.WriteLine("AllergyRefID[{0}] = {1} (ID {2})", i, allergy.GetType().Name, allergy.ID)
        Next

        ' A value of the wrong type is refused.
        Try
            allergies.Insert(0, "not an allergy")
        Catch ex As Exception
            Console.WriteLine("Insert(""not an allergy"") refused: {0}", ex.Message)
        End Try
    End Sub

End Module
