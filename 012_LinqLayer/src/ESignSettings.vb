' Wraps one ESignatureSettings data row for a company and exposes its e-signature flags as
' properties that write straight through to that row and mark the object changed. Each flag getter
' re-reads the row when one is present; otherwise it returns the value last cached in its field.
' Flag setters ignore a value equal to the current one, so HasChanged turns on only for real
' changes, while the CompanyID setter always sets it. For both the template set and the plain set,
' a fail-after-attempts flag can only be on while its matching PIN flag is on.
Imports PelvoNex.OTCommon

Partial Public Class ESignSettings
    Inherits ManagedDTO

#Region "Member Variables"
    Private _dataSource As ESignatureSettings
    Private _id As Integer
    Private _companyID As Integer
    Private _templateRequirePIN As Boolean
    Private _templateFailAfter3Attempts As Boolean
    Private _templateRequireSpouse As Boolean
    Private _templateDownload As Boolean
    Private _requirePIN As Boolean
    Private _failAfter3Attempts As Boolean
    Private _irsCompliance As Boolean
    Private _download As Boolean
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Wraps an existing row, such as one returned by the manager's query; this constructor does
    ''' not touch HasChanged.
    ''' </summary>
    Public Sub New(_settings As ESignatureSettings)
        Me._dataSource = _settings
    End Sub

    ''' <summary>
    ''' Creates a new, unsaved row; assigning CompanyID through the property sets HasChanged, so the
    ''' manager's Save, which treats Identity 0 as new, inserts it.
    ''' </summary>
    Public Sub New(_companyID As Integer)
        Me._dataSource = New ESignatureSettings()
        Me.CompanyID = _companyID
    End Sub
#End Region

#Region "Properties"
    Public Overrides Property DataSource As Object
        Get
            Return _dataSource
        End Get
        Set(value As Object)
            ' The wrapped row can only be supplied through a constructor; any assignment throws.
            Throw New NotSupportedException()
        End Set
    End Property

    Public Overrides ReadOnly Property Identity As Integer
        Get
            ' 0 means no ID has been cached yet; once the row reports a nonzero ID it is kept, and
            ' the manager's Save reads 0 as a row still to insert.
            If _id = 0 AndAlso Me._dataSource IsNot Nothing Then
                _id = _dataSource.ID
            End If
            Return _id
        End Get
    End Property

    Public Property CompanyID As Integer
        Get
            If _companyID = 0 AndAlso _dataSource IsNot Nothing Then
                _companyID = nz(_dataSource.CompanyID, 0)
            End If
            Return _companyID
        End Get
        Set(value As Integer)
            If _dataSource IsNot Nothing Then
                Me._dataSource.CompanyID = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property TemplateRequirePIN As Boolean
        Get
            If _dataSource IsNot Nothing Then
                Me._templateRequirePIN = nz(_dataSource.TemplateRequirePIN, False)
            End If
            Return Me._templateRequirePIN
        End Get
        Set(value As Boolean)
            ' The comparison goes through the getter, which refreshes from the row first, so
            ' setting True on a row that is already True does nothing and leaves HasChanged alone.
            If Not Me.TemplateRequirePIN = value AndAlso _dataSource IsNot Nothing Then
                _dataSource.TemplateRequirePIN = value
                ' Turning the PIN off also turns TemplateFailAfter3Attempts off; the row has
                ' already been written, so the nested setter sees the PIN as False and does not
                ' switch it back on.
                If Not value AndAlso Me.TemplateFailAfter3Attempts Then
                    Me.TemplateFailAfter3Attempts = False
                End If
                HasChanged = True
            End If
        End Set
    End Property

    Public Property TemplateFailAfter3Attempts As Boolean
        Get
            If _dataSource IsNot Nothing Then
                Me._templateFailAfter3Attempts = nz(_dataSource.TemplateFailAfter3Attempts, False)
            End If
            Return Me._templateFailAfter3Attempts
        End Get
        Set(value As Boolean)
            If Not Me.TemplateFailAfter3Attempts = value AndAlso _dataSource IsNot Nothing Then
                _dataSource.TemplateFailAfter3Attempts = value
                ' Example: with both template flags False, setting this to True writes True and
                ' then turns TemplateRequirePIN on; that setter clears the fail flag only when
                ' going to False, so the two calls do not loop.
                If value AndAlso Not Me.TemplateRequirePIN Then
                    Me.TemplateRequirePIN = True
                End If
                HasChanged = True
            End If
        End Set
    End Property

    Public Property TemplateRequireSpouse As Boolean
        Get
            If _dataSource IsNot Nothing Then
                Me._templateRequireSpouse = nz(_dataSource.TemplateRequireSpouse, False)
            End If
            Return Me._templateRequireSpouse
        End Get
        Set(value As Boolean)
            If Not Me.TemplateRequireSpouse = value AndAlso _dataSource IsNot Nothing Then
                _dataSource.TemplateRequireSpouse = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property TemplateDownload As Boolean
        Get
            If _dataSource IsNot Nothing Then
                Me._templateDownload = nz(_dataSource.TemplateDownload, True)
            End If
            Return Me._templateDownload
        End Get
        Set(value As Boolean)
            If Not Me.TemplateDownload = value AndAlso _dataSource IsNot Nothing Then
                _dataSource.TemplateDownload = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property RequirePIN As Boolean
        Get
            If _dataSource IsNot Nothing Then
                Me._requirePIN = nz(_dataSource.RequirePIN, False)
            End If
            Return Me._requirePIN
        End Get
        Set(value As Boolean)
            If Not Me.RequirePIN = value AndAlso _dataSource IsNot Nothing Then
                _dataSource.RequirePIN = value
                ' The plain pair follows the same order: the row is written before the nested
                ' FailAfter3Attempts setter runs.
                If Not value AndAlso Me.FailAfter3Attempts Then
                    Me.FailAfter3Attempts = False
                End If
                HasChanged = True
            End If
        End Set
    End Property

    Public Property FailAfter3Attempts As Boolean
        Get
            If _dataSource IsNot Nothing Then
                Me._failAfter3Attempts = nz(_dataSource.FailAfter3Attempts, False)
            End If
            Return Me._failAfter3Attempts
        End Get
        Set(value As Boolean)
            If Not Me.FailAfter3Attempts = value AndAlso _dataSource IsNot Nothing Then
                _dataSource.FailAfter3Attempts = value
                If value AndAlso Not Me.RequirePIN Then
                    Me.RequirePIN = True
                End If
                HasChanged = True
            End If
        End Set
    End Property

    Public Property IRSCompliance As Boolean
        Get
            If _dataSource IsNot Nothing Then
                Me._irsCompliance = nz(_dataSource.IRSCompliance, False)
            End If
            Return Me._irsCompliance
        End Get
        Set(value As Boolean)
            If Not Me.IRSCompliance = value AndAlso _dataSource IsNot Nothing Then
                _dataSource.IRSCompliance = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property Download As Boolean
        Get
            If _dataSource IsNot Nothing Then
                Me._download = nz(_dataSource.Download, True)
            End If
            Return Me._download
        End Get
        Set(value As Boolean)
            If Not Me.Download = value AndAlso _dataSource IsNot Nothing Then
                _dataSource.Download = value
                HasChanged = True
            End If
        End Set
    End Property
#End Region

#Region "Methods"
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            ' Only the reference to the row is dropped and nothing is saved; after this, every
            ' getter returns its cached field and every setter does nothing.
            _dataSource = Nothing
        End If

        Me.disposedValue = True
    End Sub
#End Region

End Class
