' Holds export filter settings, three integer ID lists and a Current flag; the constructor creates
' empty lists and sets Current False, so callers can add IDs straight away.
Imports LinqLayer.Utility

Partial Public Class ContactManager

    Partial Public Class ExportFilters

        Public Sub New()
            ContactTypes = New List(Of Integer)
            EntityTypes = New List(Of Integer)
            ContactSpecific = New List(Of Integer)
            Current = False
        End Sub

        Public Property ContactTypes() As List(Of Integer)
        Public Property EntityTypes() As List(Of Integer)
        Public Property ContactSpecific() As List(Of Integer)
        Public Property Current() As Boolean

    End Class

End Class
