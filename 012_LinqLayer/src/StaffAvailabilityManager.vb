' Loads one employee's availability schedules and their exceptions through the LINQ to SQL context
' db, then tracks and persists edits to them. Each schedule's Exceptions collection is mapped back
' to its schedule, so that collection-change events can find the owner and delete removed
' exceptions from the database at once. Saving clears change flags, queues inserts and submits.
' For schedules that had no ID before the submit, it then copies the new ID onto their exceptions
' and submits again. If a submit throws, the schedule flags are set again before the exception is
' rethrown.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized

''' <summary>
''' An enumerable list of staff availability schedules along with its exceptions where each item is associated to an employee.
''' </summary>
Public Class StaffAvailabilityManager
    Inherits IRefreshableList(Of StaffAvailability)

    ''' <summary>
    ''' Keyed by collection instance; Add and Remove keep it in step with the list and with the
    ''' event subscription.
    ''' </summary>
    Private map As Dictionary(Of ObservableCollection(Of StaffAvailabilityException), StaffAvailability) = New Dictionary(Of ObservableCollection(Of StaffAvailabilityException), StaffAvailability)
#Region "Constructors"
    Private Sub New()

    End Sub
    Public Sub New(ByVal employeeID As Integer)
        Me.New()

        ' Group Join keeps schedules that have no exceptions, each with an empty Group.
        Dim grp = (From x In db.StaffAvailabilityTables
                   Group Join y In db.StaffAvailabilityExceptionsTables On x.AvailabilityID Equals y.AvailabilityID Into Group
                   Where x.EmployeeID = employeeID
                   Select Availability = x, Exceptions = Group)

        For Each grpitm In grp
            Dim availabilityitem As StaffAvailability = New StaffAvailability(grpitm.Availability)
            For Each exp In grpitm.Exceptions
                availabilityitem.Exceptions.Add(New StaffAvailabilityException(exp))
            Next
            ' Cleared after Exceptions is filled, so a freshly loaded schedule starts unmodified.
            availabilityitem.HasChanged = False
            ' Adding after the exceptions are filled means the load raises no handled collection
            ' events.
            Me.Add(availabilityitem)
        Next
    End Sub

#End Region

#Region "Properties"
    Public ReadOnly Property HasChanged As Boolean
        Get
            ' True when any schedule, or any exception of a schedule, has its HasChanged flag set.
            Return Me.Any(Function(x) IsModified(x))
        End Get
    End Property
#End Region

#Region "IRefreshableList"
    Public Overrides Function AddNew() As StaffAvailability
        Dim itm As StaffAvailability = New StaffAvailability()
        Me.Add(itm)
        Return itm
    End Function
    Public Overrides Sub Delete(ByVal itm As StaffAvailability)
        ' An ID of 0 means the row was never stored, so nothing is deleted and the item is only
        ' dropped from the list.
        If itm.AvailabilityID > 0 Then
            db.StaffAvailabilityTables.DeleteOnSubmit(itm.TableSource)
            For Each e In itm.Exceptions
                If e.ExceptionID <> 0 Then db.StaffAvailabilityExceptionsTables.DeleteOnSubmit(e.TableSource)
            Next
            db.SubmitChanges()
        End If
        ' Remove also unhooks the collection handler and the map entry.
        Me.Remove(itm)
    End Sub

    Public Overrides Sub RefreshItem(ByVal itm As StaffAvailability)
        Dim items = New List(Of Object)
        items.Add(itm.TableSource)
        For Each e In itm.Exceptions
            items.Add(e.TableSource)
        Next
        ' KeepChanges reloads database values but keeps local edits on these rows.
        db.Refresh(System.Data.Linq.RefreshMode.KeepChanges, items)
    End Sub

    Public Overrides Sub Save()
        Dim modifiedItems = (From x In Me
                             Where IsModified(x)).ToList
        If modifiedItems.Count > 0 Then
            For Each itm In modifiedItems
                CommitChanges(itm)
            Next

            ' Taken before the submit, while new schedules still have ID 0. AfterCreate then
            ' expects them to carry their generated IDs.
            Dim newItems = (From x In modifiedItems
                            Where x.AvailabilityID = 0).ToList
            Try
                db.SubmitChanges()
            Catch
                ' Only schedule flags are restored, which is enough for IsModified to report these
                ' items again on a retry.
                For Each itm In modifiedItems
                    itm.HasChanged = True
                Next
                Throw
            End Try
            AfterCreate(newItems)

        End If
    End Sub

    ''' <summary>
    ''' Same sequence as Save(), limited to one schedule; does nothing when it is unmodified.
    ''' </summary>
    Public Overrides Sub Save(ByVal itm As StaffAvailability)
        If IsModified(itm) Then
            CommitChanges(itm)
            Dim mustCreate = itm.AvailabilityID = 0
            Try
                db.SubmitChanges()
            Catch
                itm.HasChanged = True
                Throw
            End Try
            If mustCreate Then AfterCreate(New List(Of StaffAvailability) From {itm})
        End If
    End Sub

    Public Overrides Sub Add(ByVal item As StaffAvailability)
        ' Duplicates are ignored, which also keeps map.Add from failing on an already mapped
        ' collection.
        If Not Contains(item) Then
            AddHandler item.Exceptions.CollectionChanged, AddressOf ItemExceptions_CollectionChanged
            map.Add(item.Exceptions, item)
            MyBase.Add(item)
        End If
    End Sub
    Public Overrides Sub Remove(ByVal item As StaffAvailability)
        If Contains(item) Then
            RemoveHandler item.Exceptions.CollectionChanged, AddressOf ItemExceptions_CollectionChanged
            map.Remove(item.Exceptions)
            MyBase.Remove(item)
        End If
    End Sub
