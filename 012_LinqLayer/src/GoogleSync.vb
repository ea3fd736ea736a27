' Wraps tblGoogleSync rows holding, for contacts, tasks, calendar and mail, a sync date, token,
' credential and account, plus an XML settings element. GoogleSync exposes each column as a
' property that writes through to the row and sets HasChanged. GoogleSyncManager loads one
' employee's rows into itself as GoogleSync items and pushes inserts, updates and deletes to the
' data context db on Save and Delete. An item counts as new while its Identity is 0.
' GoogleSyncSettings has no members.
Imports System.Windows.Resources
Imports System.Windows
Imports System.Security.Cryptography
Imports System.Windows.Ink
Imports System.Windows.Markup
Imports System.Xml.Xsl
Imports System.Web.HttpUtility

Public Class GoogleSyncSettings

    Public Sub New()


    End Sub


End Class

Public Class GoogleSync
    Inherits Auditable
    Implements IAuditable

    ''' <summary>
    ''' Latches the row's ID once it is seen nonzero; 0 means the record is not yet saved.
    ''' </summary>
    Private _identity As Integer = 0

    Public Sub New()
        MyBase.New()
        ' The four sync dates start at 1/1/1970 1:01:01 AM instead of the DateTime default of
        ' 1/1/0001; the other columns keep the row's defaults.
        Dim itm As New tblGoogleSync

        itm.fldCalendarSyncDate = #1/1/1970 1:01:01 AM#
        itm.fldContactSyncDate = #1/1/1970 1:01:01 AM#
        itm.fldMailSyncDate = #1/1/1970 1:01:01 AM#
        itm.fldTaskSyncDate = #1/1/1970 1:01:01 AM#

        Me.DataSource = itm
    End Sub

    ''' <summary>
    ''' Wraps an existing row, as Load does for each queried record, without setting HasChanged.
    ''' </summary>
    Public Sub New(itm As tblGoogleSync)
        Me.DataSource = itm
    End Sub

    ''' <summary>
    ''' The wrapped row; every property below reads and writes it directly, so they throw
    ''' NullReferenceException once it is Nothing, as after Dispose.
    ''' </summary>
    Public Property _GoogleSync As tblGoogleSync

    Private _id As Integer

    Public ReadOnly Property ID As Integer
        Get
            ' Keeps the last ID read in _id, so after Dispose clears the row this still returns
            ' the old value instead of failing.
            _id = If(_GoogleSync IsNot Nothing, _GoogleSync.ID, _id)
            Return _id
        End Get
    End Property

    Private _fldEmployeeID As System.Int32

    Public Property fldEmployeeID As System.Int32
        Get
            Return _GoogleSync.fldEmployeeID
        End Get
        Set(value As System.Int32)
            ' Compares against the value the wrapped row holds now, so only an assignment of a
            ' different value marks the record changed.
            ' Every property below follows this pattern.
            If value <> _GoogleSync.fldEmployeeID Then
                HasChanged = True
                _GoogleSync.fldEmployeeID = value
                _fldEmployeeID = _GoogleSync.fldEmployeeID
            End If
        End Set
    End Property

    Private _fldContactSyncDate As System.DateTime

    Public Property fldContactSyncDate As System.DateTime
        Get
            Return _GoogleSync.fldContactSyncDate
        End Get
        Set(value As System.DateTime)
            ' DateTime <> compares ticks only, so the same instant with a different Kind counts as
            ' unchanged.
            If value <> _GoogleSync.fldContactSyncDate Then
                HasChanged = True
                _GoogleSync.fldContactSyncDate = value
                _fldContactSyncDate = _GoogleSync.fldContactSyncDate
            End If
        End Set
    End Property

    Private _fldContactToken As System.String

    Public Property fldContactToken As System.String
        Get
            Return CStr(Utility.nz(_GoogleSync.fldContactToken, ""))
        End Get
        Set(value As System.String)
            ' VB string comparison treats Nothing and "" as equal, so setting "" over a
            ' Nothing value in the row does not mark a change.
            If value <> _GoogleSync.fldContactToken Then
                HasChanged = True
                _GoogleSync.fldContactToken = value
                _fldContactToken = _GoogleSync.fldContactToken
            End If
        End Set
    End Property

    Private _fldContactCredential As System.String

    Public Property fldContactCredential As System.String
        Get
            Return CStr(Utility.nz(_GoogleSync.fldContactCredential, ""))
        End Get
        Set(value As System.String)
            If value <> _GoogleSync.fldContactCredential Then
                HasChanged = True
                _GoogleSync.fldContactCredential = value
                _fldContactCredential = _GoogleSync.fldContactCredential
            End If
        End Set
    End Property

    Private _fldTaskSyncDate As System.DateTime

    Public Property fldTaskSyncDate As System.DateTime
        Get
            Return _GoogleSync.fldTaskSyncDate
        End Get
        Set(value As System.DateTime)
            If value <> _GoogleSync.fldTaskSyncDate Then
                HasChanged = True
                _GoogleSync.fldTaskSyncDate = value
                _fldTaskSyncDate = _GoogleSync.fldTaskSyncDate
            End If
        End Set
    End Property

    Private _fldTaskToken As System.String

    Public Property fldTaskToken As System.String
        Get
            Return CStr(Utility.nz(_GoogleSync.fldTaskToken, ""))
        End Get
        Set(value As System.String)
            If value <> _GoogleSync.fldTaskToken Then
                HasChanged = True
                _GoogleSync.fldTaskToken = value
                _fldTaskToken = _GoogleSync.fldTaskToken
            End If
        End Set
    End Property

    Private _fldTaskCredential As System.String

    Public Property fldTaskCredential As System.String
        Get
            Return CStr(Utility.nz(_GoogleSync.fldTaskCredential, ""))
        End Get
        Set(value As System.String)
            If value <> _GoogleSync.fldTaskCredential Then
                HasChanged = True
                _GoogleSync.fldTaskCredential = value
                _fldTaskCredential = _GoogleSync.fldTaskCredential
            End If
        End Set
    End Property

    Private _fldCalendarSyncDate As System.DateTime

    Public Property fldCalendarSyncDate As System.DateTime
        Get
            Return _GoogleSync.fldCalendarSyncDate
        End Get
        Set(value As System.DateTime)
            If value <> _GoogleSync.fldCalendarSyncDate Then
                HasChanged = True
                _GoogleSync.fldCalendarSyncDate = value
                _fldCalendarSyncDate = _GoogleSync.fldCalendarSyncDate
            End If
        End Set
    End Property

    Private _fldCalendarToken As System.String

    Public Property fldCalendarToken As System.String
        Get
            Return CStr(Utility.nz(_GoogleSync.fldCalendarToken, ""))
        End Get
        Set(value As System.String)
            If value <> _GoogleSync.fldCalendarToken Then
                HasChanged = True
                _GoogleSync.fldCalendarToken = value
                _fldCalendarToken = _GoogleSync.fldCalendarToken
            End If
        End Set
    End Property

    Private _fldCalendarCredential As System.String

    Public Property fldCalendarCredential As System.String
        Get
            Return CStr(Utility.nz(_GoogleSync.fldCalendarCredential, ""))
        End Get
        Set(value As System.String)
            If value <> _GoogleSync.fldCalendarCredential Then
                HasChanged = True
                _GoogleSync.fldCalendarCredential = value
                _fldCalendarCredential = _GoogleSync.fldCalendarCredential
            End If
        End Set
    End Property

    Private _fldMailSyncDate As System.DateTime

    Public Property fldMailSyncDate As System.DateTime
        Get
            Return _GoogleSync.fldMailSyncDate
        End Get
        Set(value As System.DateTime)
            If value <> _GoogleSync.fldMailSyncDate Then
                HasChanged = True
                _GoogleSync.fldMailSyncDate = value
                _fldMailSyncDate = _GoogleSync.fldMailSyncDate
            End If
        End Set
    End Property

    Private _fldMailToken As System.String

    Public Property fldMailToken As System.String
        Get
            Return CStr(Utility.nz(_GoogleSync.fldMailToken, ""))
        End Get
        Set(value As System.String)
            If value <> _GoogleSync.fldMailToken Then
                HasChanged = True
                _GoogleSync.fldMailToken = value
                _fldMailToken = _GoogleSync.fldMailToken
            End If
        End Set
    End Property

    Private _fldMailCredential As System.String

    Public Property fldMailCredential As System.String
        Get
            Return CStr(Utility.nz(_GoogleSync.fldMailCredential, ""))
        End Get
        Set(value As System.String)
            If value <> _GoogleSync.fldMailCredential Then
                HasChanged = True
                _GoogleSync.fldMailCredential = value
                _fldMailCredential = _GoogleSync.fldMailCredential
            End If
        End Set
    End Property

    Private _fldSettings As System.Xml.Linq.XElement

    Public Property fldSettings As System.Xml.Linq.XElement
        Get
            Return _GoogleSync.fldSettings
        End Get
        Set(value As System.Xml.Linq.XElement)
            ' No comparison here: any assignment, even of the same element, marks the record
            ' changed.
            HasChanged = True
            _GoogleSync.fldSettings = value
            _fldSettings = _GoogleSync.fldSettings
        End Set
    End Property

    Private _fldAccountContact As System.String

    Public Property fldAccountContact As System.String
        Get
            Return CStr(Utility.nz(_GoogleSync.fldAccountContact, ""))
        End Get
        Set(value As System.String)
            If value <> _GoogleSync.fldAccountContact Then
                HasChanged = True
                _GoogleSync.fldAccountContact = value
                _fldAccountContact = _GoogleSync.fldAccountContact
            End If
        End Set
    End Property

    Private _fldAccountTask As System.String

    Public Property fldAccountTask As System.String
        Get
            Return CStr(Utility.nz(_GoogleSync.fldAccountTask, ""))
        End Get
        Set(value As System.String)
            If value <> _GoogleSync.fldAccountTask Then
                HasChanged = True
                _GoogleSync.fldAccountTask = value
                _fldAccountTask = _GoogleSync.fldAccountTask
            End If
        End Set
    End Property

    Private _fldAccountCalendar As System.String

    Public Property fldAccountCalendar As System.String
        Get
            Return CStr(Utility.nz(_GoogleSync.fldAccountCalendar, ""))
        End Get
        Set(value As System.String)
            If value <> _GoogleSync.fldAccountCalendar Then
                HasChanged = True
                _GoogleSync.fldAccountCalendar = value
                _fldAccountCalendar = _GoogleSync.fldAccountCalendar
            End If
        End Set
    End Property

    Private _fldAccountMail As System.String

    Public Property fldAccountMail As System.String
        Get
            Return CStr(Utility.nz(_GoogleSync.fldAccountMail, ""))
        End Get
        Set(value As System.String)
            If value <> _GoogleSync.fldAccountMail Then
                HasChanged = True
                _GoogleSync.fldAccountMail = value
                _fldAccountMail = _GoogleSync.fldAccountMail
            End If
        End Set
    End Property

    ''' <summary>
    ''' Identity, ObjectID and ReferenceID all return the same latched row ID; Save and Delete use 0
    ''' to mean a record not yet in the database.
    ''' </summary>
    Public Overrides ReadOnly Property Identity As Int32
        Get
            Identity = ObjectID
        End Get
    End Property

    Public Property ObjectID As Int32 Implements IAuditable.ObjectID
        Get
            ' Re-reads the row only while the latch is 0, so an inserted row's ID is picked up
            ' once nonzero, and a later DataSource swap to another row does not change it.
            If _identity = 0 AndAlso Me._GoogleSync IsNot Nothing Then _identity = Me._GoogleSync.ID
            ObjectID = _identity
        End Get
        Set(value As Int32)
            ' cannot set this value in this object
        End Set
    End Property

    Public Property ReferenceID As Integer Implements IAuditable.ReferenceID
        Get
            ReferenceID = ObjectID
        End Get
        Set(value As Integer)
            ' read only
        End Set
    End Property

    Public Overrides ReadOnly Property Table() As String Implements IAuditable.Table
        Get
            ' Must match a key in the shared identity map exactly, as that lookup is
            ' case-sensitive.
            Table = "tblGoogleSync"
        End Get
    End Property

    Public Overrides Property DataSource As Object
        Get
            Return _GoogleSync
        End Get
        Set(value As Object)
            ' CType throws InvalidCastException for any other type; Nothing is accepted but leaves
            ' the property getters unusable.
            Me._GoogleSync = CType(value, tblGoogleSync)
        End Set
    End Property

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Drops the reference to the row without touching the data context; disposedValue is set
        ' even on repeated calls.
        If Not Me.disposedValue Then
            Me._GoogleSync = Nothing

        End If
        Me.disposedValue = True
    End Sub

