' Wraps rows of tblLabelConfigs as LabelConfig objects and holds them in a LabelConfigManager that
' shows either custom or predefined label layouts. LabelConfig turns null columns into fixed
' defaults and records edits in HasChanged. The manager's Save reads that flag to decide whether
' to insert, update or do nothing. The manager's filter flag is set once in the constructor and
' reused by Refresh to choose rows and by AddNew to mark new items so they match it. LabelType is
' a separate plain holder of sheet dimensions with no row or change tracking.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq

Partial Public Class LabelConfig
    Inherits ManagedDTO

#Region " Declarations "
    Private _Table As tblLabelConfigs

    Private _IsNew As Boolean
#End Region

#Region " Constructors "
    ''' <summary>
    ''' IsNew is held False while the empty row is assigned, then set True. The row is attached to
    ''' db only when Save inserts it.
    ''' </summary>
    Public Sub New()
        Me.IsNew = False

        Me.IsNew = True

        _Table = New tblLabelConfigs
    End Sub

    Public Sub New(ByVal tbl As tblLabelConfigs)
        Me.IsNew = False
        _Table = tbl
    End Sub
#End Region

#Region " Properties "

    Public Property IsNew As Boolean
        Get
            Return _IsNew
        End Get
        Set(value As Boolean)
            _IsNew = value
        End Set
    End Property

    Public Overrides Property DataSource As Object
        Get
            Return Me.LabelConfigTable
        End Get
        Set(value As Object)
            Me.LabelConfigTable = DirectCast(value, tblLabelConfigs)
        End Set
    End Property

    Public Property LabelConfigTable As tblLabelConfigs
        Get
            Return _Table
        End Get
        Set(ByVal value As tblLabelConfigs)
            _Table = value
        End Set
    End Property

    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return Me.ID
        End Get
    End Property
    Public ReadOnly Property ID As Integer
        Get
            ' The key is read-only here and is 0 for a row not yet inserted, which Save uses to
            ' choose InsertOnSubmit.
            Return CInt(Utility.nz(_Table.ID, 0))
        End Get
    End Property

    Public Property LabelName As String
        Get
            Return Utility.nz(_Table.LabelName, "")
        End Get
        Set(Value As String)
            ' The column is written only on a real change, which keeps HasChanged accurate. With
            ' LabelName null, assigning an empty string equals the fallback, so the column stays
            ' null and HasChanged is not set.
            If Value <> Utility.nz(_Table.LabelName, "") Then
                _Table.LabelName = Value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property LabelTypeID As Integer
        Get
            Return CInt(Utility.nz(_Table.LabelTypeID, 0))
        End Get
        Set(Value As Integer)
            If Value <> Utility.nz(_Table.LabelTypeID, 0) Then
                _Table.LabelTypeID = Value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property LabelContent As String
        Get
            Return Utility.nz(_Table.LabelContent, "")
        End Get
        Set(Value As String)
            If Value <> Utility.nz(_Table.LabelContent, "") Then
                _Table.LabelContent = Value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property IsCustom As Boolean
        Get
            Return CBool(Utility.nz(_Table.IsCustom, False))
        End Get
        Set(Value As Boolean)
            ' A null column counts as False, so assigning False to a new row changes nothing.
            If Value <> Utility.nz(_Table.IsCustom, False) Then
                _Table.IsCustom = Value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property CustomHeight As Double
        Get
            ' Each Custom getter supplies a default when its column is null: 1.0 high, 2.0 wide, 3
            ' across, 10 down, margins 0.5 and pitches 0.2. These setters set HasChanged on every
            ' assignment, even of the same value.
            Return CDbl(Utility.nz(_Table.CustomHeight, 1.0))
        End Get
        Set(Value As Double)
            _Table.CustomHeight = Value
            Me.HasChanged = True
        End Set
    End Property

    Public Property CustomWidth As Double
        Get
            Return CDbl(Utility.nz(_Table.CustomWidth, 2.0))
        End Get
        Set(Value As Double)
            _Table.CustomWidth = Value
            Me.HasChanged = True
        End Set
    End Property

    Public Property CustomItemsAcross As Integer
        Get
            Return CInt(Utility.nz(_Table.CustomItemsAcross, 3))
        End Get
        Set(Value As Integer)
            _Table.CustomItemsAcross = Value
            Me.HasChanged = True
        End Set
    End Property

    Public Property CustomItemsDown As Integer
        Get
            Return CInt(Utility.nz(_Table.CustomItemsDown, 10))
        End Get
        Set(Value As Integer)
            _Table.CustomItemsDown = Value
            Me.HasChanged = True
        End Set
    End Property

    Public Property CustomTopMargin As Double
        Get
            Return CDbl(Utility.nz(_Table.CustomTopMargin, 0.5))
        End Get
        Set(Value As Double)
            _Table.CustomTopMargin = Value
            Me.HasChanged = True
        End Set
    End Property

    Public Property CustomLeftMargin As Double
        Get
            Return CDbl(Utility.nz(_Table.CustomLeftMargin, 0.5))
        End Get
        Set(Value As Double)
            _Table.CustomLeftMargin = Value
            Me.HasChanged = True
        End Set
    End Property

    Public Property CustomHorizPitch As Double
        Get
            Return CDbl(Utility.nz(_Table.CustomHorizPitch, 0.2))
        End Get
        Set(Value As Double)
            _Table.CustomHorizPitch = Value
            Me.HasChanged = True
        End Set
    End Property

    Public Property CustomVertPitch As Double
        Get
            Return CDbl(Utility.nz(_Table.CustomVertPitch, 0.2))
        End Get
        Set(Value As Double)
            _Table.CustomVertPitch = Value
            Me.HasChanged = True
        End Set
    End Property