#End Region

#Region "Persist fx"
    Private Sub CommitChanges(ByVal itm As StaffAvailability)
        itm.HasChanged = False
        If itm.AvailabilityID = 0 Then
            db.StaffAvailabilityTables.InsertOnSubmit(itm.TableSource)
        End If

        For Each e In itm.Exceptions
            e.HasChanged = False
            If e.ExceptionID = 0 Then
                ' For a new schedule this copies 0, and AfterCreate later sets the real ID.
                e.AvailabilityID = itm.AvailabilityID
                db.StaffAvailabilityExceptionsTables.InsertOnSubmit(e.TableSource)
            End If
        Next
    End Sub

    Private Sub ItemExceptions_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
        Dim parentitm As StaffAvailability = Me.map(CType(sender, ObservableCollection(Of StaffAvailabilityException)))
        ' A schedule with ID 0 has no stored exceptions, so removals need no database work.
        If parentitm.AvailabilityID <> 0 Then
            If e.OldItems IsNot Nothing Then
                Dim deleted As Boolean = False
                For Each itm As StaffAvailabilityException In e.OldItems
                    ' An old item still in the collection, as after a Move, is kept; exceptions
                    ' with ID 0 were never stored.
                    If Not parentitm.Exceptions.Contains(itm) AndAlso itm.ExceptionID <> 0 Then
                        db.StaffAvailabilityExceptionsTables.DeleteOnSubmit(itm.TableSource)
                        deleted = True
                    End If
                Next
                If deleted Then db.SubmitChanges()
            ElseIf e.Action = NotifyCollectionChangedAction.Reset Then
                ' Only Clear raises a Reset, with no OldItems and the collection left empty, so every
                ' stored exception of the schedule is deleted.
                db.StaffAvailabilityExceptionsTables.DeleteAllOnSubmit(From x In db.StaffAvailabilityExceptionsTables
                                                                       Where x.AvailabilityID = parentitm.AvailabilityID)
                db.SubmitChanges()
            End If
        End If
    End Sub

    Private Sub AfterCreate(ByVal items As List(Of StaffAvailability))
        Dim availExceptionsHasChanges As Boolean = False

        For Each availItm In items
            ' Each schedule must have a nonzero ID by now; otherwise the method throws before any
            ' change is submitted.
            If availItm.AvailabilityID = 0 Then
                Throw New InvalidOperationException("Staff availability item has not been created yet.")
            End If
            For Each excp In availItm.Exceptions
                If excp.AvailabilityID <> 0 Then
                    ' Every exception of a newly created schedule must still be unlinked. Any
                    ' nonzero link throws.
                    Throw New InvalidOperationException("Availability exception has alread been associated to a staff availability.")
                Else
                    excp.AvailabilityID = availItm.AvailabilityID
                    availExceptionsHasChanges = True
                End If
            Next
        Next

        'Submit changes only if there were availability schedules with exceptions assigned
        If availExceptionsHasChanges Then
            db.SubmitChanges()
        End If
    End Sub

    ''' <summary>
    ''' A schedule counts as modified when its own flag or any exception's flag is set.
    ''' </summary>
    Private Function IsModified(ByVal item As StaffAvailability) As Boolean
        If item.HasChanged Then Return True

        Return item.Exceptions.Any(Function(x) x.HasChanged)
    End Function
#End Region

End Class
