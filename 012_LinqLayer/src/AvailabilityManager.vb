''' <summary>
''' Loads availability rows into a collection of Availability wrappers, and each constructor
''' overload picks a different filter: all rows, one staff member, or any entity type and ID,
''' optionally narrowed to a begin date or range. One data context field serves the loading queries
''' and later Save, Delete and RefreshItem calls. Dispose releases that context, so it belongs after
''' those calls. Save inserts items whose AvailabilityID is 0 and raises Added or Modified, and
''' Delete raises Deleted before removing the row.
''' </summary>
Public Class AvailabilityManager : Inherits ManagerBase(Of Availability) : Implements IDisposable
    Public Enum enEntityType
        Staff = 1
        Client = 2
        Location = 3
    End Enum
    ''' <summary>
    ''' Created with the object and shared by every constructor query and every save, delete and
    ''' refresh, until Dispose releases it.
    ''' </summary>
    Private db As PelriNorDataContext = New PelriNorDataContext(Utility.GetSQLConnectionString(120))
#Region "New"
    Public Sub New()
        For Each itm As tblAvailability In (From x As tblAvailability In db.tblAvailabilities Select x)
            Add(New Availability(itm))
        Next
    End Sub
    Public Sub New(ByVal EmployeeID As Integer)
        ' Fixes the entity type to Staff, so the same ID under Client or Location is not loaded
        ' here.
        For Each itm As tblAvailability In (From x As tblAvailability In db.tblAvailabilities Where x.fldEntityTypeID = enEntityType.Staff And x.fldEntityID = EmployeeID)
            Add(New Availability(itm))
        Next
    End Sub
    Public Sub New(ByVal Entity As enEntityType, ByVal EntityID As Integer)
        For Each itm As tblAvailability In (From x As tblAvailability In db.tblAvailabilities Where x.fldEntityTypeID = Entity And x.fldEntityID = EntityID)
            Add(New Availability(itm))
        Next
    End Sub
    Public Sub New(ByVal EmployeeID As Integer, ByVal dtDate As Date)
        For Each itm As tblAvailability In (From x As tblAvailability In db.tblAvailabilities Where x.fldEntityTypeID = enEntityType.Staff And x.fldEntityID = EmployeeID)
            ' The date test runs in memory after the query, and rows with no begin value are
            ' always skipped.
            If itm.fldBegin IsNot Nothing Then
                ' Both sides are cut to their date, so a begin at 09:00 matches a dtDate at 14:00
                ' on the same day.
                If itm.fldBegin.Value.Date = dtDate.Date Then
                    Add(New Availability(itm))
                End If
            End If
        Next
    End Sub
    Public Sub New(ByVal EmployeeID As Integer, ByVal dtStart As Date, ByVal dtEnd As Date)
        For Each itm As tblAvailability In (From x As tblAvailability In db.tblAvailabilities Where x.fldEntityTypeID = enEntityType.Staff And x.fldEntityID = EmployeeID)
            If itm.fldBegin IsNot Nothing Then
                With itm.fldBegin
                    ' The begin's date must fall on or after dtStart's date.
                    If dtStart.Date <= .Value.Date Then
                        ' dtEnd is compared with the begin's date at midnight, so a begin at 17:00
                        ' on the dtEnd day is still included even when dtEnd is midnight.
                        If dtEnd >= .Value.Date Then
                            Add(New Availability(itm))
                        End If
                    End If
                End With
            End If
        Next
    End Sub
    Public Sub New(ByVal Entity As enEntityType, ByVal EntityID As Integer, ByVal dtDate As Date)
        For Each itm As tblAvailability In (From x As tblAvailability In db.tblAvailabilities Where x.fldEntityTypeID = Entity And x.fldEntityID = EntityID)
            If itm.fldBegin IsNot Nothing Then
                If itm.fldBegin.Value.Date = dtDate.Date Then
                    Add(New Availability(itm))
                End If
            End If
        Next
    End Sub
#End Region
    ''' <summary>
    ''' The new item is only added to the list, and it reaches the table when Save finds its
    ''' AvailabilityID at 0.
    ''' </summary>
    Public Overrides Function AddNew() As Availability
        Dim newAvail As Availability = New Availability
        Add(newAvail)
        Return newAvail
    End Function
    Public Overrides Sub Save()
        For Each itm As Availability In Me
            ' Each changed item is saved and submitted separately, in list order.
            If itm.HasChanged Then Save(itm)
        Next
    End Sub
    Public Overrides Sub Save(ByVal a As Availability)
        If a.HasChanged Then
            Dim IsNewItem As Boolean = False
            ' An AvailabilityID of 0 marks a row not yet inserted. IsNewItem is set here, before
            ' the submit, so the event chosen matches whether this call queued an insert.
            If a.AvailabilityID = 0 Then
                db.tblAvailabilities.InsertOnSubmit(a.AvailabilityTable)
                IsNewItem = True
            End If
            Utility.SubmitChanges(db)
            If IsNewItem Then
                RaiseAdded(a)
            Else
                RaiseModified(a)
            End If
        End If
    End Sub
    Public Overrides Sub Delete(ByVal a As Availability)
        ' Items with ID 0 were never stored, so they are only removed from the list. Otherwise
        ' Deleted is raised before the row is queued for deletion and submitted.
        If a.AvailabilityID <> 0 Then
            RaiseDeleted(a)
            db.tblAvailabilities.DeleteOnSubmit(a.AvailabilityTable)
            Utility.SubmitChanges(db)
        End If
        Remove(a)
    End Sub
    Public Overrides Sub RefreshItem(itemID As Integer)
        ' With no item for the ID in the list, the row is loaded from the table and added. If the
        ' table has none either, nothing changes.
        Dim itm = FirstOrDefault(itemID)
        If itm Is Nothing Then
            Dim In_Itm As tblAvailability = (From a In db.tblAvailabilities Where a.fldAvailabilityID = itemID).FirstOrDefault
            If In_Itm IsNot Nothing Then
                Add(New Availability(In_Itm))
            End If
        Else
            RefreshItem(itm)
        End If
    End Sub
    Public Overrides Sub RefreshItem(itm As Availability)
        ' KeepChanges reloads database values but keeps any properties already changed locally on
        ' the row.
        db.Refresh(Data.Linq.RefreshMode.KeepChanges, itm.AvailabilityTable)
    End Sub
#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' To detect redundant calls
    ' IDisposable
    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' db is set to Nothing, so any query, save, delete or refresh after Dispose throws
                ' on the missing context.
                db.Dispose() : db = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
