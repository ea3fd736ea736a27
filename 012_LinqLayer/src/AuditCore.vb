Namespace AuditCore

    ''' <summary>
    ''' What an audit trail entry (AuditData.AuditType) records.
    ''' </summary>
    Public Enum enAuditType
        Create = 1
        Update = 2
        Delete = 3
    End Enum

    ''' <summary>
    ''' Audit trail entries as read back from the AuditData table.
    ''' </summary>
    Public Class AuditHistory
        Public Property AuditItems As New List(Of AuditEntry)

        Public Class AuditEntry
            Public Property ObjectName As String
            Public Property ObjectID As Integer
            Public Property AuditType As enAuditType
            Public Property AuditedBy As Integer
            Public Property AuditDate As Date
            Public Property AuditData As XElement
        End Class
    End Class

    ''' <summary>
    ''' Reads the audit trail that Auditor and AuditData write.
    ''' </summary>
    Public Class AuditCore

        ''' <summary>
        ''' The delete entries for one table (e.g. "tblContact") dated from beginDate to endDate,
        ''' both inclusive, oldest first.
        ''' </summary>
        Public Function GetObjectDeletedItemsByAuditDate(ByVal objectName As String, ByVal beginDate As String, ByVal endDate As String) As AuditHistory
            Dim history As New AuditHistory
            Using dt = ScalarConnection.DTable("SELECT Object, ObjectID, AuditType, AuditedBy, AuditDate, AuditData FROM AuditData WHERE Object = @p0 AND AuditType = @p1 AND AuditDate >= @p2 AND AuditDate <= @p3 ORDER BY AuditDate",
                                               New SqlClient.SqlParameter("@p0", objectName), New SqlClient.SqlParameter("@p1", CInt(enAuditType.Delete)),
                                               New SqlClient.SqlParameter("@p2", Date.Parse(beginDate)), New SqlClient.SqlParameter("@p3", Date.Parse(endDate)))
                For Each row As DataRow In dt.Rows
                    history.AuditItems.Add(New AuditHistory.AuditEntry With {
                        .ObjectName = nz(row("Object"), ""),
                        .ObjectID = nz(row("ObjectID"), 0),
                        .AuditType = CType(nz(row("AuditType"), 0), enAuditType),
                        .AuditedBy = nz(row("AuditedBy"), 0),
                        .AuditDate = nz(row("AuditDate"), NullDate),
                        .AuditData = If(IsDBNull(row("AuditData")), Nothing, XElement.Parse(CStr(row("AuditData"))))})
                Next
            End Using
            Return history
        End Function
    End Class

End Namespace

Namespace Global.OTAudit

    ''' <summary>
    ''' Builds the audit trail of one SubmitChanges: beforeSubmit records updates (old and new
    ''' value of each changed column) and deletes, afterSubmit records inserts once their keys
    ''' are known, SaveAuditItems writes the entries to the AuditData table. keyExtractor says
    ''' which entity types are audited and how to read their key.
    ''' </summary>
    Public Class Auditor
        Implements IDisposable

        Private ReadOnly _appName As String
        Private ReadOnly _changeSet As System.Data.Linq.ChangeSet
        Private ReadOnly _employeeID As Integer
        Private ReadOnly _items As New List(Of LinqLayer.AuditData)
        Private _inserts As New List(Of Object)

        Public Sub New(ByVal appName As String, ByVal changeSet As System.Data.Linq.ChangeSet, ByVal employeeID As Integer, ByVal computerNameID As Integer, ByVal computerLoginNameID As Integer, ByVal runSql As Action(Of String))
            _appName = appName
            _changeSet = changeSet
            _employeeID = employeeID
        End Sub

        Public Sub beforeSubmit(ByVal db As System.Data.Linq.DataContext, ByVal keyExtractor As Dictionary(Of Type, Func(Of Object, Integer)))
            If _changeSet Is Nothing Then Exit Sub
            For Each entity In _changeSet.Updates
                If Not keyExtractor.ContainsKey(entity.GetType) Then Continue For
                Dim au = NewItem(db, entity.GetType, keyExtractor(entity.GetType)(entity), LinqLayer.AuditCore.enAuditType.Update)
                For Each m In db.GetTable(entity.GetType).GetModifiedMembers(entity)
                    au.CreateXML(m.Member.Name, Convert.ToString(m.OriginalValue), Convert.ToString(m.CurrentValue))
                Next
            Next
            For Each entity In _changeSet.Deletes
                If keyExtractor.ContainsKey(entity.GetType) Then
                    NewItem(db, entity.GetType, keyExtractor(entity.GetType)(entity), LinqLayer.AuditCore.enAuditType.Delete)
                End If
            Next
            _inserts = _changeSet.Inserts.Where(Function(x) keyExtractor.ContainsKey(x.GetType)).ToList
        End Sub

        Public Sub afterSubmit(ByVal db As System.Data.Linq.DataContext, ByVal keyExtractor As Dictionary(Of Type, Func(Of Object, Integer)))
            For Each entity In _inserts
                NewItem(db, entity.GetType, keyExtractor(entity.GetType)(entity), LinqLayer.AuditCore.enAuditType.Create)
            Next
            _inserts.Clear()
        End Sub

        ''' <summary>
        ''' One delete entry per row, keyed by keyOf.
        ''' </summary>
        Public Sub CreateDeletedTrail(Of T)(ByVal deletes As IEnumerable(Of T), ByVal entityType As Type, ByVal keyOf As Func(Of T, Integer))
            For Each row In deletes
                NewItem(Nothing, entityType, keyOf(row), LinqLayer.AuditCore.enAuditType.Delete)
            Next
        End Sub

        Public Sub SaveAuditItems()
            For Each au In _items
                au.Save()
            Next
            _items.Clear()
        End Sub

        ''' <summary>
        ''' The object name is the entity's table without its schema ("dbo.tblSchedule" gives
        ''' "tblSchedule"); without a data context it is the class name.
        ''' </summary>
        Private Function NewItem(ByVal db As System.Data.Linq.DataContext, ByVal entityType As Type, ByVal key As Integer, ByVal auditType As LinqLayer.AuditCore.enAuditType) As LinqLayer.AuditData
            Dim tableName = entityType.Name
            If db IsNot Nothing Then
                tableName = db.Mapping.GetTable(entityType).TableName
                If tableName.StartsWith("dbo.") Then tableName = tableName.Substring(4)
            End If
            Dim au As New LinqLayer.AuditData With {
                .Object = tableName, .ObjectID = key, .AuditType = auditType, .AuditedBy = _employeeID, .AuditDate = Date.Now}
            au.AuditData.SetAttributeValue("App", _appName)
            _items.Add(au)
            Return au
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _items.Clear()
            _inserts.Clear()
        End Sub
    End Class

End Namespace
