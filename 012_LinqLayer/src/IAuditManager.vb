' Keeps an audit trail for items held in an auditable list. Each item's value-change event is
' wired up when it is added and unwired when it is removed. Field changes build up in one pending
' AuditData per item. SaveAudit writes that record and drops it. Deleting an item, or calling
' CreateDeletedTrail with a table and ID, writes a delete record straight away. For tables without
' a fixed mapping, the related contact value is found through schema lookups that are cached per
' table.
Imports System.xml
Imports System.xml.linq
Imports System.Globalization


Public MustInherit Class IAuditManager(Of T As Auditable)
    Inherits IRefreshableList(Of T)
    ''' <summary>
    ''' Shared fields in a generic class exist once per constructed type, so every manager with the
    ''' same T shares these caches. Managers with a different T have their own. A table stays cached
    ''' even when its lookup returned an empty name.
    ''' </summary>
    Private Shared _contactCache As Dictionary(Of String, String) = New Dictionary(Of String, String)()
    Private Shared _identityCache As Dictionary(Of String, String) = New Dictionary(Of String, String)()
    ''' <summary>
    ''' Guards both caches together, so the check-then-add sequences below run as one step.
    ''' </summary>
    Private Shared cacheLock As Object = New Object()
    ''' <summary>
    ''' A single delegate instance is kept so that RemoveHandler gets the same delegate AddHandler
    ''' used. A fresh delegate would not detach the handler.
    ''' </summary>
    Private Handler As Auditable.AuditableValueChangedHandler = New Auditable.AuditableValueChangedHandler(AddressOf IAuditable_AuditableValueChanged)
    ''' <summary>
    ''' Holds the pending audit record for each item. An entry lives from the first recorded change
    ''' until SaveAudit, a delete, or Dispose removes it.
    ''' </summary>
    Private ChangeList As New Dictionary(Of IAuditable, AuditData)

    ''' <summary>
    ''' While False, value changes are ignored and nothing is added to ChangeList. Deletes are still
    ''' audited.
    ''' </summary>
    Private _AuditChanges As Boolean = True
    Friend Property AuditChanges As Boolean
        Get
            Return _AuditChanges
        End Get
        Set(ByVal value As Boolean)
            _AuditChanges = value
        End Set
    End Property
    Public MustOverride Overrides Function AddNew() As T
    Public MustOverride Overrides Sub Delete(ByVal itm As T)
    Public MustOverride Overrides Sub Save()
    Public MustOverride Overrides Sub Save(ByVal itm As T)
    Sub SetHandler(ByVal item As Auditable)
        AddHandler item.AuditableValueChanged, Handler

    End Sub
    Sub DestroyHandler(ByVal item As Auditable)
        RemoveHandler item.AuditableValueChanged, Handler

    End Sub
    Overloads Sub Add(ByVal itm As T)
        SetHandler(itm)
        MyBase.Add(itm)
    End Sub
    Overloads Sub AddRange(ByVal items As IEnumerable(Of T))
        For Each itm In items
            Add(itm)
        Next
    End Sub
    Overloads Sub Remove(ByVal itm As T)
        DestroyHandler(itm)
        MyBase.Remove(itm)
    End Sub
    Overloads Sub Remove(ByVal index As Integer)
        ' The item is read before removal because the index would point at a different element
        ' afterwards.
        Dim item = Me(index)
        DestroyHandler(item)
        MyBase.Remove(item)
    End Sub
    Overloads Sub Clear()
        ' Handlers are detached before MyBase.Clear, since the items can no longer be enumerated
        ' once the list is empty.
        For Each itm In Me
            DestroyHandler(itm)
        Next
        MyBase.Clear()
    End Sub
    Private Sub IAuditable_AuditableItemDeleted(ByVal item As IAuditable)
        ' Reusing the pending record means field changes made before the delete are saved in the
        ' same delete entry. The entry is removed after saving so a later SaveAudit does not write
        ' it again.
        Dim au = GetAuditItem(item)
        au.Object = item.Table
        au.ObjectID = item.ObjectID
        au.AuditType = auditcore.enAuditType.Delete
        au.AuditedBy = GetEmployeeID
        au.AuditDate = Date.Now()
        au.CreateXML("ReferenceID", item.ReferenceID, 0)
        au.CreateXML("DeletedBy", GetEmployeeID, GetEmployeeID)
        au.CreateXML("DeletedDate", Date.Now.ToString, Date.Now.ToString)
        au.Save()
        ChangeList.Remove(item)

    End Sub
    Private Sub IAuditable_AuditableValueChanged(ByVal item As IAuditable, ByVal fieldName As String, ByVal newValue As Object, ByVal oldValue As Object)
        If AuditChanges = False Then Exit Sub
        ' A change is skipped when both values are Nothing, or when both are present and compare
        ' equal. The comparison is late-bound, so 5 and 5 count as equal. A change from Nothing to
        ' a value, or the reverse, is recorded.
        If newValue Is Nothing And oldValue Is Nothing Then Exit Sub
        If newValue IsNot Nothing AndAlso oldValue IsNot Nothing AndAlso newValue = oldValue Then Exit Sub
        Dim au As AuditData = GetAuditItem(item)

        ' An ObjectID of 0 means the item has not been stored yet, so the record is typed as
        ' Create.
        If item.ObjectID = 0 Then
            au.AuditType = auditcore.enAuditType.Create
        Else
            au.AuditType = auditcore.enAuditType.Update
        End If
        au.Object = item.Table
        au.ObjectID = item.ObjectID
        au.AuditedBy = GetEmployeeID
        au.AuditDate = Date.Now
        Dim changedField As XElement = Nothing
        ' Looks for an existing f element whose n attribute names this field, so each field
        ' appears only once per record.
        For Each e In au.AuditData.Elements
            If e.Name = XName.Get("f") AndAlso e.Attribute(XName.Get("n")).Value = fieldName Then
                changedField = e
                Exit For
            End If
        Next
        If changedField Is Nothing Then
            changedField = New XElement(XName.Get("f"))
            changedField.Add(New XAttribute(XName.Get("n"), fieldName))
            changedField.Add(New XElement(XName.Get("o"), nz(oldValue, "NULL")))
            changedField.Add(New XElement(XName.Get("n"), nz(newValue, "NULL")))
            au.AuditData.Add(changedField)
        Else
            ' The first old value (o) is kept and only the new value (n) is overwritten. For
            ' example, A→B then B→C yields o=A, n=C.
            changedField.Element(XName.Get("n")).SetValue(nz(newValue, "NULL"))

        End If

    End Sub
    ''' <summary>
    ''' Builds and saves a delete record for a row known only by table name and ID. Before the row
    ''' is gone, it captures the row's contact or parent ID.
    ''' </summary>
    Sub CreateDeletedTrail(ByVal ObjectID As String, ByVal Table As String)
        Dim au As New AuditData
        au.ObjectID = ObjectID
        au.Object = Table
        au.AuditType = auditcore.enAuditType.Delete
        au.AuditedBy = GetEmployeeID
        au.AuditDate = Date.Now

        Select Case Table
            Case "tblSchedule"
                ' SqlIdLiteral throws on a non-numeric ObjectID. In these fixed cases that
                ' exception is not caught.
                au.CreateXML("ContactID", DLookup("fldScheduleContactID", "tblSchedule", "fldScheduleID = " & SqlIdLiteral(ObjectID)), 0)
            Case "tblInvoice"
                au.CreateXML("ContactID", DLookup("fldInvoiceContactID", "tblInvoice", "fldInvoiceID = " & SqlIdLiteral(ObjectID)), 0)
            Case "tblPayment"
                au.CreateXML("ContactID", DLookup("fldPaymentContactID", "tblPayment", "fldPaymentID = " & SqlIdLiteral(ObjectID)), 0)
            Case "tblTimeCard"
                au.CreateXML("ContactID", DLookup("fldTimeCardContactID", "tblTimeCard", "fldTimeCardID = " & SqlIdLiteral(ObjectID)), 0)
            Case "InvoiceLineItems"
                au.CreateXML("InvoiceID", DLookup("InvoiceID", "InvoiceLineItems", "LineItemID = " & SqlIdLiteral(ObjectID)), 0)
            Case Else
                Dim contactCol As String = Nothing
                Dim identity As String = Nothing
                SyncLock cacheLock
                    If Not _contactCache.ContainsKey(Table) Then
                        _contactCache.Add(Table, GetContactColumn(Table))
                    End If
                    If Not _identityCache.ContainsKey(Table) Then
                        _identityCache.Add(Table, GetIdentity(Table))
                    End If
                    contactCol = _contactCache(Table)
                    identity = _identityCache(Table)
                End SyncLock
                Try
                    ' The lookup runs only when both a contact-like column and an identity column
                    ' were found. Any lookup failure is swallowed, and the record is saved without
                    ' the contact entry.
                    If Not contactCol.IsNullOrEmpty AndAlso Not identity.IsNullOrEmpty Then
                        au.CreateXML(contactCol, DLookup(contactCol, QuoteName(Table), String.Format("{0} = {1}", QuoteName(identity), SqlIdLiteral(ObjectID))), 0)
                    End If
                Catch ex As Exception

                End Try
        End Select
        au.CreateXML("DeletedBy", GetEmployeeID, GetEmployeeID)
        au.CreateXML("DeletedDate", Date.Now.ToString, Date.Now.ToString)
        au.Save()
    End Sub
    Private Function GetIdentity(ByVal table As String) As String
        ' Finds the identity column of a table by name through sys.columns. Single quotes are
        ' doubled so the name stays inside the string literal.
        Return RunScalar(String.Format("select name from sys.columns as c where c.is_identity=1 and object_id=(select object_id from sys.tables where name='{0}')", If(table, String.Empty).Replace("'", "''")))
    End Function
    Private Function GetContactColumn(ByVal table As String) As String
        Dim result As String = String.Empty
        ' Fetches at most one row only to read the column schema. It picks the first column whose
        ' lowercase name contains "contactid", so "fldScheduleContactID" matches. It returns an
        ' empty string when no column matches.
        For Each col As DataColumn In DTable(String.Format("SELECT TOP 1 * FROM {0}", QuoteName(table))).Columns
            If col.ColumnName.ToLower.Contains("contactid") Then
                result = col.ColumnName
                Exit For
            End If
        Next
        Return result

    End Function
    Private Shared Function QuoteName(ByVal name As String) As String
        ' Bracket-quotes an identifier and doubles any closing bracket. For example, a]b becomes
        ' [a]]b].
        Return "[" & If(name, String.Empty).Replace("]", "]]") & "]"
    End Function
    Private Shared Function SqlIdLiteral(ByVal value As String) As String
        ' Parsing as Long and printing it again yields a bare integer literal. For example, "
        ' 0042" becomes "42" and "-7" stays "-7", while "12a" throws FormatException.
        Return Long.Parse(value, NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function
    Private Function GetAuditItem(ByVal item As IAuditable) As AuditData
        Dim au As AuditData = Nothing
        If ChangeList.ContainsKey(item) Then
            au = ChangeList.Item(item)
        Else
            au = New AuditData
            ChangeList.Add(item, au)
        End If
        Return au
    End Function

    Sub SaveAudit(ByVal item As IAuditable)
        If ChangeList.ContainsKey(item) Then
            Dim au = GetAuditItem(item)
            ' An item created while unsaved has ObjectID 0 in its pending record. Once the item
            ' has been stored, its new ID is copied in before saving. The AuditType stays Create.
            If au.ObjectID = 0 Then
                au.ObjectID = item.ObjectID
            End If
            au.Save()
            ChangeList.Remove(item)
        End If

    End Sub

    Public Sub DeleteItem(ByVal item As IAuditable)
        Call IAuditable_AuditableItemDeleted(item)

    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Pending records that were never saved are discarded here, not written.
        ChangeList.Clear()
        MyBase.Dispose(disposing)
    End Sub
End Class
