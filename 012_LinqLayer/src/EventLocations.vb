' Wraps one location row in a ManagedDTO subclass, exposing its columns as typed properties whose
' setters each set HasChanged. DataSource and LocationTable both reach the same row object,
' Identity returns its ID, and IsNew tells rows made by the parameterless constructor from rows
' passed in. HasData reports whether any project or project status refers to the location.
Imports System.Xml.Serialization


Imports Newtonsoft.Json

''' <summary>
''' Class for Location data
''' </summary>
''' <remarks></remarks>
Partial Public Class EventLocation
    Inherits ManagedDTO

#Region "Variables and properties"
    Private _locTable As valTblLocation

    Private _IsNew As Boolean

    Public Property IsNew As Boolean
        Get
            Return _IsNew
        End Get
        Set(ByVal value As Boolean)
            _IsNew = value
        End Set
    End Property

    ''' <summary>
    ''' Typed as Object for the base class; the setter hands the value to LocationTable, which needs
    ''' it to be a valTblLocation.
    ''' </summary>
    Public Overrides Property DataSource As Object
        Get
            Return LocationTable
        End Get
        Set(value As Object)
            LocationTable = value
        End Set
    End Property

    Public Property LocationTable() As valTblLocation
        Get
            Return _locTable
        End Get
        Set(ByVal tbl As valTblLocation)
            _locTable = tbl
        End Set
    End Property

    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return LocationID
        End Get
    End Property

    'property mapping - must set HasChanged flag on setter
#Region "Varible mapping to table for selected location"

    'note: all used properties are implemented here for easier mapping
    'properties that are not used are not implemented here
    Enum Location_Type
        ''' <summary>
        ''' Project is 1, so Storage and Schedule take 2 and 3 by implicit increment; these are the
        ''' numbers written to fldLocationType.
        ''' </summary>
        Project = 1
        Storage
        Schedule
    End Enum

    Public ReadOnly Property LocationID() As Integer
        Get
            Return nz(_locTable.fldLocationID, 0)
        End Get
    End Property

    Public Property LocationDesc() As String
        Get
            Return nz(_locTable.fldLocationDesc, "")
        End Get
        Set(ByVal LocDesc As String)
            _locTable.fldLocationDesc = LocDesc
            HasChanged = True
        End Set
    End Property

    Public Property Current() As Boolean
        Get
            Return nz(_locTable.fldCurrent, False)
        End Get
        Set(ByVal Cur As Boolean)
            _locTable.fldCurrent = Cur
            HasChanged = True
        End Set
    End Property

    Public Property LocationType() As Location_Type
        Get
            Return nz(_locTable.fldLocationType, Location_Type.Project)
        End Get
        Set(ByVal LocType As Location_Type)
            _locTable.fldLocationType = LocType
            HasChanged = True
        End Set
    End Property

    Public Property SortOrder() As Double?
        Get
            Return _locTable.fldSortOrder
        End Get
        Set(ByVal value As Double?)
            _locTable.fldSortOrder = value
            HasChanged = True
        End Set
    End Property

    Public Property Capacity() As Integer
        Get
            Return nz(_locTable.fldCapacity, 0)
        End Get
        Set(ByVal value As Integer)
            _locTable.fldCapacity = value
            HasChanged = True
        End Set
    End Property

    Public ReadOnly Property HasData As Boolean
        Get
            ' Adds the count of projects using this location to the count of status rows using it,
            ' so either kind of reference makes it true; for example, 0 projects and 2 statuses
            ' gives 2 > 0. Each read runs two database lookups.
            Return (nz(DLookup("COUNT(fldProjectID)", "tblProject", "fldProjectLocationID = " & LocationID), 0) + nz(DLookup("COUNT(fldStatusID)", "tblProjectStatus", "fldStatusLocationID = " & LocationID), 0)) > 0
        End Get
    End Property

#End Region

#End Region


    Sub New()
        ' Marks the location as new and gives it a fresh row; nothing here adds that row to a data
        ' context.
        IsNew = True
        LocationTable = New LinqLayer.valTblLocation
    End Sub

    Sub New(ByVal tbl As valTblLocation)
        IsNew = False
        LocationTable = tbl
    End Sub

    Public Overrides Function ToString() As String
        ' Produces text such as "7 - Main store" from the ID and description.
        Return String.Format("{0} - {1}", LocationID, Me.LocationDesc)
    End Function

#Region "IDisposable Support"

    ' IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Holds nothing of its own to release; it only records that disposal happened.
        If Not Me.disposedValue Then
            If disposing Then
            End If

        End If
        Me.disposedValue = True
    End Sub


#End Region

End Class
