Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.valTblHolidays. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.valTblHolidays")>  _
Partial Public Class valTblHoliday
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldHolidayID As Integer
    
    Private _BackgroundImage As Byte()
    
    Private _fldHolidayCategory As System.Nullable(Of Integer)
    
    Private _fldHolidayDate As System.Nullable(Of Date)
    
    Private _fldHolidayDay As System.Nullable(Of Integer)
    
    Private _fldHolidayMonth As System.Nullable(Of Integer)
    
    Private _fldHolidayName As String
    
    Private _fldHolidayShow As System.Nullable(Of Boolean)
    
    Private _fldHolidayType As System.Nullable(Of Integer)
    
    Private _fldHolidayWeek As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHolidayID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHolidayID() As Integer
        Get
            Return Me._fldHolidayID
        End Get
        Set
            If ((Me._fldHolidayID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldHolidayID = value
                Me.SendPropertyChanged("fldHolidayID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BackgroundImage", DbType:="VarBinary(MAX)", CanBeNull:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property BackgroundImage() As Byte()
        Get
            Return Me._BackgroundImage
        End Get
        Set
            If (Object.Equals(Me._BackgroundImage, value) = false) Then
                Me.SendPropertyChanging
                Me._BackgroundImage = value
                Me.SendPropertyChanged("BackgroundImage")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHolidayCategory", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHolidayCategory() As System.Nullable(Of Integer)
        Get
            Return Me._fldHolidayCategory
        End Get
        Set
            If (Me._fldHolidayCategory.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldHolidayCategory = value
                Me.SendPropertyChanged("fldHolidayCategory")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHolidayDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHolidayDate() As System.Nullable(Of Date)
        Get
            Return Me._fldHolidayDate
        End Get
        Set
            If (Me._fldHolidayDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldHolidayDate = value
                Me.SendPropertyChanged("fldHolidayDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHolidayDay", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHolidayDay() As System.Nullable(Of Integer)
        Get
            Return Me._fldHolidayDay
        End Get
        Set
            If (Me._fldHolidayDay.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldHolidayDay = value
                Me.SendPropertyChanged("fldHolidayDay")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHolidayMonth", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHolidayMonth() As System.Nullable(Of Integer)
        Get
            Return Me._fldHolidayMonth
        End Get
        Set
            If (Me._fldHolidayMonth.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldHolidayMonth = value
                Me.SendPropertyChanged("fldHolidayMonth")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHolidayName", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHolidayName() As String
        Get
            Return Me._fldHolidayName
        End Get
        Set
            If (String.Equals(Me._fldHolidayName, value) = false) Then
                Me.SendPropertyChanging
                Me._fldHolidayName = value
                Me.SendPropertyChanged("fldHolidayName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHolidayShow", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHolidayShow() As System.Nullable(Of Boolean)
        Get
            Return Me._fldHolidayShow
        End Get
        Set
            If (Me._fldHolidayShow.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldHolidayShow = value
                Me.SendPropertyChanged("fldHolidayShow")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHolidayType", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHolidayType() As System.Nullable(Of Integer)
        Get
            Return Me._fldHolidayType
        End Get
        Set
            If (Me._fldHolidayType.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldHolidayType = value
                Me.SendPropertyChanged("fldHolidayType")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHolidayWeek", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHolidayWeek() As System.Nullable(Of Integer)
        Get
            Return Me._fldHolidayWeek
        End Get
        Set
            If (Me._fldHolidayWeek.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldHolidayWeek = value
                Me.SendPropertyChanged("fldHolidayWeek")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, valTblHoliday.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
