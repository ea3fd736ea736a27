''' <summary>
''' A business relationship type (valTblBusinessRelationships) between two contacts.
''' </summary>
Public Class RelationshipType
    Public ReadOnly Property RelationshipTypeID As Integer
    Public ReadOnly Property RelationDescription As String

    ''' <summary>
    ''' A type with no row gets an empty description.
    ''' </summary>
    Public Sub New(ByVal typeID As Integer?)
        RelationshipTypeID = typeID.GetValueOrDefault
        RelationDescription = nz(DLookup("fldBusinessRelationshipDesc", "valTblBusinessRelationships", "fldBusinessRelationshipID = @p0",
                                         New SqlClient.SqlParameter("@p0", RelationshipTypeID)), "")
    End Sub
End Class
