' Wraps LINQ to SQL rows for shipping methods and file types in editable objects, and manages
' shipping methods as a list backed by one data context. DeliveryMethodManager queries
' valTblShippingMethods when it is constructed and wraps each row in a DeliveryMethod. Save and
' Delete then go through that same context, so only rows loaded by the manager or created through
' AddNew are tracked for writing. DeliveryMethod raises a change flag in every setter so that Save
' can skip untouched items, while DocCategory writes straight to its row with no such flag. Both
' wrappers expose HasData, which counts rows elsewhere that refer to them.
Imports System.Linq
Imports System.Xml.Linq
Imports System.Collections.Generic
Imports System.Data.Linq

Public Class DeliveryMethod
    ''' <summary>
    ''' Starts False, so wrappers around loaded rows are not submitted until a setter runs.
    ''' </summary>
    Private _HasChanged = False
    ''' <summary>
    ''' A fresh row has ShippingMethodId 0, and Save treats 0 as not yet stored, so marking it
    ''' changed here makes Save insert it.
    ''' </summary>
    Public Sub New()
        _valTblShippingMethodsTable = New valTblShippingMethod
        Me.HasChanged = True
    End Sub
    ''' <summary>
    ''' Wraps an existing row without marking it changed.
    ''' </summary>
    Public Sub New(ByVal dm As valTblShippingMethod)
        _valTblShippingMethodsTable = dm
    End Sub
    ''' <summary>
    ''' The public field and ShippingMethodsTable both expose the same row object.
    ''' </summary>
    Public _valTblShippingMethodsTable As valTblShippingMethod
    Public Property ShippingMethodsTable As valTblShippingMethod
        Get
            Return _valTblShippingMethodsTable
        End Get
        Set(value As valTblShippingMethod)
            _valTblShippingMethodsTable = value
        End Set
    End Property
    Public Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
        Set(value As Boolean)
            _HasChanged = value
        End Set
    End Property

    ''' <summary>
    ''' Yields 0 for an unset id, and Save and Delete use 0 to mean the row has never been stored.
    ''' </summary>
    Public Property ShippingMethodId As Integer
        Get
            Return nz(_valTblShippingMethodsTable.fldShippingMethodId, 0)
        End Get
        Set(value As Integer)
            _valTblShippingMethodsTable.fldShippingMethodId = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property Description As String
        Get
            Return nz(_valTblShippingMethodsTable.fldShippingMethodDesc, "")
        End Get
        Set(value As String)
            _valTblShippingMethodsTable.fldShippingMethodDesc = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property Current As Boolean
        Get
            Return nz(_valTblShippingMethodsTable.fldCurrent, 0)
        End Get
        Set(value As Boolean)
            _valTblShippingMethodsTable.fldCurrent = value
            Me.HasChanged = True
        End Set
    End Property
    Public ReadOnly Property HasData As Boolean
        Get
            ' Checks both project columns with one argument. For id 3, the filter becomes
            ' "fldProjectCustShippingID = 3 OR fldProjectGovtShippingID = 3", and the property is
            ' True when the looked-up count exceeds 0.
            Return nz(DLookup("COUNT(fldProjectID)", "tblProject", String.Format("fldProjectCustShippingID = {0} OR fldProjectGovtShippingID = {0}", ShippingMethodId)), 0) > 0
        End Get
    End Property

End Class
''' <summary>
''' Holds the DeliveryMethod wrappers in memory and pushes their changes through its own context,
''' which is disposed with the manager.
''' </summary>
Public Class DeliveryMethodManager
    Inherits List(Of DeliveryMethod)
    Implements IDisposable, IManagerObject(Of DeliveryMethod)
    ''' <summary>
    ''' Every row this manager loads or inserts is attached to this single context, which is why
    ''' Save can just submit it after edits made through the wrappers.
    ''' </summary>
    Private db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
    Public Sub New()
        ' Setup new context (db) to connect to Offices AS400
        Dim ldm = (From x In db.valTblShippingMethods Select x).ToList
        For Each m As valTblShippingMethod In ldm
            Me.Add(New DeliveryMethod(m))
        Next
    End Sub
    ''' <summary>
    ''' True loads only rows with fldCurrent set and leaves early. False loads every row, the same
    ''' as the parameterless constructor.
    ''' </summary>
    Public Sub New(Current As Boolean)
        ' Setup new context (db) to connect to Offices AS400
        If Current Then
            Dim ldm = (From x In db.valTblShippingMethods Where x.fldCurrent = True Select x).ToList
            For Each m As valTblShippingMethod In ldm
                Me.Add(New DeliveryMethod(m))
            Next
            Exit Sub
        End If
        Dim lldm = (From x In db.valTblShippingMethods Select x).ToList
        For Each m As valTblShippingMethod In lldm
            Me.Add(New DeliveryMethod(m))
        Next

    End Sub

    ''' <summary>
    ''' The new item is in the list and flagged as changed, but nothing reaches the database until
    ''' Save runs.
    ''' </summary>
    Public Function AddNew() As DeliveryMethod Implements IManagerObject(Of DeliveryMethod).AddNew
        Dim dm As New DeliveryMethod
        Me.Add(dm)
        Return dm
    End Function
    ''' <summary>
    ''' Each changed item is submitted on its own, so one Save call may send several submits.
    ''' </summary>
    Public Sub Save() Implements IManagerObject(Of DeliveryMethod).Save
        For Each dm In Me
            Save(dm)
        Next
    End Sub
    ''' <summary>
    ''' Items with id 0 are queued for insert first. Edits to loaded rows are already tracked by the
    ''' context, so submitting is enough to write them.
    ''' </summary>
    Public Sub Save(ByVal dm As DeliveryMethod) Implements IManagerObject(Of DeliveryMethod).Save
        If dm.HasChanged Then
            If dm.ShippingMethodId = 0 Then
                db.valTblShippingMethods.InsertOnSubmit(dm.ShippingMethodsTable)
            End If
            SubmitChanges(db)
        End If
    End Sub
    ''' <summary>
    ''' Only stored rows (id above 0) are deleted from the database, but the wrapper is removed from
    ''' the list in either case.
    ''' </summary>
    Public Sub Delete(ByVal dm As DeliveryMethod) Implements IManagerObject(Of DeliveryMethod).Delete
        If dm.ShippingMethodId > 0 Then
            db.valTblShippingMethods.DeleteOnSubmit(dm.ShippingMethodsTable)
            SubmitChanges(db)
        End If
        Me.Remove(dm)
    End Sub
    Private disposedValue As Boolean = False        ' To detect redundant calls
    ''' <summary>
    ''' Disposes the context on the first explicit call only. The flag is set even when called with
    ''' disposing False.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing AndAlso db IsNot Nothing Then
                db.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
