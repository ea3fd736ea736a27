' Wraps one valtblTaxRegions row and turns null columns into defaults, while TaxRegionManager
' keeps a list of these wrappers on the shared data context `db`. A wrapper from the parameterless
' constructor is marked new, and its RegionID reads 0 until an insert fills it. The manager's Save
' inserts items with RegionID 0 and submits, then raises Added for new inserts and Modified for
' everything else. Delete submits right away for stored rows. Refresh rebuilds the whole list,
' while RefreshItem reloads or adds a single region.
Partial Public Class TaxRegion
    Inherits ManagedDTO
    Private _TaxRegionTable As valtblTaxRegions
    ''' <summary>
    ''' True only for wrappers made by the parameterless constructor; Save uses it to decide whether
    ''' to raise Added or Modified.
    ''' </summary>
    Private _isnew As Boolean = False

    Public Sub New()
        _isnew = True
        TaxRegionTable = New valtblTaxRegions()
    End Sub

    Public Sub New(ByVal ftTable As valtblTaxRegions)
        TaxRegionTable = ftTable
    End Sub

    Public Overrides Property DataSource As Object
        Get
            Return TaxRegionTable
        End Get
        Set(value As Object)
            TaxRegionTable = value
        End Set
    End Property

    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return RegionID
        End Get
    End Property

    Public ReadOnly Property IsNew() As Boolean
        Get
            Return _isnew
        End Get
    End Property

    Public Property TaxRegionTable() As valtblTaxRegions
        Get
            Return _TaxRegionTable
        End Get
        Set(ByVal value As valtblTaxRegions)
            _TaxRegionTable = value
        End Set
    End Property

    Public Property RegionID() As Integer
        Get
            ' A null region ID reads as 0, and the manager treats 0 as a region that has not been
            ' inserted yet.
            Return Utility.nz(TaxRegionTable.fldRegionID, 0)
        End Get
        Set(ByVal value As Integer)
            TaxRegionTable.fldRegionID = value
        End Set
    End Property

    Public Property RegionDescription() As String
        Get
            ' A null description reads as "New Tax Region", so an unsaved region has a usable
            ' label in lists.
            Return Utility.nz(TaxRegionTable.fldRegionDesc, "New Tax Region")
        End Get
        Set(ByVal value As String)
            TaxRegionTable.fldRegionDesc = value
        End Set
    End Property

    Public Property PrimarySalesTax() As Single
        Get
            Return Utility.nz(TaxRegionTable.fldPrimarySalesTax, 0R)
        End Get
        Set(ByVal value As Single)
            TaxRegionTable.fldPrimarySalesTax = value
        End Set
    End Property

    Public Property UseSecondaryTax() As Boolean
        Get
            Return Utility.nz(TaxRegionTable.fldUseSecondaryTax, False)
        End Get
        Set(ByVal value As Boolean)
            TaxRegionTable.fldUseSecondaryTax = value
        End Set
    End Property

    Public Property SecondarySalesTax() As Single
        Get
            Return Utility.nz(TaxRegionTable.fldSecondarySalesTax, 0R)
        End Get
        Set(ByVal value As Single)
            TaxRegionTable.fldSecondarySalesTax = value
        End Set
    End Property

    Public Property QBPrimaryTaxRef() As String
        Get
            Return Utility.nz(TaxRegionTable.QBPrimaryTaxRegionRef, "")
        End Get
        Set(value As String)
            ' The row is assigned only when the value really differs, after null has been read as
            ' "".
            If QBPrimaryTaxRef <> value Then
                TaxRegionTable.QBPrimaryTaxRegionRef = value
            End If
        End Set
    End Property

    Public Property QBSecondaryTaxRef() As String
        Get
            Return Utility.nz(TaxRegionTable.QBSecondaryTaxRegionRef, "")
        End Get
        Set(value As String)
            If QBSecondaryTaxRef <> value Then
                TaxRegionTable.QBSecondaryTaxRegionRef = value
            End If
        End Set
    End Property

    Public Property QBOId() As String
        Get
            Return Utility.nz(TaxRegionTable.QBOId, String.Empty)
        End Get
        Set(ByVal value As String)
            TaxRegionTable.QBOId = value
            ' Setting QBOId always sets the inherited HasChanged flag, even when the value is the
            ' same.
            HasChanged = True
        End Set
    End Property