End Class

Public Class GoogleSyncManager
    Inherits IAuditManager(Of GoogleSync)

    Sub New(employeeID As Integer)
        ' Loads at once, so a new manager already holds the employee's rows.
        Me.Load(employeeID)
    End Sub

#Region " IAuditManager "

    Public Sub Load(employeeID As Integer)

        ' client is kept so it can be invoked again to reload the same employee's rows; the lambda
        ' captures employeeID.
        client = Function()
                     ' The first load uses the context as it is. Later calls to client refresh
                     ' it first, so rows edited elsewhere are re-read.
                     If Not InitialLoad Then Me.RefreshDataContext()
                     InitialLoad = False
                     Return db.tblGoogleSyncs.Where(Function(x) x.fldEmployeeID = employeeID).Select(Function(x) New GoogleSync(x)).ToList()
                 End Function

        ' Clearing first makes a repeated Load replace the items rather than append to them.
        Me.Clear()
        Me.AddRange(client.Invoke())

    End Sub

    Public Overloads Overrides Function AddNew() As GoogleSync
        ' The new row reaches the database only through Save, which queues the insert only when
        ' HasChanged is True.
        AddNew = New GoogleSync
        Add(AddNew)
    End Function

    Public Overloads Overrides Sub Delete(itm As GoogleSync)
        ' Only saved items owned by this manager, with ManagerGuid equal to Guid, are deleted from
        ' the database; any other item is only removed from the list below.
        If itm.Identity <> 0 AndAlso itm.ManagerGuid = Me.Guid Then
            DeleteItem(itm)
            RaiseDeleted(itm)

            ' DeleteOnSubmit throws for a row the context is not tracking; the fallback deletes
            ' the context's own copy found by ID, and if none exists nothing is deleted but
            ' SubmitChanges still runs.
            Try
                db.tblGoogleSyncs.DeleteOnSubmit(itm._GoogleSync)
            Catch ex As Exception
                Dim existingitem = db.tblGoogleSyncs.FirstOrDefault(Function(x) x.ID = itm.Identity)
                If existingitem IsNot Nothing Then
                    db.tblGoogleSyncs.DeleteOnSubmit(existingitem)
                End If
            End Try

            Utility.SubmitChanges(db)
        End If
        Me.Remove(itm)
    End Sub

    Public Overloads Sub Delete(ByVal itmList As List(Of GoogleSync))
        ' Each Delete also removes the item from this manager, so itmList must not be the same
        ' list that Remove changes, or the For Each fails after the first removal.
        For Each itm As GoogleSync In itmList
            Delete(itm)
        Next
    End Sub

    Public Overrides Sub Save()
        For Each itm As GoogleSync In Me
            Save(itm)
        Next
    End Sub

    Public Overrides Sub Save(ByVal itm As GoogleSync)

        ' Unchanged items are skipped entirely, new ones included.
        If itm.HasChanged Then

            ' Example: a wrapper made by AddNew has Identity 0 and is queued for insert; one
            ' loaded with ID 7 is an update.
            Dim newRecord As Boolean = (itm.Identity = 0)

            If newRecord Then
                db.tblGoogleSyncs.InsertOnSubmit(itm._GoogleSync)
            End If

            ' Worked case: an edited row with ID 7 fails to submit; the catch fetches ID 7 from
            ' the context, copies the edits onto it, rebinds the wrapper to it and submits again.
            ' A second failure propagates, leaving HasChanged True and raising no event.
            Try
                Utility.SubmitChanges(db)
            Catch ex As Exception


                ' A failed insert has no stored row to fall back on, so the error is rethrown.
                If newRecord Then Throw ex

                Dim existingItem = db.tblGoogleSyncs.FirstOrDefault(Function(x) x.ID = itm.Identity)
                If existingItem Is Nothing Then Throw ex
                CopyEdits(itm._GoogleSync, existingItem)
                itm.DataSource = existingItem
                Utility.SubmitChanges(db)
            End Try

            ' Reset only after a successful submit, so a failed save stays pending and can be
            ' retried.
            itm.HasChanged = False

            ' newRecord was fixed before the submit, so the event matches the action taken even if
            ' Identity is now nonzero.
            If newRecord Then
                RaiseAdded(itm)
            Else
                RaiseModified(itm)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Copies every column the GoogleSync wrapper lets callers set, all but ID; a column added to
    ''' the wrapper must be added here too or its edit is lost on the retry path.
    ''' </summary>
    Private Shared Sub CopyEdits(source As tblGoogleSync, target As tblGoogleSync)
        ' The context can return the very instance the wrapper already holds, in which case there
        ' is nothing to copy and the retry resubmits the same changes.
        If source Is target Then Return
        target.fldEmployeeID = source.fldEmployeeID
        target.fldContactSyncDate = source.fldContactSyncDate
        target.fldContactToken = source.fldContactToken
        target.fldContactCredential = source.fldContactCredential
        target.fldTaskSyncDate = source.fldTaskSyncDate
        target.fldTaskToken = source.fldTaskToken
        target.fldTaskCredential = source.fldTaskCredential
        target.fldCalendarSyncDate = source.fldCalendarSyncDate
        target.fldCalendarToken = source.fldCalendarToken
        target.fldCalendarCredential = source.fldCalendarCredential
        target.fldMailSyncDate = source.fldMailSyncDate
        target.fldMailToken = source.fldMailToken
        target.fldMailCredential = source.fldMailCredential
        target.fldSettings = source.fldSettings
        target.fldAccountContact = source.fldAccountContact
        target.fldAccountTask = source.fldAccountTask
        target.fldAccountCalendar = source.fldAccountCalendar
        target.fldAccountMail = source.fldAccountMail
    End Sub

#End Region

End Class
