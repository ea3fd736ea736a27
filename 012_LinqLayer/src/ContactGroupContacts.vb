' Wraps a ContactGroupContact row holding a ContactGroupID and a ContactID, and tracks whether it
' has been edited. Unlike ContactCreate, the setters set HasChanged without comparing the old and
' new values, and a newly constructed instance starts out changed.
Imports System.Data.Linq
Public Class ContactGroupContacts
    Implements IDisposable

    ''' <summary>
    ''' Stored as Object and read through nz and CBool, so a Nothing value reads as False.
    ''' </summary>
    Private _HasChanged As Object = False
    Private _ContactGroupContactTable As ContactGroupContact
#Region "Constructors"
    Public Sub New()
        ContactGroupContactTable = New ContactGroupContact
        ' A new row begins marked as changed even before any ID is assigned.
        HasChanged = True
    End Sub

    Public Sub New(tbl As ContactGroupContact)
        ContactGroupContactTable = tbl
    End Sub
#End Region

#Region "Properties"
    Public Property HasChanged As Boolean
        Get
            Return CBool(nz(_HasChanged, False))
        End Get
        Set(value As Boolean)
            _HasChanged = value
        End Set
    End Property
    Public Property ContactGroupContactTable As ContactGroupContact
        Get
            Return _ContactGroupContactTable
        End Get
        Set(tbl As ContactGroupContact)
            _ContactGroupContactTable = tbl
        End Set
    End Property
    Public Property ContactGroupID As Integer
        Get
            Return CInt(nz(ContactGroupContactTable.ContactGroupID, 0))
        End Get
        Set(value As Integer)
            ContactGroupContactTable.ContactGroupID = value
            HasChanged = True
        End Set
    End Property
    Public Property ContactID As Integer
        Get
            Return CInt(nz(ContactGroupContactTable.ContactID, 0))
        End Get
        Set(value As Integer)
            ContactGroupContactTable.ContactID = value
            HasChanged = True
        End Set
    End Property
#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the row reference is released; disposedValue makes repeated calls do nothing.
        If Not Me.disposedValue Then
            ContactGroupContactTable = Nothing
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
