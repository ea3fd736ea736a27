' Maps one late-charge record for LINQ to SQL, holding invoice and contact links, fee and
' chargeable amounts, dates, and period values paired with unit codes. Properties keep their
' values in private fields named as Column storage, so loading a row fills the fields without
' raising any events. Each setter sends PropertyChanging, stores the value and sends
' PropertyChanged only when the new value differs from the stored one, which is what change
' tracking relies on before the data context submits updates.
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

<Table(Name:="")> _
Public Class tblInvoiceLateCharge
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    Dim _ID As Integer
    ''' <summary>
    ''' The database fills the key on insert, so a new object can be added with ID still at 0 and
    ''' will carry the generated value once changes are submitted.
    ''' </summary>
    <Column(Storage:="_ID", DbType:="int", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)> _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            If ((Me._ID = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    Dim _InvoiceID As Integer
    ''' <summary>
    ''' A plain Integer rather than Nullable, so this property cannot represent a missing link; an
    ''' unset value stays 0 and is written as 0.
    ''' </summary>
    <Column(Storage:="_InvoiceID", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property InvoiceID() As Integer
        Get
            Return Me._InvoiceID
        End Get
        Set(ByVal value As Integer)
            If ((Me._InvoiceID = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._InvoiceID = value
                Me.SendPropertyChanged("InvoiceID")
            End If
        End Set
    End Property

    Dim _InvoiceContactID As Integer
    <Column(Storage:="_InvoiceContactID", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property InvoiceContactID() As Integer
        Get
            Return _InvoiceContactID
        End Get
        Set(ByVal value As Integer)
            If ((Me._InvoiceContactID = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._InvoiceContactID = value
                Me.SendPropertyChanged("InvoiceContactID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Double maps to SQL float, so amounts are binary floating point and may not hold decimal
    ''' fractions exactly; for example 0.1 plus 0.2 is not exactly 0.3.
    ''' </summary>
    Dim _LateFeeAmount As Double
    <Column(Storage:="_LateFeeAmount", DbType:="float", UpdateCheck:=UpdateCheck.Never)> _
    Public Property LateFeeAmount() As Double
        Get
            Return Me._LateFeeAmount
        End Get
        Set(ByVal value As Double)
            ' The comparison is exact, so a value differing only in its last bit still counts as a
            ' change, and because NaN never equals itself, assigning NaN raises both events every
            ' time.
            If ((Me._LateFeeAmount = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._LateFeeAmount = value
                Me.SendPropertyChanged("LateFeeAmount")
            End If
        End Set
    End Property

    Dim _LateFeeAssessDate As DateTime
    <Column(Storage:="_LateFeeAssessDate", DbType:="Datetime", UpdateCheck:=UpdateCheck.Never)> _
    Public Property LateFeeAssessDate() As DateTime
        Get
            Return Me._LateFeeAssessDate
        End Get
        Set(ByVal value As DateTime)
            ' DateTime equality compares ticks only and ignores Kind, so assigning the same tick
            ' count marked Utc over a Local value raises no events and leaves the stored Kind
            ' unchanged.
            If ((Me._LateFeeAssessDate = value) _
        = False) Then
                Me.SendPropertyChanging()
                Me._LateFeeAssessDate = value
                Me.SendPropertyChanged("LateFeeAssessDate")
            End If
        End Set
    End Property


    Dim _LateFeeInterestRate As Double
    <Column(Storage:="_LateFeeInterestRate", DbType:="float", UpdateCheck:=UpdateCheck.Never)> _
    Public Property LateFeeInterestRate() As Double
        Get
            Return Me._LateFeeInterestRate
        End Get
        Set(ByVal value As Double)
            If ((Me._LateFeeInterestRate = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._LateFeeInterestRate = value
                Me.SendPropertyChanged("LateFeeInterestRate")
            End If
        End Set
    End Property

    Dim _LateInvoiceID As Integer
    <Column(Storage:="_LateInvoiceID", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property LateInvoiceID() As Integer
        Get
            Return Me._LateInvoiceID
        End Get
        Set(ByVal value As Integer)
            If ((Me._LateInvoiceID = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._LateInvoiceID = value
                Me.SendPropertyChanged("LateInvoiceID")
            End If
        End Set
    End Property

    Dim _LateInvoiceNumber As Integer
    <Column(Storage:="_LateInvoiceNumber", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property LateInvoiceNumber() As Integer
        Get
            Return Me._LateInvoiceNumber
        End Get
        Set(ByVal value As Integer)
            If ((Me._LateInvoiceNumber = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._LateInvoiceNumber = value
                Me.SendPropertyChanged("LateInvoiceNumber")
            End If
        End Set
    End Property

    Dim _LateInvoiceChargeableAmount As Double
    <Column(Storage:="_LateInvoiceChargeableAmount", DbType:="float", UpdateCheck:=UpdateCheck.Never)> _
    Public Property LateInvoiceChargeableAmount() As Double
        Get
            Return Me._LateInvoiceChargeableAmount
        End Get
        Set(ByVal value As Double)
            If ((Me._LateInvoiceChargeableAmount = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._LateInvoiceChargeableAmount = value
                Me.SendPropertyChanged("LateInvoiceChargeableAmount")
            End If
        End Set
    End Property

    Dim _LateInvoiceDate As DateTime
    <Column(Storage:="_LateInvoiceDate", DbType:="datetime", UpdateCheck:=UpdateCheck.Never)> _
    Public Property LateInvoiceDate() As DateTime
        Get
            Return Me._LateInvoiceDate
        End Get
        Set(ByVal value As DateTime)
            If ((Me._LateInvoiceDate = value) _
        = False) Then
                Me.SendPropertyChanging()
                Me._LateInvoiceDate = value
                Me.SendPropertyChanged("LateInvoiceDate")
            End If
        End Set
    End Property

    Dim _GracePeriodDays As Integer
    ''' <summary>
    ''' The column name comes from the attributed property, GracePeriodValue, while the storage
    ''' field is _GracePeriodDays; LINQ to SQL reads and writes that field directly, and the setter
    ''' reports the change under the property name, which is the name change tracking and data
    ''' binding look up.
    ''' </summary>
    <Column(Storage:="_GracePeriodDays", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property GracePeriodValue() As Integer
        Get
            Return Me._GracePeriodDays
        End Get
        Set(ByVal value As Integer)
            If ((Me._GracePeriodDays = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._GracePeriodDays = value
                Me.SendPropertyChanged("GracePeriodValue")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the interest period unit below, this unit is a plain Integer, so a row always carries
    ''' a number here and an unset value is 0.
    ''' </summary>
    Dim _GracePeriodUnit As Integer
    <Column(Storage:="_GracePeriodUnit", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property GracePeriodUnit() As Integer
        Get
            Return Me._GracePeriodUnit
        End Get
        Set(ByVal value As Integer)
            If ((Me._GracePeriodUnit = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._GracePeriodUnit = value
                Me.SendPropertyChanged("GracePeriodUnit")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing here is saved as SQL NULL, which stays distinct from a period of 0.
    ''' </summary>
    Dim _LateFeeInterestPeriod As Nullable(Of Integer)
    <Column(Storage:="_LateFeeInterestPeriod", DbType:="Int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property LateFeeInterestPeriod() As Nullable(Of Integer)
        Get
            Return Me._LateFeeInterestPeriod
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Equals is used instead of = because in Visual Basic = with a Nothing operand yields
            ' Nothing, which If treats as False, so the = False form would never detect a change
            ' to or from Nothing.
            If ((Me._LateFeeInterestPeriod.Equals(value)) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._LateFeeInterestPeriod = value
                Me.SendPropertyChanged("LateFeeInterestPeriod")
            End If
        End Set
    End Property

    Dim _LateFeeInterestPeriodUnit As Nullable(Of Integer)
    <Column(Storage:="_LateFeeInterestPeriodUnit", DbType:="Int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property LateFeeInterestPeriodUnit() As Nullable(Of Integer)
        Get
            Return Me._LateFeeInterestPeriodUnit
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Setting Nothing to 2 raises both events, 2 to 2 raises none, and Nothing to Nothing
            ' raises none.
            If ((Me._LateFeeInterestPeriodUnit.Equals(value)) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._LateFeeInterestPeriodUnit = value
                Me.SendPropertyChanged("LateFeeInterestPeriodUnit")
            End If
        End Set
    End Property


    ''' <summary>
    ''' The class declares its own events and shared args rather than inheriting them, so the
    ''' notification pattern is repeated in each entity class and must be kept in step by hand.
    ''' </summary>
    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Only this notification names the property, so a handler that needs to know which value
    ''' changed has to use PropertyChanged rather than PropertyChanging.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
