' Keeps a list of CustomReports wrappers backed by one LINQ to SQL data context, created with the
' object. LoadQuery compiles and runs a query with deferred loading off, then merges the rows into
' the list by CustomReportID. Save and Delete submit through that same context. Dispose disposes
' every item and the context, so the manager is unusable afterwards.
Imports System.Data.Linq

Public Class CustomReportsManager
    Inherits List(Of CustomReports)
    Implements IDisposable

    Private db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
    Private disposedValue As Boolean = False
    ''' <summary>
    ''' Returns only the reports this call loaded, while the list keeps everything loaded so far. If
    ''' the list holds ID 5 and the query yields 5 and 7, item 5 gets the new row, 7 is added, and
    ''' both are returned.
    ''' </summary>
    Function LoadQuery(query As Expressions.Expression(Of Func(Of PelriNorDataContext, IQueryable(Of ReportsCustom))), Optional applyAfterCompile As Func(Of IQueryable(Of ReportsCustom), IQueryable(Of ReportsCustom)) = Nothing, Optional ByVal options As System.Data.Linq.DataLoadOptions = Nothing) As IList(Of CustomReports)

        ' An identity function lets the loop below apply the post-compile step unconditionally.
        If applyAfterCompile Is Nothing Then
            applyAfterCompile = Function(x) x
        End If

        ' LINQ to SQL rejects these settings once the context has run a query; the empty Catch
        ' then keeps the earlier settings.
        Try
            If db.DeferredLoadingEnabled = True Then
                db.DeferredLoadingEnabled = False
            End If

            If options IsNot Nothing Then
                db.LoadOptions = options
            End If
        Catch ex As Exception
        End Try

        Dim q As Func(Of PelriNorDataContext, IQueryable(Of ReportsCustom)) = System.Data.Linq.CompiledQuery.Compile(query)

        Dim LoadedObjects As New List(Of CustomReports)
        For Each i In applyAfterCompile(q(db))
            ' Matching on CustomReportID stops repeated loads from adding duplicate wrappers.
            If Not Any(Function(x) x.CustomReportID = i.CustomReportID) Then
                Dim newItem = New CustomReports(i)
                LoadedObjects.Add(newItem)
                Add(newItem)
            Else
                Dim itm = First(Function(x) x.CustomReportID = i.CustomReportID)
                itm.ReportsCustomTable = i
                LoadedObjects.Add(itm)
            End If
        Next

        Return LoadedObjects

    End Function

    Public Sub New()
    End Sub

    Public Sub New(Group As ReportManager.Group)
        LoadQuery(Function(x) x.ReportsCustoms.Where(Function(y) y.ReportType = Group))
    End Sub

    Public Function AddNew() As CustomReports
        Dim newCustomReports As New CustomReports()
        Add(newCustomReports)

        Return newCustomReports

    End Function

    Public Sub Save()

        For Each i In Me
            If i.HasChanged Then
                Save(i)
            End If
        Next
    End Sub

    Public Sub Save(itm As CustomReports)
        itm.SaveAutomationSettings()

        If itm.HasChanged = True Then
            ' An ID of 0 marks a report never saved, so its row is queued for insert; other
            ' changes are submitted as tracked updates.
            If itm.CustomReportID = 0 Then
                db.ReportsCustoms.InsertOnSubmit(itm.ReportsCustomTable)
            End If

            Utility.SubmitChanges(db)

        End If

    End Sub

    Public Sub Delete(itm As CustomReports)


        ' Reports never saved have no row, so they are only removed from the list.
        If itm.CustomReportID > 0 Then
            db.ReportsCustoms.DeleteOnSubmit(itm.ReportsCustomTable)
            Utility.SubmitChanges(db)
        End If

        Me.Remove(itm)

    End Sub

    Public Overloads Sub Clear()

        ' Items are disposed before the list is emptied.
        For Each i In Me
            i.Dispose()
        Next

        MyBase.Clear()
    End Sub

    'IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                For Each i In Me
                    i.Dispose()
                Next

                Clear()
                db.Dispose()
                db = Nothing
            End If

        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