#End Region

#Region "IDisposable Support"
    Protected Overrides Sub Dispose(disposing As Boolean)

        ' The row reference is dropped only on the first call with disposing True; disposedValue
        ' is set in every case.
        If Not Me.disposedValue Then
            If disposing Then
                If (_Table IsNot Nothing) Then
                    _Table = Nothing
                End If

            End If
        End If
        Me.disposedValue = True
    End Sub
#End Region

End Class

Partial Public Class LabelConfigManager
    Inherits IRefreshableList(Of LabelConfig)
    ''' <summary>
    ''' Selects which rows this list holds: True for custom layouts, False for predefined ones.
    ''' </summary>
    Dim showCustom As Boolean = True

#Region " Constructors "
    Sub New()
        Refresh()
    End Sub

    ''' <summary>
    ''' Passing predefined True loads the non-custom configs.
    ''' </summary>
    Sub New(predefined As Boolean)
        showCustom = Not predefined
        Refresh()
    End Sub
#End Region

#Region " Methods "
    Overloads Sub Refresh()
        Me.Clear()
        ' Clears the list, then reloads table values with KeepChanges so unsubmitted edits
        ' survive.
        db.Refresh(System.Data.Linq.RefreshMode.KeepChanges, db.tblLabelConfigs)

        ' A null IsCustom counts as False, so such rows appear only in the predefined list;
        ' results are ordered by LabelName.
        For Each lbl In (From x In db.tblLabelConfigs
                         Where x.IsCustom.GetValueOrDefault(False) = showCustom
                         Order By x.LabelName)
            MyBase.Add(New LabelConfig(lbl))
        Next
    End Sub

    Public Overrides Sub RefreshItem(ByVal itemID As Integer)
        ' An item not yet in the list is fetched by ID and appended if the row exists; an item
        ' already present is reloaded in place.
        Dim itm As LabelConfig = FirstOrDefault(itemID)

        If itm Is Nothing Then
            Dim lbl = (From x In db.tblLabelConfigs Where x.ID = itemID).FirstOrDefault
            If lbl IsNot Nothing Then
                MyBase.Add(New LabelConfig(lbl))
            End If
        Else
            RefreshItem(itm)
        End If
    End Sub

    Public Overrides Sub RefreshItem(Itm As LabelConfig)
        ' OverwriteCurrentValues replaces unsaved edits with database values, so HasChanged is
        ' reset to match.
        db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, Itm.LabelConfigTable)
        Itm.HasChanged = False
    End Sub

    Public Overrides Function AddNew() As LabelConfig
        Dim Lbl As New LabelConfig
        ' Marks the new item to match this list's filter. In custom mode the change from the null
        ' default sets HasChanged. In predefined mode False equals the default, so HasChanged is
        ' left as the base class set it.
        Lbl.IsCustom = showCustom
        Add(Lbl)
        Return Lbl
    End Function

    ''' <summary>
    ''' Every item is passed on, and the per-item Save skips those without HasChanged.
    ''' </summary>
    Public Overrides Sub Save()
        For Each Lbl As LabelConfig In Me
            Save(Lbl)
        Next
    End Sub

    Public Overrides Sub Save(itm As LabelConfig)
        If itm.HasChanged Then

            ' An ID of 0 means the row was never stored, so it is queued for insert; changed rows
            ' already tracked by db are written by SubmitChanges alone.
            If itm.ID = 0 Then
                db.tblLabelConfigs.InsertOnSubmit(itm.LabelConfigTable)

            End If
            SubmitChanges(db)

            ' IsNew is cleared only after the Added event, so later saves of the same item raise
            ' Modified.
            If itm.IsNew Then
                RaiseAdded(itm)
                itm.IsNew = False
            Else
                RaiseModified(itm)
            End If

        End If
    End Sub

    Public Overrides Sub Delete(itm As LabelConfig)
        ' Only rows with a positive ID exist in the database, and Deleted is raised before the
        ' delete is submitted. The item is removed from the list in either case.
        If itm.ID > 0 Then
            RaiseDeleted(itm)
            db.tblLabelConfigs.DeleteOnSubmit(itm.LabelConfigTable)
            SubmitChanges(db)
        End If
        MyBase.Remove(itm)
    End Sub

#End Region
End Class

''' <summary>
''' Plain property holder describing a label sheet's geometry and page size; it has no database row
''' behind it and no change tracking.
''' </summary>
Public Class LabelType
    Public Sub New()
    End Sub

    Public Property AveryID As Integer
    Public Property PartNumber As String
    Public Property Description As String
    Public Property LabelHeight As Double
    Public Property LabelWidth As Double
    Public Property ItemsAcross As Integer
    Public Property ItemsDown As Integer
    Public Property TopMargin As Double
    Public Property LeftMargin As Double
    Public Property HorizontalPitch As Double
    Public Property VerticalPitch As Double
    Public Property PageWidth As Double
    Public Property PageHeight As Double
    Public Property Current As Boolean
End Class
