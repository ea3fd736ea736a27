' Wraps one valTblState row as a managed object, for use by code that works through Identity and
' DataSource. The property setters write straight into the row and flag HasChanged with a
' ChangeSeverity level. A setter marks a change only when the new value differs from the value its
' getter reports. IsNew is true only for objects built with the parameterless constructor, which
' also creates a fresh row. Dispose drops the row reference; after that, StateID and Name return 0
' and "".
Partial Public Class State
    Inherits ManagedDTO

    Private _StateTable As valTblState
    Property IsNew As Boolean = False

    Public Sub New()
        IsNew = True
        _StateTable = New valTblState
    End Sub
    Public Sub New(ByVal ct As valTblState)
        StateTable = ct
    End Sub
    Overrides ReadOnly Property Identity As Integer
        Get
            Return StateID
        End Get
    End Property

    Public Overrides Property DataSource As Object
        Get

            ' Exposes the row untyped; the setter expects a valTblState.
            Return StateTable

        End Get
        Set(value As Object)

            StateTable = value

        End Set
    End Property

    Public Property StateTable As valTblState
        Get
            Return _StateTable
        End Get
        Set(value As valTblState)
            _StateTable = value
        End Set
    End Property


    Public ReadOnly Property StateID As Integer
        Get
            If _StateTable Is Nothing Then
                Return 0
            Else
                ' A null key reads as 0, the same value a row that has not been inserted reports.
                Return nz(_StateTable.StateID, 0)
            End If
        End Get
    End Property

    Public Property Name As String
        Get
            If _StateTable Is Nothing Then
                Return ""
            Else
                Return _StateTable.StateName.IfNull("")
            End If
        End Get
        Set(value As String)
            ' Compares against the getter, so a null name counts as "" and setting "" causes no
            ' change.
            If Name <> value Then
                HasChanged = True
                _StateTable.StateName = value
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Public Property Abbreviation As String
        Get
            ' Returned in upper case whatever is stored.
            Return StateTable.State_Province.IfNull("").ToUpper
        End Get
        Set(value As String)
            ' The check compares the upper-case getter with the raw value, so setting "ny" over a
            ' stored "NY" still marks a Major change, though the stored text stays "NY".
            If Abbreviation <> value Then
                HasChanged = True
                StateTable.State_Province = value.ToUpper
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property


    Public Property CountryID As Integer
        Get
            Return StateTable.CountryID.GetValueOrDefault(0)
        End Get
        Set(value As Integer)
            ' A null column always counts as a change: with CountryID null, setting 0 writes 0 and
            ' flags Major, even though the getter already returned 0.
            If Not StateTable.CountryID.HasValue OrElse CountryID <> value Then
                HasChanged = True
                StateTable.CountryID = value
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Public Property NeedsAttention As Boolean
        Get
            Return StateTable.NeedsAttention.GetValueOrDefault(False)
        End Get
        Set(value As Boolean)
            ' The same null rule applies here, but edits count only as Minor severity.
            If Not StateTable.NeedsAttention.HasValue OrElse StateTable.NeedsAttention.GetValueOrDefault(False) <> value Then
                HasChanged = True
                StateTable.NeedsAttention = value
                ChangeSeverity = SeverityLevel.Minor
            End If
        End Set
    End Property


#Region "IDisposable Support"
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            ' The row is released only on the first call; later calls just keep disposedValue set.
            _StateTable = Nothing
        End If
        disposedValue = True
    End Sub


#End Region

End Class
