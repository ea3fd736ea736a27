''' <summary>
''' Wraps one tblProjectDescriptionStatusRelationship row and exposes its four ID and order columns
''' as integers, with null columns read as 0. The properties reach the row through the backing field
''' of the auto-implemented table property, so the getters and setters always act on whatever row
''' that property holds. A dirty flag tracks pending changes: a wrapper built with the parameterless
''' constructor holds a fresh row and starts dirty, while one wrapping an existing row starts clean.
''' Each setter marks the wrapper dirty even when the new value equals the old one.
''' </summary>
Public Class DescriptionAssignmentGroup

    Public Sub New()

        ProjectDescriptionStatusRelationshipsTable = New tblProjectDescriptionStatusRelationship
        HasChanged = True

    End Sub

    Public Sub New(tbl As tblProjectDescriptionStatusRelationship)
        ProjectDescriptionStatusRelationshipsTable = tbl
    End Sub

    Private _HasChanged As Object = False

    Public Property ProjectDescriptionStatusRelationshipsTable As tblProjectDescriptionStatusRelationship

    Public Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
        Set(value As Boolean)
            _HasChanged = value
        End Set
    End Property

    Public Property ProjectStatusRelationshipID As Integer
        Get
            Return Utility.nz(_ProjectDescriptionStatusRelationshipsTable.fldProjectStatusRelationshipID, 0)
        End Get
        Set(value As Integer)
            _ProjectDescriptionStatusRelationshipsTable.fldProjectStatusRelationshipID = value
            HasChanged = True
        End Set
    End Property

    Public Property ProjectDescriptionID As Integer
        Get
            Return Utility.nz(_ProjectDescriptionStatusRelationshipsTable.fldProjectDescriptionID, 0)
        End Get
        Set(value As Integer)
            _ProjectDescriptionStatusRelationshipsTable.fldProjectDescriptionID = value
            HasChanged = True
        End Set
    End Property

    Public Property ProjectStatusID As Integer
        Get
            Return Utility.nz(_ProjectDescriptionStatusRelationshipsTable.fldProjectStatusID, 0)
        End Get
        Set(value As Integer)
            _ProjectDescriptionStatusRelationshipsTable.fldProjectStatusID = value
            HasChanged = True
        End Set
    End Property

    Public Property SortOrder As Integer
        Get
            Return Utility.nz(_ProjectDescriptionStatusRelationshipsTable.fldSortOrder, 0)
        End Get
        Set(value As Integer)
            _ProjectDescriptionStatusRelationshipsTable.fldSortOrder = value
            HasChanged = True
        End Set
    End Property

End Class
