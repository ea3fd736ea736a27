Imports System.Xml.Serialization
''' <summary>
''' A list of expense definition items. HasChanged reports whether any item's setter has recorded a
''' change; nothing in this class clears those flags.
''' </summary>
Public Class ExpenseDefinitionItemManager
    Inherits List(Of ExpenseDefinitionItem)

    ''' <summary>
    ''' Each setter compares the incoming value with the current property value. It writes the field
    ''' and raises _hasChanged only when they differ, so assigning a value the item already holds
    ''' leaves the flag untouched.
    ''' </summary>
    Public Class ExpenseDefinitionItem
        Private _expenseCodeID As Integer
        Private _useFixedAmount As Boolean
        Private _usePercentAmount As Boolean
        Private _fixedAmount As Double
        Private _percentVariable As Double
        Private _note As String
        ''' <summary>
        ''' The field is public so the outer list's HasChanged can read it, and XmlIgnore keeps it
        ''' out of the XML. XmlSerializer fills properties through their setters, so any
        ''' deserialized value that differs from the field default sets this flag to True.
        ''' </summary>
        <XmlIgnore()> _
        Public _hasChanged As Boolean = False
#Region "Properties"
        ''' <summary>
        ''' Serialized as an attribute on the item element rather than as a child element.
        ''' </summary>
        <XmlAttribute()> _
        Public Property ExpenseCodeID() As Integer
            Get
                Return nz(_expenseCodeID, 0)
            End Get
            Set(ByVal value As Integer)
                ' Compares against the getter rather than the raw field, so the test uses the same
                ' value callers read.
                If value <> ExpenseCodeID Then
                    _expenseCodeID = value
                    _hasChanged = True
                End If
            End Set
        End Property
        <XmlAttribute()> _
        Public Property UseFixedAmount() As Boolean
            Get
                Return nz(_useFixedAmount, False)
            End Get
            Set(ByVal value As Boolean)
                If value <> UseFixedAmount Then
                    _useFixedAmount = value
                    _hasChanged = True
                End If
            End Set
        End Property
        <XmlAttribute()> _
        Public Property ExpenseFixedAmount() As Double
            Get
                Return nz(_fixedAmount, 0.00)
            End Get
            Set(ByVal value As Double)
                If value <> ExpenseFixedAmount Then
                    _fixedAmount = value
                    _hasChanged = True
                End If
            End Set
        End Property
        <XmlAttribute()> _
        Public Property UsePercentage() As Boolean
            Get
                Return nz(_usePercentAmount, False)
            End Get
            Set(ByVal value As Boolean)
                If value <> UsePercentage Then
                    _usePercentAmount = value
                    _hasChanged = True
                End If
            End Set
        End Property

        <XmlAttribute()> _
        Public Property ExpensePercentVariable() As Double
            Get
                Return nz(_percentVariable, 0.00)
            End Get
            Set(ByVal value As Double)
                If value <> ExpensePercentVariable Then
                    _percentVariable = value
                    _hasChanged = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' Without XmlAttribute, the serializer writes the note as a child element. VB string
        ''' comparison treats Nothing and "" as equal, so assigning "" to an unset note does not
        ''' raise the flag.
        ''' </summary>
        Public Property ExpenseNote() As String
            Get
                Return nz(_note, "")
            End Get
            Set(ByVal value As String)
                If value <> _note Then
                    _note = value
                    _hasChanged = True
                End If
            End Set
        End Property
#End Region

    End Class
    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor to rebuild the list.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' True once any item's flag is set; an empty list gives False.
    ''' </summary>
    Public Function HasChanged() As Boolean
        Return (Me.Where(Function(x) x._hasChanged)).Count > 0
    End Function
End Class
