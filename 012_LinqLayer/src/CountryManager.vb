''' <summary>
''' The countries (valTblCountries), in id order.
''' </summary>
Public Class CountryManager
    Inherits IRefreshableList(Of Country)

    Public Sub New()
        For Each row In From x In db.valTblCountries Order By x.fldCountryID
            Add(New Country(row))
        Next
    End Sub

    Public Overrides Function AddNew() As Country
        Dim c As New Country
        Add(c)
        Return c
    End Function

    Public Overrides Sub Save()
        For Each c In Me.ToList
            Save(c)
        Next
    End Sub

    ''' <summary>
    ''' An unsaved country (id 0) is inserted; unchanged countries are skipped.
    ''' </summary>
    Public Overrides Sub Save(ByVal c As Country)
        If c.HasChanged Then
            If c.CountryID = 0 Then db.valTblCountries.InsertOnSubmit(c.CountryTable)
            SubmitChanges(db)
            c.HasChanged = False
        End If
    End Sub

    Public Overrides Sub Delete(ByVal c As Country)
        If c.CountryID <> 0 Then
            db.valTblCountries.DeleteOnSubmit(c.CountryTable)
            SubmitChanges(db)
        End If
        Remove(c)
    End Sub
End Class