#Region "IDisposable Support"

    ' IDisposable
    Protected Overloads Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                _TaxRegionTable = Nothing
                ' Both the field and the property point to the same storage, so this assignment
                ' repeats the one on the line before it.
                TaxRegionTable = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

#End Region

End Class

Public Class TaxRegionManager
    Inherits IRefreshableList(Of TaxRegion)

    Sub New()

        ' The list is sorted by description; a null description sorts as null, not as the "New Tax
        ' Region" default.
        For Each trt In db.valtblTaxRegions.OrderBy(Function(x) x.fldRegionDesc)
            Add(New TaxRegion(trt))
        Next
    End Sub

    Sub New(ByVal taxRegionCode As Integer)
        ' Filters on one region ID, so the list holds at most the rows with that ID.
        For Each trt In db.valtblTaxRegions.Where(Function(x) x.fldRegionID = taxRegionCode).OrderBy(Function(x) x.fldRegionDesc)
            Add(New TaxRegion(trt))
        Next
    End Sub


    Public Overrides Function AddNew() As TaxRegion
        Dim rtm_new As New TaxRegion()
        Add(rtm_new)
        Return rtm_new
    End Function

    Public Overrides Sub Delete(ByVal itm As TaxRegion)

        ' A region with RegionID 0 was never inserted, so it is only removed from the list.
        If itm.RegionID <> 0 Then
            RaiseDeleted(itm)
            db.valtblTaxRegions.DeleteOnSubmit(itm.TaxRegionTable)
            Utility.SubmitChanges(db)
            Remove(itm)
        Else
            Remove(itm)
        End If

    End Sub

    Public Overrides Sub Save()

        ' Each item goes through Save(itm), so every item causes its own submit and its own Added
        ' or Modified event.
        For Each ft In Me
            Save(ft)
        Next

    End Sub

    Public Overrides Sub Save(ByVal itm As TaxRegion)
        Dim inserted As Boolean = itm.RegionID = 0
        If inserted Then
            db.valtblTaxRegions.InsertOnSubmit(itm.TaxRegionTable)
        End If
        Utility.SubmitChanges(db)

        ' IsNew is set only by the parameterless constructor and never cleared, so Added is raised
        ' only when this save inserted the row.
        If itm.IsNew AndAlso inserted Then
            RaiseAdded(itm)
        Else
            RaiseModified(itm)
        End If
    End Sub

    ''' <summary>
    ''' Clears the list and reloads every region ordered by description. With Reload set, the rows
    ''' are first re-read with KeepChanges, which keeps local edits. Listeners are told once,
    ''' through ListRefreshed, after the list has been rebuilt.
    ''' </summary>
    Overloads Sub Refresh(ByVal Current As Boolean, Optional ByVal Reload As Boolean = False)
        Clear()
        If Reload Then db.Refresh(System.Data.Linq.RefreshMode.KeepChanges, db.valtblTaxRegions)
        For Each trt In db.valtblTaxRegions.OrderBy(Function(x) x.fldRegionDesc)
            Add(New TaxRegion(trt))
        Next
        RaiseListRefreshed(Me.GetType)
    End Sub

    Overrides Sub RefreshItem(itemID As Integer)
        ' If the region is not in the list yet, it is looked up in `db` and added when it exists;
        ' if it is in the list, its row is reloaded from the database.
        Dim tmp = FirstOrDefault(itemID)
        If tmp Is Nothing Then
            Dim ts = db.valtblTaxRegions.FirstOrDefault(Function(x) x.fldRegionID = itemID)
            If ts IsNot Nothing Then Add(New TaxRegion(ts))
        Else
            RefreshItem(tmp)
        End If
    End Sub

    Overrides Sub RefreshItem(itm As TaxRegion)
        ' OverwriteCurrentValues discards any unsaved edits on this row, so the database values
        ' are used from then on.
        db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.TaxRegionTable)
    End Sub
End Class
