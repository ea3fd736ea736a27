' Maps one row of a LINQ to SQL table onto an entity of integer, money, date, bit and text
' columns, using nullable .NET types where the column may hold NULL. Reads go straight to private
' storage fields. Every setter follows one sequence: return if equal, raise PropertyChanging,
' assign, then raise PropertyChanged naming the property. When a DataContext materializes rows it
' fills the storage fields directly, so only later assignments raise events. Its change tracker
' relies on the PropertyChanging raised before each assignment to capture original values for
' SubmitChanges. No code here relates one column to another.
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

''' <summary>
''' With no Name given, the table name defaults to the class name, tblAPXRecurringPaymentSchedule.
''' </summary>
<Table()>
Public Class tblAPXRecurringPaymentSchedule
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    ''' <summary>
    ''' Every instance and every property share this single args object. It names no property, so
    ''' PropertyChanging handlers learn only which entity is changing, not which member.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs =
        New PropertyChangingEventArgs(String.Empty)

    ''' <summary>
    ''' Fields of non-nullable types (ID, ContactID, StartDate and the recurrence pattern) always
    ''' hold a value, 0 or Date.MinValue on a new instance. The nullable ones start as Nothing and
    ''' map to NULL.
    ''' </summary>
    Private _ID As Integer
    Private _Description As String
    Private _ContactID As Integer
    Private _StartDate As Date
    Private _PaymentAmount As System.Nullable(Of Decimal)
    Private _TotalAmount As System.Nullable(Of Decimal)
    Private _ReoccurrencePattern As Integer
    Private _EndDate As System.Nullable(Of Date)
    Private _NumberOfPayments As System.Nullable(Of Integer)
    Private _DayOfWeek As System.Nullable(Of Integer)
    Private _IsPayOnLastDayOfMonth As System.Nullable(Of Boolean)
    Private _DayOfMonth As System.Nullable(Of Integer)
    Private _Month As System.Nullable(Of Integer)
    Private _APXScheduleIdentifier As String
    Private _Suspended As System.Nullable(Of Boolean)
    Private _ExpireDate As System.Nullable(Of Date)
    Private _Expired As System.Nullable(Of Boolean)
    Private _NextPaymentDate As System.Nullable(Of Date)
    Private _SelectedPaymentMethodID As String
    Private _SelectedPayerID As String
    Private _SelectedMerchantProfileID As String
    Private _SelectedMerchantID As String
    Private _StaffNotificationEmail As String
    Private _Completed As System.Nullable(Of Boolean)
    Private _NumberOfSuccessfulPayments As System.Nullable(Of Integer)
    Private _TotalCharged As System.Nullable(Of Decimal)
    Private _SuspensionPending As System.Nullable(Of Boolean)
    Private _Failing As System.Nullable(Of Boolean)
    Private _Failed As System.Nullable(Of Boolean)
    Private _Migrated As System.Nullable(Of Boolean)
    Private _FailedMigration As System.Nullable(Of Boolean)
    Private _FailedMigrationMessage As String

    ''' <summary>
    ''' LINQ to SQL calls this parameterless constructor when it creates entities for the rows it
    ''' reads, then sets their storage fields.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The identity column generates ID, and AutoSync.OnInsert reads it back into _ID after an
    ''' insert, so a new entity shows 0 until SubmitChanges. Every column in the class is marked
    ''' UpdateCheck.Never. Updates are therefore matched on the primary key alone, and a concurrent
    ''' edit of another column is overwritten instead of being reported as a conflict.
    ''' </summary>
    <Column(Storage:="_ID", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True,
     IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)>
    Public Property ID As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            ' Equal values return early. Assigning what a property already holds raises nothing
            ' and leaves the entity unmodified in the tracker.
            If ((Me._ID = value) _
                = False) Then
                ' The changing notification must come before the assignment, because a tracking
                ' DataContext takes its snapshot of the entity while the old value is still in
                ' place.
                Me.SendPropertyChanging()
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' No CanBeNull setting is given, so the default allows this column, and Description, to be
    ''' Nothing.
    ''' </summary>
    <Column(Storage:="_Description", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property Description As String
        Get
            Return Me._Description
        End Get
        Set(ByVal value As String)
            ' Two-argument String.Equals handles Nothing on either side. Nothing to Nothing is
            ' equal, but Nothing to "" is not, so assigning "" to an unset description raises both
            ' events.
            If (String.Equals(Me._Description, value) = False) Then
                Me.SendPropertyChanging()
                Me._Description = value
                Me.SendPropertyChanged("Description")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The column is mapped as Int but held in a non-nullable Integer, so this property cannot
    ''' represent NULL.
    ''' </summary>
    <Column(Storage:="_ContactID", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property ContactID As Integer
        Get
            Return Me._ContactID
        End Get
        Set(ByVal value As Integer)
            If ((Me._ContactID = value) _
                = False) Then
                Me.SendPropertyChanging()
                Me._ContactID = value
                Me.SendPropertyChanged("ContactID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date.MinValue, the default on a new instance, is below the earliest date SQL Server's
    ''' DateTime accepts (1753). StartDate therefore needs a real value before the row is inserted.
    ''' </summary>
    <Column(Storage:="_StartDate", DbType:="DateTime", UpdateCheck:=UpdateCheck.Never)>
    Public Property StartDate As Date
        Get
            Return Me._StartDate
        End Get
        Set(ByVal value As Date)
            ' Date equality compares ticks only. Two values with the same ticks but a different
            ' Kind count as equal and raise no events.
            If ((Me._StartDate = value) _
                = False) Then
                Me.SendPropertyChanging()
                Me._StartDate = value
                Me.SendPropertyChanged("StartDate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Money keeps four decimal places, so a Decimal with more digits, such as 10.123456, is not
    ''' stored exactly.
    ''' </summary>
    <Column(Storage:="_PaymentAmount", DbType:="Money", UpdateCheck:=UpdateCheck.Never)>
    Public Property PaymentAmount As Decimal?
        Get
            Return Me._PaymentAmount
        End Get
        Set(ByVal value As Decimal?)
            ' Nullable(Of Decimal).Equals compares numerically once both sides have values.
            ' Changing 10.5 to 10.50 raises no events, while changing Nothing to 0 does.
            If (Me._PaymentAmount.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._PaymentAmount = value
                Me.SendPropertyChanged("PaymentAmount")
            End If
        End Set
    End Property

    <Column(Storage:="_TotalAmount", DbType:="Money", UpdateCheck:=UpdateCheck.Never)>
    Public Property TotalAmount As Decimal?
        Get
            Return Me._TotalAmount
        End Get
        Set(ByVal value As Decimal?)
            If (Me._TotalAmount.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._TotalAmount = value
                Me.SendPropertyChanged("TotalAmount")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The column name comes from the property, RecurrencePattern, not from the differently spelled
    ''' storage field. Renaming the property would change which column is mapped.
    ''' </summary>
    <Column(Storage:="_ReoccurrencePattern", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property RecurrencePattern As Integer
        Get
            Return Me._ReoccurrencePattern
        End Get
        Set(ByVal value As Integer)
            If ((Me._ReoccurrencePattern = value) _
                = False) Then
                Me.SendPropertyChanging()
                Me._ReoccurrencePattern = value
                Me.SendPropertyChanged("RecurrencePattern")
            End If
        End Set
    End Property

    <Column(Storage:="_EndDate", DbType:="DateTime", UpdateCheck:=UpdateCheck.Never)>
    Public Property EndDate As Date?
        Get
            Return Me._EndDate
        End Get
        Set(ByVal value As Date?)
            ' Nothing against Nothing is equal, so clearing an EndDate that is already empty
            ' raises nothing. Nothing against any date counts as a change.
            If (Me._EndDate.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._EndDate = value
                Me.SendPropertyChanged("EndDate")
            End If
        End Set
    End Property

    <Column(Storage:="_NumberOfPayments", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property NumberOfPayments As Integer?
        Get
            Return Me._NumberOfPayments
        End Get
        Set(ByVal value As Integer?)
            ' Nothing and 0 are distinct values here, so setting NumberOfPayments to 0 on a new
            ' instance is a tracked change.
            If (Me._NumberOfPayments.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._NumberOfPayments = value
                Me.SendPropertyChanged("NumberOfPayments")
            End If
        End Set
    End Property

    <Column(Storage:="_DayOfWeek", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property DayOfWeek As Integer?
        Get
            Return Me._DayOfWeek
        End Get
        Set(ByVal value As Integer?)
            If (Me._DayOfWeek.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._DayOfWeek = value
                Me.SendPropertyChanged("DayOfWeek")
            End If
        End Set
    End Property

    <Column(Storage:="_IsPayOnLastDayOfMonth", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property IsPayOnLastDayOfMonth As Boolean?
        Get
            Return Me._IsPayOnLastDayOfMonth
        End Get
        Set(ByVal value As Boolean?)
            ' The Bit column maps to a three-state Boolean?. Nothing, False and True all differ,
            ' so assigning False to an unset flag raises both events.
            If (Me._IsPayOnLastDayOfMonth.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._IsPayOnLastDayOfMonth = value
                Me.SendPropertyChanged("IsPayOnLastDayOfMonth")
            End If
        End Set
    End Property

    <Column(Storage:="_DayOfMonth", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property DayOfMonth As Integer?
        Get
            Return Me._DayOfMonth
        End Get
        Set(ByVal value As Integer?)
            If (Me._DayOfMonth.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._DayOfMonth = value
                Me.SendPropertyChanged("DayOfMonth")
            End If
        End Set
    End Property

    <Column(Storage:="_Month", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property Month As Integer?
        Get
            Return Me._Month
        End Get
        Set(ByVal value As Integer?)
            If (Me._Month.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._Month = value
                Me.SendPropertyChanged("Month")
            End If
        End Set
    End Property

    <Column(Storage:="_APXScheduleIdentifier", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property APXScheduleIdentifier As String
        Get
            Return Me._APXScheduleIdentifier
        End Get
        Set(ByVal value As String)
            ' The comparison is ordinal and case-sensitive, so an identifier that differs only in
            ' letter case, "ab12" against "AB12", counts as a new value.
            If (String.Equals(Me._APXScheduleIdentifier, value) = False) Then
                Me.SendPropertyChanging()
                Me._APXScheduleIdentifier = value
                Me.SendPropertyChanged("APXScheduleIdentifier")
            End If
        End Set
    End Property

    <Column(Storage:="_Suspended", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property Suspended As Boolean?
        Get
            Return Me._Suspended
        End Get
        Set(ByVal value As Boolean?)
            If (Me._Suspended.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._Suspended = value
                Me.SendPropertyChanged("Suspended")
            End If
        End Set
    End Property

    <Column(Storage:="_ExpireDate", DbType:="DateTime", UpdateCheck:=UpdateCheck.Never)>
    Public Property ExpireDate As Date?
        Get
            Return Me._ExpireDate
        End Get
        Set(ByVal value As Date?)
            If (Me._ExpireDate.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._ExpireDate = value
                Me.SendPropertyChanged("ExpireDate")
            End If
        End Set
    End Property

    <Column(Storage:="_Expired", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property Expired As Boolean?
        Get
            Return Me._Expired
        End Get
        Set(ByVal value As Boolean?)
            If (Me._Expired.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._Expired = value
                Me.SendPropertyChanged("Expired")
            End If
        End Set
    End Property

    <Column(Storage:="_NextPaymentDate", DbType:="DateTime", UpdateCheck:=UpdateCheck.Never)>
    Public Property NextPaymentDate As Date?
        Get
            Return Me._NextPaymentDate
        End Get
        Set(ByVal value As Date?)
            ' Like the other Date? columns, NextPaymentDate maps NULL to Nothing, and the
            ' comparison treats two empty values as unchanged.
            If (Me._NextPaymentDate.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._NextPaymentDate = value
                Me.SendPropertyChanged("NextPaymentDate")
            End If
        End Set
    End Property

    <Column(Storage:="_SelectedPaymentMethodID", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property SelectedPaymentMethodID As String
        Get
            Return Me._SelectedPaymentMethodID
        End Get
        Set(ByVal value As String)
            ' Each of the Selected*ID columns is free nvarchar(max) text. Nothing in this class
            ' checks its format or whether it refers to anything.
            If (String.Equals(Me._SelectedPaymentMethodID, value) = False) Then
                Me.SendPropertyChanging()
                Me._SelectedPaymentMethodID = value
                Me.SendPropertyChanged("SelectedPaymentMethodID")
            End If
        End Set
    End Property

    <Column(Storage:="_SelectedPayerID", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property SelectedPayerID As String
        Get
            Return Me._SelectedPayerID
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._SelectedPayerID, value) = False) Then
                Me.SendPropertyChanging()
                Me._SelectedPayerID = value
                Me.SendPropertyChanged("SelectedPayerID")
            End If
        End Set
    End Property

    <Column(Storage:="_SelectedMerchantProfileID", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property SelectedMerchantProfileID As String
        Get
            Return Me._SelectedMerchantProfileID
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._SelectedMerchantProfileID, value) = False) Then
                Me.SendPropertyChanging()
                Me._SelectedMerchantProfileID = value
                Me.SendPropertyChanged("SelectedMerchantProfileID")
            End If
        End Set
    End Property

    <Column(Storage:="_SelectedMerchantID", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property SelectedMerchantID As String
        Get
            Return Me._SelectedMerchantID
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._SelectedMerchantID, value) = False) Then
                Me.SendPropertyChanging()
                Me._SelectedMerchantID = value
                Me.SendPropertyChanged("SelectedMerchantID")
            End If
        End Set
    End Property

    <Column(Storage:="_StaffNotificationEmail", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property StaffNotificationEmail As String
        Get
            Return Me._StaffNotificationEmail
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._StaffNotificationEmail, value) = False) Then
                Me.SendPropertyChanging()
                Me._StaffNotificationEmail = value
                Me.SendPropertyChanged("StaffNotificationEmail")
            End If
        End Set
    End Property

    <Column(Storage:="_Completed", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property Completed As Boolean?
        Get
            Return Me._Completed
        End Get
        Set(ByVal value As Boolean?)
            ' No setter touches another flag. Completed, Suspended, Expired, Failing and Failed
            ' can all be True at once unless the caller prevents it.
            If (Me._Completed.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._Completed = value
                Me.SendPropertyChanged("Completed")
            End If
        End Set
    End Property

    <Column(Storage:="_NumberOfSuccessfulPayments", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property NumberOfSuccessfulPayments As Integer?
        Get
            Return Me._NumberOfSuccessfulPayments
        End Get
        Set(ByVal value As Integer?)
            ' The count is stored as given, and it is not derived from TotalCharged or
            ' PaymentAmount.
            If (Me._NumberOfSuccessfulPayments.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._NumberOfSuccessfulPayments = value
                Me.SendPropertyChanged("NumberOfSuccessfulPayments")
            End If
        End Set
    End Property

    <Column(Storage:="_TotalCharged", DbType:="Money", UpdateCheck:=UpdateCheck.Never)>
    Public Property TotalCharged As Decimal?
        Get
            Return Me._TotalCharged
        End Get
        Set(ByVal value As Decimal?)
            ' TotalCharged is kept separately from the payment count. For example, three
            ' successful payments of 10.00 do not by themselves set this to 30.00.
            If (Me._TotalCharged.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._TotalCharged = value
                Me.SendPropertyChanged("TotalCharged")
            End If
        End Set
    End Property

    <Column(Storage:="_SuspensionPending", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property SuspensionPending As Boolean?
        Get
            Return Me._SuspensionPending
        End Get
        Set(ByVal value As Boolean?)
            If (Me._SuspensionPending.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._SuspensionPending = value
                Me.SendPropertyChanged("SuspensionPending")
            End If
        End Set
    End Property

    <Column(Storage:="_Failing", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property Failing As Boolean?
        Get
            Return Me._Failing
        End Get
        Set(ByVal value As Boolean?)
            If (Me._Failing.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._Failing = value
                Me.SendPropertyChanged("Failing")
            End If
        End Set
    End Property

    <Column(Storage:="_Failed", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property Failed As Boolean?
        Get
            Return Me._Failed
        End Get
        Set(ByVal value As Boolean?)
            If (Me._Failed.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._Failed = value
                Me.SendPropertyChanged("Failed")
            End If
        End Set
    End Property

    <Column(Storage:="_Migrated", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property Migrated As Boolean?
        Get
            Return Me._Migrated
        End Get
        Set(ByVal value As Boolean?)
            If (Me._Migrated.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._Migrated = value
                Me.SendPropertyChanged("Migrated")
            End If
        End Set
    End Property

    <Column(Storage:="_FailedMigration", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property FailedMigration As Boolean?
        Get
            Return Me._FailedMigration
        End Get
        Set(ByVal value As Boolean?)
            If (Me._FailedMigration.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._FailedMigration = value
                Me.SendPropertyChanged("FailedMigration")
            End If
        End Set
    End Property

    <Column(Storage:="_FailedMigrationMessage", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property FailedMigrationMessage As String
        Get
            Return Me._FailedMigrationMessage
        End Get
        Set(ByVal value As String)
            ' The message column holds free text, and it is independent of the FailedMigration
            ' flag above.
            If (String.Equals(Me._FailedMigrationMessage, value) = False) Then
                Me.SendPropertyChanging()
                Me._FailedMigrationMessage = value
                Me.SendPropertyChanged("FailedMigrationMessage")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' This is Overridable so a subclass can replace the notification. PropertyChangingEvent is the
    ''' hidden delegate field VB declares for the event, and it is Nothing when no handler is
    ''' attached.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing) _
                    = True) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the changing notification, this builds a new args object on each call so that it
    ''' carries the property name. The name must match the public property for bindings and
    ''' listeners to react.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If ((Not (Me.PropertyChangedEvent) Is Nothing) _
                    = True) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