''' <summary>
''' Wraps one valTblFileType row. Getters supply defaults for unset columns, and setters write
''' directly to the row without recording a change.
''' </summary>
Public Class DocCategory
    Implements IDisposable
    Private _FileTypeTable As valTblFileType
    Public Sub New()
        FileTypeTable = New valTblFileType
    End Sub
    Public Sub New(ByVal ftTable As valTblFileType)
        FileTypeTable = ftTable
    End Sub
    Public Property FileTypeTable As valTblFileType
        Get
            Return _FileTypeTable
        End Get
        Set(ByVal value As valTblFileType)
            _FileTypeTable = value
        End Set
    End Property
    Public Property FileTypeID As Integer
        Get
            Return nz(Me.FileTypeTable.fldFileTypeID, 0)
        End Get
        Set(ByVal Value As Integer)
            Me.FileTypeTable.fldFileTypeID = Value
        End Set
    End Property
    Public Property Description As String
        Get
            Return nz(Me.FileTypeTable.fldFileTypeDescription, "")
        End Get
        Set(ByVal Value As String)
            Me.FileTypeTable.fldFileTypeDescription = Value
        End Set
    End Property
    Public Property Current As Boolean
        Get
            Return nz(Me.FileTypeTable.fldCurrent, False)
        End Get
        Set(ByVal Value As Boolean)
            Me.FileTypeTable.fldCurrent = Value
        End Set
    End Property
    Public Property FileTypeNumber As Integer
        Get
            Return nz(Me.FileTypeTable.fldFileTypeNumber, 0)
        End Get
        Set(ByVal Value As Integer)
            Me.FileTypeTable.fldFileTypeNumber = Value
        End Set
    End Property
    ''' <summary>
    ''' The month and year archive intervals are stored as separate columns, and each reads as 0
    ''' when unset.
    ''' </summary>
    Public Property ArchiveMonthInterval As Integer
        Get
            Return nz(Me.FileTypeTable.fldDocumentArchiveMonthInterval, 0)
        End Get
        Set(Value As Integer)
            Me.FileTypeTable.fldDocumentArchiveMonthInterval = Value
        End Set
    End Property
    Public Property ArchiveYearInterval As Integer
        Get
            Return nz(Me.FileTypeTable.fldDocumentArchiveYearInterval, 0)
        End Get
        Set(Value As Integer)
            Me.FileTypeTable.fldDocumentArchiveYearInterval = Value
        End Set
    End Property
    Public ReadOnly Property HasData As Boolean
        Get
            ' Counts the documents that use this file type. For FileTypeID 7, the filter is
            ' "flddocumentfiletypeid = 7", and the property is True when the count is above 0.
            Return nz(DLookup("count(flddocumentid)", "tblDocuments", "flddocumentfiletypeid = " & Me.FileTypeID), 0) > 0
        End Get
    End Property

    ''' <summary>
    ''' SortOrder and NumberSortOrder are Doubles, so a value can be placed between two existing
    ''' ones without renumbering.
    ''' </summary>
    Public Property SortOrder As Double
        Get
            Return nz(Me.FileTypeTable.SortOrder, 0)
        End Get
        Set(Value As Double)
            Me.FileTypeTable.SortOrder = Value
        End Set
    End Property
    Public Property NumberSortOrder As Double
        Get
            Return nz(Me.FileTypeTable.NumberSortOrder, 0)
        End Get
        Set(Value As Double)
            Me.FileTypeTable.NumberSortOrder = Value
        End Set
    End Property
    Public Property IsPrivate As Boolean
        Get
            Return nz(Me.FileTypeTable.IsPrivate, False)
        End Get
        Set(Value As Boolean)
            Me.FileTypeTable.IsPrivate = Value
        End Set
    End Property
    Public Property PrivateList As String
        Get
            Return nz(Me.FileTypeTable.PrivateList, "")
        End Get
        Set(Value As String)
            Me.FileTypeTable.PrivateList = Value
        End Set
    End Property
    Public Property PortalID As Nullable(Of Integer)
        Get
            Return nz(Me.FileTypeTable.PortalID, 0)
        End Get
        Set(Value As Nullable(Of Integer))
            Me.FileTypeTable.PortalID = Value
        End Set
    End Property
    Private disposedValue As Boolean = False        ' To detect redundant calls
    ''' <summary>
    ''' Only drops this object's reference to its row. No data context is involved, so nothing is
    ''' closed or written here.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' free other state (managed objects).
                If Me.FileTypeTable IsNot Nothing Then
                    FileTypeTable = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
