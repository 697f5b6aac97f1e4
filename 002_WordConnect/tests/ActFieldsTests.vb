Imports Act.Framework.Opportunities
Imports WordConnect

''' <summary>
''' ActFields, the public list of fields no dialog reaches: its look-up by real name and the values
''' it reads from contacts, companies, opportunities and their products.
''' </summary>
Public Class ActFieldsTests

    <Fact>
    Public Sub LooksUpFieldsByRealName()
        Using t As New TestHost()
            Dim Fields As New ActFields(New ActManager(t.Host.App))
            Fields.Add(New ActField With {.RealName = "TBL_CONTACT.FULLNAME", .DisplayName = "Kontakt"})
            Fields.Add(New ActField With {.RealName = "TBL_CONTACT.BUSINESS_CITY", .DisplayName = "Ort"})

            Assert.Same(Fields(1), Fields.GetActField("TBL_CONTACT.BUSINESS_CITY"))
            Assert.Equal("Kontakt", Fields.GetDisplayName("TBL_CONTACT.FULLNAME"))
            ' An unknown name gives an empty field.
            Assert.Equal("", Fields.GetActField("TBL_CONTACT.NOPE").RealName)
            Assert.Equal("", Fields.GetDisplayName("TBL_CONTACT.NOPE"))
        End Using
    End Sub

    <Fact>
    Public Sub GetValueReadsEachKindOfRecordAndGivesEmptyForAnUnknownName()
        Using t As New TestHost()
            Dim AM As New ActManager(t.Host.App) With {.QuoteNo = "Q-2024-7"}
            Dim Fields As New ActFields(AM)
            Dim Company = AM.AppFramework.Companies.GetTopLevelCompanies(Nothing).First(Function(c) c.Name = "Muster GmbH")
            Dim Opportunity As New Opportunity
            Opportunity("NAME") = "Rahmenvertrag"
            Dim Product As New Product
            Product("NAME") = "Wartung"
            Product("UNITDISCOUNT") = 0.15D

            Assert.Equal("Hans Müller", Fields.GetValue(t.Contact("Hans Müller"), "TBL_CONTACT.FULLNAME"))
            Assert.Equal("", Fields.GetValue(t.Contact("Hans Müller"), "TBL_CONTACT.NOPE"))
            Assert.Equal("München", Fields.GetValue(Company, "TBL_COMPANY.BUSINESS_CITY"))
            Assert.Equal("", Fields.GetValue(Company, "TBL_CONTACT.FULLNAME"))
            Assert.Equal("Rahmenvertrag", Fields.GetValue(Opportunity, "TBL_OPPORTUNITY.NAME"))
            Assert.Equal("Q-2024-7", Fields.GetValue(Opportunity, "EXCELCONNECT.QUOTENO"))
            Assert.Equal("", Fields.GetValue(Opportunity, "TBL_OPPORTUNITY.NOPE"))
            Assert.Equal("Wartung", Fields.GetValue(Product, "TBL_OPPORTUNITY_PRODUCT.NAME"))
            ' The discount is a fraction, shown as percent; none counts as 0.
            Assert.Equal(15D, CDec(Fields.GetValue(Product, "TBL_OPPORTUNITY_PRODUCT.UNITDISCOUNT")))
            Assert.Equal(0, CInt(Fields.GetValue(New Product, "TBL_OPPORTUNITY_PRODUCT.UNITDISCOUNT")))
            ' An unknown name falls off the loop and gives Nothing, which VB compares equal to "".
            Assert.True(Fields.GetValue(Product, "TBL_OPPORTUNITY_PRODUCT.NOPE") = "")
        End Using
    End Sub

End Class
