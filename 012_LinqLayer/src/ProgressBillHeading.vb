''' <summary>
''' Wraps one ProgressBillingHeading row as a reusable heading, made up of a title and heading text,
''' and keeps a reference to the ProgressBillHeadingManager that created it. Edits go straight to
''' the row. SaveChanges hands the object back to that manager, which queues an insert when
''' HeadingID is 0 and then submits. A heading built with a Nothing manager silently skips saving.
''' HeadingID is read-only here, and Title passes "(No Title)" to nz as its fallback.
''' </summary>
Public Class ProgressBillHeading
    Private _HeadingTable As ProgressBillingHeading
    Private _Manager As ProgressBillHeadingManager
    Public Sub New(ByRef Manager As ProgressBillHeadingManager)
        Me.HeadingTable = New ProgressBillingHeading
        _Manager = Manager
    End Sub
    Public Sub New(ByRef Manager As ProgressBillHeadingManager, ByVal ctable As ProgressBillingHeading)
        Me.HeadingTable = ctable
        _Manager = Manager
    End Sub

#Region " Properties "

    Public Property HeadingTable() As ProgressBillingHeading
        Get
            Return _HeadingTable
        End Get
        Set(ByVal value As ProgressBillingHeading)
            _HeadingTable = value
        End Set
    End Property

    Private Property Manager() As ProgressBillHeadingManager
        Get
            Return _Manager
        End Get
        Set(ByVal value As ProgressBillHeadingManager)
            _Manager = value
        End Set
    End Property

    Public ReadOnly Property HeadingID() As Integer
        Get
            Return nz(_HeadingTable.ProgressBillHeadingID, 0)
        End Get
    End Property

    Public Property Title() As String
        Get
            Return nz(_HeadingTable.ProgressBillHeadingTitle, "(No Title)")
        End Get
        Set(ByVal value As String)
            _HeadingTable.ProgressBillHeadingTitle = value
        End Set
    End Property

    Public Property Heading() As String
        Get
            Return nz(_HeadingTable.ProgressBillHeading, "")
        End Get
        Set(ByVal value As String)
            _HeadingTable.ProgressBillHeading = value
        End Set
    End Property

#End Region
    Public Sub SaveChanges()
        If _Manager IsNot Nothing Then _Manager.Save(Me)
    End Sub
End Class
