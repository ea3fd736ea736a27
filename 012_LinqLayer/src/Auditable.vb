' Base for record wrappers that report field edits through the AuditableValueChanged event and
' look up their table's identity column. Subclasses supply the table name through Table.
' IdentityField then finds that name in a shared table-to-column map, which is filled from the
' database's dbo identity columns under a single lock.
Imports System.ComponentModel
Imports System.Linq.Expressions

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters
Imports Newtonsoft.Json.Serialization

Public MustInherit Class Auditable
    Inherits ManagedDTO

    Public Delegate Sub AuditableValueChangedHandler(ByVal item As IAuditable, ByVal fieldName As String, ByVal newValue As Object, ByVal oldValue As Object)

    Private _mdelegate As AuditableValueChangedHandler

    Public Custom Event AuditableValueChanged As AuditableValueChangedHandler
        AddHandler(ByVal value As AuditableValueChangedHandler)
            _mdelegate = CType([Delegate].Combine(_mdelegate, value), AuditableValueChangedHandler)
        End AddHandler
        RemoveHandler(ByVal value As AuditableValueChangedHandler)
            ' Delegate.RemoveAll drops every occurrence of the handler, so a handler added twice
            ' is gone after one RemoveHandler.
            _mdelegate = CType([Delegate].RemoveAll(_mdelegate, value), AuditableValueChangedHandler)
        End RemoveHandler
        RaiseEvent(ByVal item As IAuditable, ByVal fieldname As String, ByVal newValue As Object, ByVal oldValue As Object)
            If _mdelegate IsNot Nothing Then
                _mdelegate.Invoke(item, fieldname, newValue, oldValue)
            End If
        End RaiseEvent
    End Event

    Friend Sub RaiseAuditableValueChanged(ByVal item As IAuditable, fieldName As String, ByVal newValue As Object, ByVal oldValue As Object)
        RaiseEvent AuditableValueChanged(item, fieldName, newValue, oldValue)
    End Sub

    ''' <summary>
    ''' Empty here, which makes IdentityField return empty; subclasses return their own table name.
    ''' </summary>
    Public Overridable ReadOnly Property Table As String
        Get
            Table = String.Empty
        End Get
    End Property

    Private Shared IdentityCacheLock As New Object
    ''' <summary>
    ''' Shared by all instances; keys are table names, values their identity column. The default
    ''' string comparer makes lookups case-sensitive.
    ''' </summary>
    Private Shared IdentityCache As New Dictionary(Of String, String)
    Public Overridable ReadOnly Property IdentityField As String
        Get
            If Table.IsNullOrEmpty Then Return String.Empty

            SyncLock IdentityCacheLock
                ' If the query returned no rows the map stays empty and every later read queries
                ' again; once filled it is never refreshed, so tables created afterwards resolve
                ' to empty.
                If IdentityCache.Count = 0 Then PopulateIdentityCache()
                If IdentityCache.ContainsKey(Table) Then
                    Return IdentityCache(Table)
                Else
                    Return String.Empty
                End If
            End SyncLock
        End Get
    End Property

    Private Shared Sub PopulateIdentityCache()
        Dim sql As String = "select COLUMN_NAME, TABLE_NAME from INFORMATION_SCHEMA.COLUMNS where TABLE_SCHEMA = 'dbo' and COLUMNPROPERTY(object_id(TABLE_NAME), COLUMN_NAME, 'IsIdentity') = 1 order by TABLE_NAME"

        ' Re-checks the count under the same lock; Monitor is reentrant, so the call from
        ' IdentityField, which already holds it, does not block.
        SyncLock IdentityCacheLock
            If IdentityCache.Count = 0 Then
                Dim dt As DataTable = ScalarConnection.DTable(sql)
                For Each row As DataRow In dt.Rows
                    Dim entry = New Tuple(Of String, String)(CType(row("TABLE_NAME"), String), CType(row("COLUMN_NAME"), String))

                    If (Not entry.Item1.IsNullOrEmpty) AndAlso
                       (Not entry.Item2.IsNullOrEmpty) Then
                        ' Add throws on a repeated table name, which would leave the map partly
                        ' filled and, being non-empty, never reloaded.
                        IdentityCache.Add(entry.Item1, entry.Item2)
                    End If
                Next
                dt.Dispose()
            End If
        End SyncLock

    End Sub

End Class
