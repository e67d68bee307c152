Imports Jalnoto.Rennovex.Framework.Common.Classes.fullRENNOVEX
Imports Jalnoto.Rennovex.Framework.Common.Classes.vbclasses

Namespace CommonCl

    Public Class CommonClTests

        ' The data-row constructor is Protected Friend: reached through a derived class.
        Private Class RowMandatorAddress
            Inherits MandatorAddress
            ''' <summary>
            ''' Only forwards the row to the Protected Friend constructor of MandatorAddress.
            ''' </summary>
            Public Sub New(ByVal data As DataRow)
                MyBase.New(data)
            End Sub
        End Class

        <Fact>
        Public Sub MandatorAddressFromRowLoadsItsAddress()
            ' The row carries Guid values for ID and AddressRefID.
            Dim table As New DataTable()
            table.Columns.Add("ID", GetType(Guid))
            table.Columns.Add("AddressRefID", GetType(Guid))
            Dim id As Guid = Guid.NewGuid(), addressId As Guid = Guid.NewGuid()
            Dim mandator As New RowMandatorAddress(table.Rows.Add(id, addressId))
            Assert.Equal(id, mandator.ID)
            ' The AddressRefID value becomes an Address object whose ID is the Guid from the row.
            Assert.IsType(Of Address)(mandator.AddressRefID)
            Assert.Equal(addressId, mandator.AddressRefID.ID)
        End Sub

        <Fact>
        Public Sub ReferenceCollectionLoadsKeysAndRejectsOtherTypes()
            Dim allergies As New TextEntry.AllergyRefIDCollection()
            Dim key As Guid = Guid.NewGuid()
            ' Inserting a Guid stores an element whose ID is that key. Reading the same index
            ' twice returns the same instance.
            allergies.Insert(0, key)
            Assert.Equal(key, allergies(0).ID)
            Assert.Same(allergies(0), allergies(0))
            ' A string is refused with a plain Exception and this exact message.
            Dim ex As Exception = Assert.Throws(Of Exception)(Sub() allergies.Insert(1, "text"))
            Assert.Equal("The value is not valid for this reference collection.", ex.Message)
            ' Assigning through the base ReferenceIdCollection is checked too: a Medication with a
            ' matching key is still refused.
            Assert.Throws(Of Exception)(Sub() CType(allergies, BaseClass.ReferenceIdCollection)(0) = New Medication(key))
        End Sub

    End Class

End Namespace
