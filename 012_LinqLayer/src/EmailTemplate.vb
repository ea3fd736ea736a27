' Wraps one tblEmailTemplates row so callers can read and write template fields through typed
' properties. Every setter writes straight onto the wrapped row and every getter reads from it, so
' the only state is that row reference. The parameterless constructor starts a fresh row, and the
' other wraps one supplied by the caller. The subject, body and closing getters and their HTML
' forms pass through nz with an empty-string default, while the other getters return the column as
' stored.
Imports OTAudit.Utility

Public Class EmailTemplate
    Implements IDisposable

#Region "Constructors"
    ''' <summary>
    ''' Every property goes through this field; because it is public, outside code can also read or
    ''' replace the wrapped row directly.
    ''' </summary>
    Public _tblEmailTemplates As tblEmailTemplates
    Public Sub New()
        _tblEmailTemplates = New tblEmailTemplates
    End Sub
    Public Sub New(tbl As tblEmailTemplates)
        _tblEmailTemplates = tbl
    End Sub
#End Region

#Region "Properties"
    Public Property TemplateID As Integer
        Set(value As Integer)
            _tblEmailTemplates.fldTemplateID = value
        End Set
        Get
            Return _tblEmailTemplates.fldTemplateID
        End Get
    End Property
    Public Property TemplateName As String
        Set(value As String)
            _tblEmailTemplates.fldTemplateName = value
        End Set
        Get
            Return _tblEmailTemplates.fldTemplateName
        End Get
    End Property
    ''' <summary>
    ''' 1 = Letters 2 = Emails
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TemplateType As EmailTemplateManager.TemplateType
        Set(value As EmailTemplateManager.TemplateType)
            _tblEmailTemplates.fldTemplateType = value
        End Set
        Get
            ' fldTemplateType is nullable, and .Value throws InvalidOperationException while it
            ' has no value, as on a newly constructed template before this setter runs.
            Return CType(_tblEmailTemplates.fldTemplateType.Value, EmailTemplateManager.TemplateType)
        End Get
    End Property
    Public Property EmailSubject As String
        Set(value As String)
            _tblEmailTemplates.fldEmailSubject = value
        End Set
        Get
            Return nz(_tblEmailTemplates.fldEmailSubject, "")
        End Get
    End Property
    Public Property EmailBody As String
        Set(value As String)
            _tblEmailTemplates.fldEmailBody = value
        End Set
        Get
            Return nz(_tblEmailTemplates.fldEmailBody, "")
        End Get
    End Property
    Public Property EmailClosing As String
        Set(value As String)
            _tblEmailTemplates.fldEmailClosing = value
        End Set
        Get
            Return nz(_tblEmailTemplates.fldEmailClosing, "")
        End Get
    End Property
    Public Property EmailBodyHTML As String
        Set(value As String)
            _tblEmailTemplates.EmailBodyHTML = value
        End Set
        Get
            Return nz(_tblEmailTemplates.EmailBodyHTML, "")
        End Get
    End Property
    Public Property EmailClosingHTML As String
        Set(value As String)
            _tblEmailTemplates.EmailClosingHTML = value
        End Set
        Get
            Return nz(_tblEmailTemplates.EmailClosingHTML, "")
        End Get
    End Property
    Public Property EmailAttachmentStrings As String
        Set(value As String)
            _tblEmailTemplates.EmailAttachmentStrings = value
        End Set
        Get
            ' Unlike the other text getters, this one has no nz default, so it returns whatever
            ' the column holds.
            Return _tblEmailTemplates.EmailAttachmentStrings
        End Get
    End Property
    Public Property OfficeID As Integer
        Set(value As Integer)
            _tblEmailTemplates.fldOfficeID = value
        End Set
        Get
            ' Same nullable rule: reading OfficeID before fldOfficeID has a value throws.
            Return _tblEmailTemplates.fldOfficeID.Value
        End Get
    End Property
    Public Property StandardTemplateID As TemplateTypes
        Set(value As TemplateTypes)
            _tblEmailTemplates.fldStandardTemplateID = value
        End Set
        Get
            ' StandardTemplateID also needs fldStandardTemplateID to hold a value before it is
            ' read.
            Return CType(_tblEmailTemplates.fldStandardTemplateID.Value, TemplateTypes)
        End Get
    End Property
#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Once the row reference is cleared, any later property access throws
                ' NullReferenceException.
                _tblEmailTemplates = Nothing
            End If
        End If
        ' The flag is set on every call, so a second Dispose changes nothing.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
