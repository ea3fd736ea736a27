' Wraps a CompanyGroup data source for ManagedDTO. On first read it caches Identity and Name from
' the source. Name changes are written back to the source and set HasChanged. Reset clears the
' cached values so the next read reloads them.
Partial Public Class OTCompanyGroup
    Inherits ManagedDTO

    Private _DataSource As Object
    Private _identity As Integer
    Private _name As String

    Public Overrides Property DataSource As Object
        Get
            Return Me._DataSource
        End Get
        Set(value As Object)
            Me._DataSource = value
        End Set
    End Property

    Public Overrides ReadOnly Property Identity As Integer
        Get
            ' Zero counts as "not cached", so a source whose ID is 0 is read again on every call.
            ' DataSource is Object, so the ID and Name accesses are late bound.
            If Me._identity = 0 AndAlso Not Me.DataSource Is Nothing Then
                Me._identity = Me.DataSource.ID
            End If
            Return Me._identity
        End Get
    End Property

    Public Property Name As String
        Get
            If String.IsNullOrEmpty(Me._name) AndAlso Not Me.DataSource Is Nothing Then
                Me._name = Me.DataSource.Name
            End If

            Return nz(Me._name, String.Empty)
        End Get
        Set(value As String)
            ' An empty or Nothing name, or a missing data source, is ignored, leaving both the
            ' cache and the source unchanged.
            If Not String.IsNullOrEmpty(value) AndAlso Not Me.DataSource Is Nothing Then
                Me._name = value
                Me.DataSource.Name = Me._name
                Me.HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Create new
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        Me.DataSource = New CompanyGroup
    End Sub

    Public Sub New(ByVal ds As CompanyGroup)
        Me.DataSource = ds
    End Sub

    Public Sub Reset()
        Me._identity = 0
        Me._name = String.Empty
    End Sub


    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

End Class
