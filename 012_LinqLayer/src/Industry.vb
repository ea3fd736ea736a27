''' <summary>
''' Wraps one valTblIndustry row and exposes its ID, name and current flag. The parameterless
''' constructor starts a fresh row marked as new and changed, while the other wraps an existing row.
''' Only the Industry and Current setters mark the object changed. IsInUse reports whether any
''' contact refers to this industry.
''' </summary>
Public Class Industry
    Inherits ManagedDTO

    Private _valTblIndustryTable As valTblIndustry
    ''' <summary>
    ''' True only for objects built by the parameterless constructor, unless it is set through
    ''' IsNew.
    ''' </summary>
    Private _IsNew As Boolean = False

    Public Sub New()
        IndustryTable = New valTblIndustry
        MyBase.HasChanged = True
        _IsNew = True
    End Sub

    ''' <summary>
    ''' HasChanged is not set here, so a wrapped row counts as unchanged until Industry or Current
    ''' is assigned.
    ''' </summary>
    Public Sub New(indTable As valTblIndustry)
        'existing industry record
        IndustryTable = indTable
    End Sub

    Property IndustryTable As valTblIndustry
        Get
            Return _valTblIndustryTable
        End Get
        Set(value As valTblIndustry)
            _valTblIndustryTable = value
        End Set
    End Property


    ''' <summary>
    ''' Shares the same backing row as IndustryTable; setting either replaces it for both.
    ''' </summary>
    Public Overrides Property DataSource() As Object
        Get
            Return _valTblIndustryTable
        End Get
        Set(value As Object)
            _valTblIndustryTable = value
        End Set
    End Property

    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return IndustryID
        End Get
    End Property

    Public Property IsNew As Boolean
        Get
            Return _IsNew
        End Get
        Set(value As Boolean)
            _IsNew = value
        End Set
    End Property

    Public Property IndustryID As Integer
        Get
            ' A null ID, as on a row not yet inserted, reads as 0.
            Return CInt(nz(_valTblIndustryTable.fldIndustryID, 0))
        End Get
        Set(value As Integer)
            _valTblIndustryTable.fldIndustryID = value
        End Set
    End Property

    Property Industry As String
        Get
            ' Returns an empty string when no row is held, e.g. after Dispose.
            If _valTblIndustryTable Is Nothing Then Return String.Empty
            Return CStr(nz(_valTblIndustryTable.fldIndustry, String.Empty))
        End Get
        Set(value As String)
            _valTblIndustryTable.fldIndustry = value
            MyBase.HasChanged = True
        End Set
    End Property

    Property Current As Boolean
        Get
            Return CBool(nz(_valTblIndustryTable.fldCurrent, False))
        End Get
        Set(value As Boolean)
            _valTblIndustryTable.fldCurrent = value
            MyBase.HasChanged = True
        End Set
    End Property

    Public ReadOnly Property IsInUse As Boolean
        Get
            ' An unsaved industry (ID 0) cannot be referenced, so no query runs.
            If Me.IndustryID = 0 Then Return False

            ' Counts the tblContacts rows whose fldIndustryID equals this ID.
            Return CInt(DLookup("COUNT(fldContactID)", "tblContacts", "fldIndustryID = " & Me.IndustryID)) > 0
        End Get
    End Property


    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Not IndustryTable Is Nothing Then
                    IndustryTable = Nothing
                End If
            End If
        End If
        ' Set even when disposing is False, so later calls do nothing.
        Me.disposedValue = True
    End Sub



End Class
