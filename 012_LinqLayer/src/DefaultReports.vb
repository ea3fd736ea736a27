' Wraps a tblReports record and exposes its columns as typed properties; each column read goes
' through nz with a fallback of 0 or an empty string, and each column write sets HasChanged so
' callers can tell which wrappers need saving. A wrapper built with no arguments starts out
' changed, while one wrapping an existing record starts unchanged.
Imports System

Public Class DefaultReports
    ''' <summary>
    ''' Starts False, so only the parameterless constructor or a later column write turns the flag
    ''' on.
    ''' </summary>
    Private _HasChanged = False
    Private _ReportsTable As tblReports
    Public Property ReportsTable As tblReports
        Get
            Return _ReportsTable
        End Get

        Set(tblR As tblReports)
            ' Replacing the whole record here does not touch HasChanged.
            _ReportsTable = tblR
        End Set
    End Property
    'This property tracks whether the object has changed hence must be updated in the database.
    Public Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get

        Set(hasChanged1 As Boolean)
            _HasChanged = hasChanged1
        End Set
    End Property
    Public Sub New()
        ReportsTable = New tblReports
        ' A freshly created record has not yet been stored, so it counts as changed from the
        ' start.
        HasChanged = True
    End Sub
    Public Sub New(tbl As tblReports)
        ' HasChanged stays False here until a column property is written.
        ReportsTable = tbl
    End Sub

    Public Property ReportID As Integer
        Get
            ' Passes 0 as nz's fallback so a missing ReportID reads as 0.
            Return nz(_ReportsTable.ReportID, 0)
        End Get
        Set(ReportID As Integer)
            _ReportsTable.ReportID = ReportID
            HasChanged = True
        End Set
    End Property
    Public Property ReportName As String
        Get
            Return nz(_ReportsTable.ReportName, "")
        End Get
        Set(ReportName As String)
            _ReportsTable.ReportName = ReportName
            HasChanged = True
        End Set
    End Property

    Public Property LevelOfDetail As Integer
        Get
            Return nz(_ReportsTable.LevelOfDetail, 0)
        End Get
        Set(value As Integer)
            _ReportsTable.LevelOfDetail = value
            HasChanged = True
        End Set
    End Property
    Public Property ReportType As Integer
        Get
            Return nz(_ReportsTable.ReportType, 0)
        End Get
        Set(value As Integer)
            _ReportsTable.ReportType = value
            HasChanged = True
        End Set
    End Property
    Public Property ReportCategory As Integer
        Get
            Return nz(_ReportsTable.ReportCategory, 0)
        End Get
        Set(value As Integer)
            _ReportsTable.ReportCategory = value
            HasChanged = True
        End Set
    End Property

    Private _ReportObject As Object
    Public Property ReportObject As Object
        Get
            Return _ReportObject
        End Get
        Set(value As Object)
            ' Unlike the column properties, this does not set HasChanged.
            _ReportObject = value
        End Set
    End Property
End Class
