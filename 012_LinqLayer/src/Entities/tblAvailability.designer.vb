Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblAvailability. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblAvailability")>  _
Partial Public Class tblAvailability
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldAvailabilityID As Integer
    
    Private _fldAvailable As System.Nullable(Of Boolean)
    
    Private _fldBegin As System.Nullable(Of Date)
    
    Private _fldBeginDate As System.Nullable(Of Date)
    
    Private _fldBeginTime As System.Nullable(Of Date)
    
    Private _fldCategoryID As System.Nullable(Of Integer)
    
    Private _fldCategoryTypeID As System.Nullable(Of Integer)
    
    Private _fldDayOfWeek As System.Nullable(Of Integer)
    
    Private _fldDuration As System.Nullable(Of Double)
    
    Private _fldEnd As System.Nullable(Of Date)
    
    Private _fldEndDate As System.Nullable(Of Date)
    
    Private _fldEndTime As System.Nullable(Of Date)
    
    Private _fldEntityID As System.Nullable(Of Integer)
    
    Private _fldEntityTypeID As System.Nullable(Of Integer)
    
    Private _fldGradeID As System.Nullable(Of Integer)
    
    Private _fldRequired As System.Nullable(Of Boolean)
    
    Private _fldStrength As System.Nullable(Of Single)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAvailabilityID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAvailabilityID() As Integer
        Get
            Return Me._fldAvailabilityID
        End Get
        Set
            If ((Me._fldAvailabilityID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldAvailabilityID = value
                Me.SendPropertyChanged("fldAvailabilityID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAvailable", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAvailable() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAvailable
        End Get
        Set
            If (Me._fldAvailable.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAvailable = value
                Me.SendPropertyChanged("fldAvailable")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBegin", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBegin() As System.Nullable(Of Date)
        Get
            Return Me._fldBegin
        End Get
        Set
            If (Me._fldBegin.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBegin = value
                Me.SendPropertyChanged("fldBegin")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBeginDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBeginDate() As System.Nullable(Of Date)
        Get
            Return Me._fldBeginDate
        End Get
        Set
            If (Me._fldBeginDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBeginDate = value
                Me.SendPropertyChanged("fldBeginDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBeginTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBeginTime() As System.Nullable(Of Date)
        Get
            Return Me._fldBeginTime
        End Get
        Set
            If (Me._fldBeginTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBeginTime = value
                Me.SendPropertyChanged("fldBeginTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCategoryID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCategoryID() As System.Nullable(Of Integer)
        Get
            Return Me._fldCategoryID
        End Get
        Set
            If (Me._fldCategoryID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCategoryID = value
                Me.SendPropertyChanged("fldCategoryID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCategoryTypeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCategoryTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldCategoryTypeID
        End Get
        Set
            If (Me._fldCategoryTypeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCategoryTypeID = value
                Me.SendPropertyChanged("fldCategoryTypeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDayOfWeek", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDayOfWeek() As System.Nullable(Of Integer)
        Get
            Return Me._fldDayOfWeek
        End Get
        Set
            If (Me._fldDayOfWeek.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDayOfWeek = value
                Me.SendPropertyChanged("fldDayOfWeek")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDuration", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDuration() As System.Nullable(Of Double)
        Get
            Return Me._fldDuration
        End Get
        Set
            If (Me._fldDuration.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDuration = value
                Me.SendPropertyChanged("fldDuration")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEnd", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEnd() As System.Nullable(Of Date)
        Get
            Return Me._fldEnd
        End Get
        Set
            If (Me._fldEnd.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEnd = value
                Me.SendPropertyChanged("fldEnd")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEndDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEndDate() As System.Nullable(Of Date)
        Get
            Return Me._fldEndDate
        End Get
        Set
            If (Me._fldEndDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEndDate = value
                Me.SendPropertyChanged("fldEndDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEndTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEndTime() As System.Nullable(Of Date)
        Get
            Return Me._fldEndTime
        End Get
        Set
            If (Me._fldEndTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEndTime = value
                Me.SendPropertyChanged("fldEndTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEntityID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEntityID() As System.Nullable(Of Integer)
        Get
            Return Me._fldEntityID
        End Get
        Set
            If (Me._fldEntityID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEntityID = value
                Me.SendPropertyChanged("fldEntityID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEntityTypeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEntityTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldEntityTypeID
        End Get
        Set
            If (Me._fldEntityTypeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEntityTypeID = value
                Me.SendPropertyChanged("fldEntityTypeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldGradeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldGradeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldGradeID
        End Get
        Set
            If (Me._fldGradeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldGradeID = value
                Me.SendPropertyChanged("fldGradeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldRequired", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldRequired() As System.Nullable(Of Boolean)
        Get
            Return Me._fldRequired
        End Get
        Set
            If (Me._fldRequired.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldRequired = value
                Me.SendPropertyChanged("fldRequired")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStrength", DbType:="Real", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStrength() As System.Nullable(Of Single)
        Get
            Return Me._fldStrength
        End Get
        Set
            If (Me._fldStrength.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStrength = value
                Me.SendPropertyChanged("fldStrength")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, tblAvailability.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
