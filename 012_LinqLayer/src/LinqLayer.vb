' Wraps a single contact history record
Partial Public Class ContactHistory
    Inherits ManagedDTO

    ''' <summary>
    ''' Clearing the wrapped row goes through the ContactHistoryTable setter, so disposing also
    ''' marks the wrapper changed. The disposed flag is set whether or not managed disposal ran.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.ContactHistoryTable = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub


    ''' <summary>
    ''' Only the parameterless constructor sets this, so a wrapper built around a row that was
    ''' passed in never reports itself as new.
    ''' </summary>
    Private _isnew As Boolean = False
    Public ReadOnly Property IsNew As Boolean
        Get
            Return _isnew
        End Get
    End Property

    Private _ContactHistoryTable As ClientHistory
    Public Property ContactHistoryTable As ClientHistory
        Get
            Return Me._ContactHistoryTable
        End Get
        Set(value As ClientHistory)
            ' Replacing the wrapped row always marks the wrapper changed. The constructor that
            ' wraps a loaded row clears the flag again.
            Me._ContactHistoryTable = value
            Me.HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' The base-class identity is the row's ClientHistoryID, so a record that has not been inserted
    ''' yet has identity 0.
    ''' </summary>
    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return ClientHistoryID
        End Get
    End Property

    Public Property ClientHistoryID As Integer
        Get
            Return nz(ContactHistoryTable.ClientHistoryID, 0)
        End Get
        Set(value As Integer)
            ' Unlike the other setters, this one marks the wrapper changed even when the value is
            ' the same.
            ContactHistoryTable.ClientHistoryID = value
            HasChanged = True
        End Set
    End Property
    Public Property ContactID As Integer
        Get
            Return nz(ContactHistoryTable.ContactID, 0)
        End Get
        Set(value As Integer)
            ' Assigning the value the property already reports leaves HasChanged untouched, so the
            ' manager's Save skips the record.
            If ContactID <> value Then
                ContactHistoryTable.ContactID = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property EmployeeID As Integer
        Get
            Return nz(ContactHistoryTable.EmployeeID, 0)
        End Get
        Set(value As Integer)
            If EmployeeID <> value Then
                ContactHistoryTable.EmployeeID = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property [DateTime] As Date
        Get
            Return nz(ContactHistoryTable.DateTime, NullDate)
        End Get
        Set(value As Date)
            ' The compared value is whatever the getter reports for the stored DateTime, with
            ' NullDate passed as the fallback.
            If value <> [DateTime] Then
                ContactHistoryTable.DateTime = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property FormLetterID As Integer
        Get
            Return nz(ContactHistoryTable.FormLetterID, 0)
        End Get
        Set(value As Integer)
            If FormLetterID <> value Then
                ContactHistoryTable.FormLetterID = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property Emailed As Boolean
        Get
            Return nz(ContactHistoryTable.Emailed, False)
        End Get
        Set(value As Boolean)
            If Emailed <> value Then
                ContactHistoryTable.Emailed = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property Printed As Boolean
        Get
            Return nz(ContactHistoryTable.Printed, False)
        End Get
        Set(value As Boolean)
            If Printed <> value Then
                ContactHistoryTable.Printed = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Sub New()
        ' The new wrapper gets an empty row through the property setter, which also sets
        ' HasChanged, so a later Save inserts it even if no field is assigned.
        _isnew = True
        ContactHistoryTable = New ClientHistory()
    End Sub

    ''' <summary>
    ''' The setter marks the wrapper changed, so HasChanged is cleared straight after; a freshly
    ''' loaded record counts as unchanged.
    ''' </summary>
    Public Sub New(ContactHistory As ClientHistory)
        Me.ContactHistoryTable = ContactHistory
        Me.HasChanged = False
    End Sub

    Public Overrides Property DataSource As Object
        Get
            Return Me.ContactHistoryTable
        End Get
        Set(value As Object)
            ' DirectCast throws an InvalidCastException for any object that is not a
            ' ClientHistory. Going through the property setter marks the wrapper changed.
            Me.ContactHistoryTable = DirectCast(value, ClientHistory)
        End Set
    End Property

End Class


Partial Public Class ContactHistoryManager
    Inherits IRefreshableList(Of ContactHistory)

    Public Sub New()
        ' Loads every history row, highest ClientHistoryID first, each wrapped as an unchanged,
        ' non-new record.
        For Each CHistory In db.ClientHistories.OrderByDescending(Function(x) x.ClientHistoryID)
            Dim CH As New ContactHistory(CHistory)
            Add(CH)
        Next
    End Sub

    Public Sub New(chID As Integer)
        ' Loads only the rows whose ClientHistoryID equals chID, so the list is empty when there
        ' is no such row.
        For Each CHistory In db.ClientHistories.Where(Function(x) x.ClientHistoryID = chID).OrderByDescending(Function(x) x.ClientHistoryID)
            Dim CH As New ContactHistory(CHistory)
            Add(CH)
        Next
    End Sub

    Public Overrides Function AddNew() As ContactHistory
        Dim CH As New ContactHistory
        Add(CH)
        Return CH
    End Function

    Public Overrides Sub Save()
        For Each CH In Me
            If CH.HasChanged Then
                ' Save(CH) checks HasChanged again, so this check only avoids the call.
                Save(CH)
            End If
        Next
    End Sub

    Public Overrides Sub Save(ch As ContactHistory)
        If CH.HasChanged Then
            ' This is captured before SubmitChanges so the Added or Modified choice reflects the
            ' record's state before the write. For example, a wrapper from AddNew with ID 0 is
            ' queued for insert and then raises Added.
            Dim isInsert As Boolean = CH.IsNew AndAlso CH.ClientHistoryID = 0
            If CH.ClientHistoryID = 0 Then db.ClientHistories.InsertOnSubmit(CH.ContactHistoryTable)
            SubmitChanges(db)
            If isInsert Then RaiseAdded(CH) Else RaiseModified(CH)
        End If
    End Sub

    Public Overrides Sub Delete(ch As ContactHistory)
        If CH.ClientHistoryID > 0 Then
            ' Handlers are notified before the row is deleted. A record that was never saved (ID
            ' 0) is only dropped from the list.
            RaiseDeleted(CH)
            db.ClientHistories.DeleteOnSubmit(CH.ContactHistoryTable)
            SubmitChanges(db)
        End If
        Remove(CH)
    End Sub

    Public Overrides Sub RefreshItem(itemID As Integer)
        ' When no matching wrapper exists, the row is fetched and appended if it exists. Otherwise
        ' the existing wrapper is reloaded in place.
        Dim itm = FirstOrDefault(itemID)
        If itm Is Nothing Then
            Dim newitm = db.ClientHistories.FirstOrDefault(Function(x) x.ClientHistoryID = itemID)
            If newitm IsNot Nothing Then Add(New ContactHistory(newitm))
        Else
            RefreshItem(itm)
        End If
    End Sub

    Public Overrides Sub RefreshItem(itm As ContactHistory)
        ' OverwriteCurrentValues replaces any unsaved in-memory edits on the row with the database
        ' values. Clearing HasChanged then keeps Save from writing the record back.
        db.Refresh(Data.Linq.RefreshMode.OverwriteCurrentValues, itm.ContactHistoryTable)
        itm.HasChanged = False
    End Sub


End Class

''' <summary>
''' This mananges the groups of Contacts 
''' A Contact can belong to any number of groups
''' </summary>
''' <remarks></remarks>
Public Class ContactGroupManager
    Inherits List(Of ContactGroup)
    Implements IDisposable, IManagerObject(Of ContactGroup)

    ''' <summary>
    ''' Each constructor fills the list from the db field below. VB runs field initializers before
    ''' the constructor body, so db is already open here.
    ''' </summary>
    Public Sub New()
        ' Retrieve ALL Contact Groups 
        For Each CG In db.ContactGroups.OrderBy(Function(x) x.Caption)
            Dim CGM As New ContactGroup(CG)
            Add(CGM)
        Next
    End Sub

    Public Sub New(cgID As Integer)
        ' Retrieve a single Contact Group
        For Each CG In db.ContactGroups.Where(Function(x) x.ContactGroupID = cgID).OrderBy(Function(x) x.Caption)
            Dim CGM As New ContactGroup(CG)
            Add(CGM)
        Next
    End Sub

    Public Sub New(caption As String)
        ' Retrieve the Contact Groups with the given caption
        For Each CG In db.ContactGroups.Where(Function(x) x.Caption = caption).OrderBy(Function(x) x.Caption)
            Dim CGM As New ContactGroup(CG)
            Add(CGM)
        Next
    End Sub

    Public Sub New(contactID As Integer, contactTypeID As Integer, selected As Boolean)
        ' **Used in Contacts and Users**
        ' Retrieve ALL Contact Grups for the given Contact
        ' and any other group they are not in if listing not selected
        Dim cgNum = (From cgc In db.ContactGroupContacts Where cgc.ContactID = contactID AndAlso cgc.ContactTypeID = contactTypeID
                     Order By cgc.ContactGroupID Select cgc.ContactGroupID).ToList()

        ' Records every group the contact belongs to, current or not, for use in the unselected
        ' case below.
        Dim groupList As New List(Of Integer)
        For Each g In cgNum
            groupList.Add(g)
            If selected Then ' include the groups this contact is assigned to
                ' Runs one query per assigned group and skips groups that are not current. The
                ' result is ordered by group ID, not by caption. For example, a contact in current
                ' groups 7 and 3 yields group 3, then 7.
                For Each CG In db.ContactGroups.Where(Function(x) x.ContactGroupID = g AndAlso x.IsCurrent = True).OrderBy(Function(x) x.Caption)
                    Dim CGM As New ContactGroup(CG)
                    Add(CGM)
                Next
            End If
        Next
        ' Uses And, so both sides are evaluated; either way only the unselected case enters a
        ' branch. Continuing the example, selected = False returns every current group except 3
        ' and 7.
        If groupList.Count > 0 And selected = False Then ' to pick up other groups not selected
            ' LINQ to SQL translates List.Contains into an IN test, so the exclusion runs in the
            ' database.
            For Each CG In db.ContactGroups.Where(Function(x) groupList.Contains(x.ContactGroupID) = False AndAlso x.IsCurrent = True).OrderBy(Function(x) x.Caption)
                Dim CGM As New ContactGroup(CG)
                Add(CGM)
            Next
        ElseIf selected = False Then
            ' list ALL current contact groups
            For Each CG In db.ContactGroups.Where(Function(x) x.IsCurrent = True).OrderBy(Function(x) x.Caption)
                Dim CGM As New ContactGroup(CG)
                Add(CGM)
            Next
        End If
    End Sub

    Public Sub New(current As Boolean)
        ' Retrieve ALL Contact Groups with the given current status
        For Each CG In db.ContactGroups.Where(Function(x) x.IsCurrent = current).OrderBy(Function(x) x.Caption)
            Dim CGM As New ContactGroup(CG)
            Add(CGM)
        Next
    End Sub

    ''' <summary>
    ''' Each manager owns its own data context, which Dispose releases. Entities saved here must
    ''' come from this context.
    ''' </summary>
    Dim db As New LinqLayer.PelriNorDataContext(Utility.GetSQLConnectionString(120))

    Public Function AddNew() As ContactGroup Implements IManagerObject(Of ContactGroup).AddNew
        Dim CG As New ContactGroup
        Add(CG)
        Return CG
    End Function

    Public Sub Save() Implements IManagerObject(Of ContactGroup).Save
        For Each cg In Me
            If cg.HasChanged Then
                Save(cg)
            End If
        Next
    End Sub

    Public Sub Save(cg As ContactGroup) Implements IManagerObject(Of ContactGroup).Save
        If cg.HasChanged Then
            ' Only groups without an ID are queued for insert. For other changed groups,
            ' SubmitChanges writes the tracked edits of rows this context loaded.
            If cg.ContactGroupID = 0 Then db.ContactGroups.InsertOnSubmit(cg.ContactGroupsTable)
            SubmitChanges(db)
        End If
    End Sub

    Public Sub Delete(cg As ContactGroup) Implements IManagerObject(Of ContactGroup).Delete
        If cg.ContactGroupID > 0 Then
        db.ContactGroups.DeleteOnSubmit(cg.ContactGroupsTable)
        ' ExecuteCommand runs immediately, with {0} passed as a parameter, so membership rows go
        ' before SubmitChanges deletes the queued group row.
        db.ExecuteCommand("DELETE FROM ContactGroupContact WHERE ContactGroupID = {0}", cg.ContactGroupID)
        SubmitChanges(db)
        End If
        ' A group with no ID was never stored, so it is only removed from the list.
        Remove(cg)
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Each wrapped group is disposed before the list is cleared and the shared context
                ' is released.
                For Each cg In Me
                    cg.Dispose()
                Next
                Clear()
                db.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
