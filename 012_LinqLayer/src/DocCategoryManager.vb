Imports System.Data.Linq.SqlClient
Imports LinqLayer.BaseManager


''' <summary>
''' Manages a collection of DocCategory objects
''' </summary>
Public Class DocCategoryManager
    Inherits List(Of DocCategory)
    Implements IDisposable,
        IManagerObject(Of DocCategory)

#Region "Constructors"
    ''' <summary>
    ''' The same context serves Save and Delete, so it stays open until Dispose.
    ''' </summary>
    Private db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
    Public Sub New()
        For Each ft As valTblFileType In (From x In db.valTblFileTypes Order By x.SortOrder, x.fldFileTypeDescription _
                    Select x)

            Dim dc As New DocCategory(ft)

            Add(dc)
        Next
    End Sub


    ''' <summary>
    ''' Creates a new list based on filetype
    ''' </summary>
    ''' <param name="current">
    ''' could be anything given so I guess let's make it true
    ''' we could also do all but thought I would keep it to the ones we need now to decrease the list size
    ''' </param>
    Public Sub New(current As Boolean)

        ' False loads every category, current or not; it does not restrict the list to
        ' non-current ones.
        If current = True Then
            For Each ft As valTblFileType In (From x In db.valTblFileTypes Where x.fldCurrent = True Order By x.SortOrder,
                     x.fldFileTypeDescription _
                        Select x)

                Dim dc As New DocCategory(ft)

                Add(dc)
            Next

        Else

            For Each ft As valTblFileType In (From x In db.valTblFileTypes Order By x.SortOrder, x.fldFileTypeDescription _
                    Select x)

                Dim dc As New DocCategory(ft)

                Add(dc)
            Next
        End If

    End Sub

    Public Sub New(FileTypeID As Integer)

        ' Matching is exact, so an unknown ID leaves the list empty.
        For Each ft As valTblFileType In (From x In db.valTblFileTypes Where x.fldFileTypeID = FileTypeID _
                    Order By x.SortOrder, x.fldFileTypeDescription _
                    Select x)

            Dim dc As New DocCategory(ft)

            Add(dc)
        Next
    End Sub

    Public Sub New(Description As String)
        ' Exact match on description. An unmatched name gives an empty list, and duplicated
        ' descriptions give several entries.
        For Each ft As valTblFileType In (From x In db.valTblFileTypes Where x.fldFileTypeDescription = Description _
                    Order By x.SortOrder, x.fldFileTypeDescription _
                    Select x)

            Dim dc As New DocCategory(ft)

            Add(dc)
        Next
    End Sub

    Public Sub New(current As Boolean, employeeID As Integer)

        ' Unlike New(current), current is matched exactly here, so passing False returns only
        ' non-current categories rather than all of them.
        For Each ft As valTblFileType In (From x In db.valTblFileTypes Where x.fldCurrent = current Order By x.SortOrder,
                    x.fldFileTypeDescription _
                    Select x)

            If ft.IsPrivate IsNot Nothing Then

                If ft.IsPrivate AndAlso ft.PrivateList IsNot Nothing AndAlso ft.PrivateList <> "" Then
                    ' A category is skipped only when IsPrivate is True, PrivateList is
                    ' non-empty and employeeID is not among its delimited IDs. Categories with
                    ' IsPrivate False or Nothing, or with an empty or Nothing PrivateList, are
                    ' kept for every employee.
                    If (ft.IsPrivate IsNot Nothing AndAlso Not ft.IsPrivate) OrElse Not Utility.GetIntListFromDelimitedString(ft.PrivateList).Contains(employeeID) OrElse ft.IsPrivate Is Nothing Then
                        Continue For
                    End If
                End If
            End If

            Dim dc As New DocCategory(ft)

            Add(dc)
        Next

    End Sub

    ''' <summary>
    ''' Year and ProjectID are applied as filters only when they are not 0. ContactID is always
    ''' matched, so a ContactID of 0 only finds documents stored with company 0.
    ''' </summary>
    Public Sub New(ContactID As Integer, ProjectID As Integer, Year As Integer)
        'yeah overloaded ugly code but no time right now to optimize easily
        'any empty values passed in are just 0 not nothing
        'only adds unique items to the list - so this can be used for a unique list of filtered categories
        If Year = 0 Then

            If ProjectID = 0 Then
                For Each j In (From c In db.valTblFileTypes Join d In db.tblDocuments _
                               On c.fldFileTypeID Equals d.fldDocumentFileTypeID _
                               Where d.fldDocumentCompanyID = ContactID _
                               Order By c.fldFileTypeDescription _
                               Select c, d)
                    If j.c IsNot Nothing Then
                        'this seems to control the adding of duplicate document categories
                        Dim dc As New DocCategory(j.c)
                        ' The join yields one row per document, so a category used by five
                        ' documents arrives five times. Only the first is kept, which makes
                        ' the list unique by FileTypeID and ordered by description, not by
                        ' SortOrder.
                        If (From itm In Me Where itm.FileTypeID = dc.FileTypeID).Count = 0 Then
                            Add(dc)
                        End If
                    End If
                Next

            Else

                For Each j In (From c In db.valTblFileTypes Join d In db.tblDocuments _
                               On c.fldFileTypeID Equals d.fldDocumentFileTypeID _
                               Where d.fldDocumentCompanyID = ContactID And
                               d.fldDocumentProjectID = ProjectID _
                               Order By c.fldFileTypeDescription _
                               Select c, d)
                    If j.c IsNot Nothing Then
                        'this seems to control the adding of duplicate document categories
                        Dim dc As New DocCategory(j.c)
                        If (From itm In Me Where itm.FileTypeID = dc.FileTypeID).Count = 0 Then
                            Add(dc)
                        End If
                    End If
                Next

            End If
        Else
            'has year
            If ProjectID = 0 Then

                For Each j In (From c In db.valTblFileTypes Join d In db.tblDocuments _
                               On c.fldFileTypeID Equals d.fldDocumentFileTypeID _
                               Where d.fldDocumentCompanyID = ContactID And
                               d.fldDocumentYear = Year _
                               Order By c.fldFileTypeDescription _
                               Select c, d)
                    If j.c IsNot Nothing Then
                        'this seems to control the adding of duplicate document categories
                        Dim dc As New DocCategory(j.c)
                        If (From itm In Me Where itm.FileTypeID = dc.FileTypeID).Count = 0 Then
                            Add(dc)
                        End If
                    End If
                Next

            Else

                For Each j In (From c In db.valTblFileTypes Join d In db.tblDocuments _
                               On c.fldFileTypeID Equals d.fldDocumentFileTypeID _
                               Where d.fldDocumentCompanyID = ContactID And
                               d.fldDocumentProjectID = ProjectID And
                               d.fldDocumentYear = Year _
                               Order By c.fldFileTypeDescription _
                               Select c, d)
                    If j.c IsNot Nothing Then
                        'this seems to control the adding of duplicate document categories
                        Dim dc As New DocCategory(j.c)
                        If (From itm In Me Where itm.FileTypeID = dc.FileTypeID).Count = 0 Then
                            Add(dc)
                        End If
                    End If
                Next

            End If

        End If

    End Sub

    ''' <summary>
    ''' Unlike the constructor above, 0 is not a wildcard here. Every argument is matched
    ''' exactly, so Year 0 only finds documents stored with year 0.
    ''' </summary>
    Public Sub New(ContactID As Integer, FileName As String, Year As Integer, ProjectID As Integer, EmployeeID As Integer)
        ' FileName is matched as a case-insensitive substring, so an empty FileName matches
        ' every file name. Distinct collapses the one-row-per-document join to one row per
        ' category.
        Dim catList As IQueryable(Of valTblFileType) = (From c In db.valTblFileTypes Join d In db.tblDocuments _
                     On c.fldFileTypeID Equals d.fldDocumentFileTypeID _
                     Where d.fldDocumentCompanyID = ContactID And
                     d.fldDocumentYear = Year And
                     d.fldDocumentProjectID = ProjectID And
                     d.fldDocumentStaffID = EmployeeID And
                     d.fldDocumentFileName.ToLower.Contains(FileName.ToLower) _
                     Order By c.fldFileTypeDescription _
                     Select c).Distinct

        For Each ft As valTblFileType In catList
            If ft IsNot Nothing Then
                Add(New DocCategory(ft))
            End If
        Next

    End Sub
#End Region

    ''' <summary>
    ''' Add and return a new instance of the type of object this container holds
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>This will automatically add the new DocCategory object to the current 
    ''' instance</remarks>
    Public Function AddNew() As DocCategory Implements IManagerObject(Of DocCategory).AddNew
        ' This item is inserted by Save only while its FileTypeID is still 0.
        Dim ft As New DocCategory
        Add(ft)
        Return ft
    End Function

    ''' <summary>
    ''' Save all current objects in list to the data context. Then submit changes.
    ''' </summary>

    Public Sub Save() Implements IManagerObject(Of DocCategory).Save
        For Each ft As DocCategory In Me
            ' A FileTypeID of 0 marks a category that is not yet in the database, so only
            ' those are queued for insert.
            If ft.FileTypeID = 0 Then
                db.valTblFileTypes.InsertOnSubmit(ft.FileTypeTable)
            End If
            ' Changes are submitted once per item, so an empty list submits nothing at all.
            Utility.SubmitChanges(db)
        Next

    End Sub

    Public Sub Save(dc As DocCategory) Implements IManagerObject(Of DocCategory).Save
        If dc.FileTypeID = 0 Then
            db.valTblFileTypes.InsertOnSubmit(dc.FileTypeTable)
        End If

        Utility.SubmitChanges(db)
    End Sub

    Public Sub Delete(dc As DocCategory) Implements IManagerObject(Of DocCategory).Delete

        ' Only a category already stored, with a nonzero FileTypeID, is deleted from the
        ' database. The item is removed from this list either way.
        If dc.FileTypeID <> 0 Then
            db.valTblFileTypes.DeleteOnSubmit(dc.FileTypeTable)
            Utility.SubmitChanges(db)

        End If

        'not in DB yet so no need to delete
        Remove(dc)

    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Dim disposeObj As Object

                disposeObj = Me.LastOrDefault
                ' Items are disposed before Clear so none is left undisposed. db is disposed
                ' afterwards, so this manager cannot load or save once disposed.
                For Each d As DocCategory In Me
                    d.Dispose()
                Next
                Me.Clear()

                db.Dispose()

                If disposeObj Is Nothing Then
                    disposeObj = db
                End If
            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

End Class
