Imports System.Data.Linq.Mapping
Imports Xunit

''' <summary>
''' The LINQ to SQL mapping every manager queries through: each table of the data context must map
''' to a row type with a key, its associations must join on real columns, and the tables must carry
''' the names that the raw SQL elsewhere in the code uses for the same rows.
''' </summary>
Public Class EntityMappingTests

    <Fact>
    Public Sub EveryTableOfTheContextMapsWithAKeyAndItsAssociations()
        Dim model = New AttributeMappingSource().GetModel(GetType(PelriNorDataContext))
        Dim tables = GetType(PelriNorDataContext).GetProperties().
            Where(Function(p) p.PropertyType.IsGenericType AndAlso p.PropertyType.GetGenericTypeDefinition() Is GetType(System.Data.Linq.Table(Of ))).
            Select(Function(p) p.PropertyType.GetGenericArguments()(0)).ToList()

        Assert.NotEmpty(tables)
        For Each rowType In tables
            Dim table = model.GetTable(rowType)
            Assert.True(table IsNot Nothing, rowType.Name & " is not mapped")
            Assert.True(table.RowType.IdentityMembers.Count > 0, rowType.Name & " has no key")
            For Each association In table.RowType.Associations
                Assert.Equal(association.ThisKey.Count, association.OtherKey.Count)
            Next
        Next
    End Sub

    <Fact>
    Public Sub TablesCarryTheNamesTheRawSqlUses()
        Dim model = New AttributeMappingSource().GetModel(GetType(PelriNorDataContext))

        ' DLookup/RunSQL name these tables directly, e.g. DLookup("fldCompanyName", "tblMyCompanyInfo", ...).
        Assert.Equal("dbo.tblContacts", model.GetTable(GetType(tblContact)).TableName)
        Assert.Equal("dbo.tblEmployees", model.GetTable(GetType(tblEmployee)).TableName)
        Assert.Equal("dbo.tblMyCompanyInfo", model.GetTable(GetType(tblMyCompanyInfo)).TableName)
        Assert.Equal("dbo.tblAltContacts", model.GetTable(GetType(tblAltContact)).TableName)
        Assert.Equal("dbo.tblFamilyInfo", model.GetTable(GetType(tblFamilyInfo)).TableName)
        Assert.Equal("dbo.valTblWorkCodes", model.GetTable(GetType(valTblWorkCode)).TableName)
        Assert.Equal("dbo.EmployeeInformation", model.GetTable(GetType(EmployeeInformation)).TableName)
    End Sub

End Class
