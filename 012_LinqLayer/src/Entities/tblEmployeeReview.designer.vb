Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblEmployeeReview. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblEmployeeReview")>  _
Partial Public Class tblEmployeeReview
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldEmployeeReviewID As Integer
    
    Private _ConclusionRatingID As System.Nullable(Of Integer)
    
    Private _fldEmployeeReviewDate As System.Nullable(Of Date)
    
    Private _fldEmployeeReviewEmpID As System.Nullable(Of Integer)
    
    Private _fldEmployeeReviewerID As System.Nullable(Of Integer)
    
    Private _fldEmployeeReviewGrade As String
    
    Private _fldEmployeeReviewNote As String
    
    Private _fldEmployeeReviewOrganization As String
    
    Private _fldEmployeeReviewOther As String
    
    Private _fldEmployeeReviewPerformance As String
    
    Private _fldEmployeeReviewPeriod As String
    
    Private _fldEmployeeReviewProductivity As String
    
    Private _fldEmployeeReviewSkills As String
    
    Private _OrganizationRatingID As System.Nullable(Of Integer)
    
    Private _PerformanceRatingID As System.Nullable(Of Integer)
    
    Private _ProductivityRatingID As System.Nullable(Of Integer)
    
    Private _SkillsRatingID As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeReviewID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeReviewID() As Integer
        Get
            Return Me._fldEmployeeReviewID
        End Get
        Set
            If ((Me._fldEmployeeReviewID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeReviewID = value
                Me.SendPropertyChanged("fldEmployeeReviewID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ConclusionRatingID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ConclusionRatingID() As System.Nullable(Of Integer)
        Get
            Return Me._ConclusionRatingID
        End Get
        Set
            If (Me._ConclusionRatingID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ConclusionRatingID = value
                Me.SendPropertyChanged("ConclusionRatingID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeReviewDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeReviewDate() As System.Nullable(Of Date)
        Get
            Return Me._fldEmployeeReviewDate
        End Get
        Set
            If (Me._fldEmployeeReviewDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeReviewDate = value
                Me.SendPropertyChanged("fldEmployeeReviewDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeReviewEmpID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeReviewEmpID() As System.Nullable(Of Integer)
        Get
            Return Me._fldEmployeeReviewEmpID
        End Get
        Set
            If (Me._fldEmployeeReviewEmpID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeReviewEmpID = value
                Me.SendPropertyChanged("fldEmployeeReviewEmpID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeReviewerID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeReviewerID() As System.Nullable(Of Integer)
        Get
            Return Me._fldEmployeeReviewerID
        End Get
        Set
            If (Me._fldEmployeeReviewerID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeReviewerID = value
                Me.SendPropertyChanged("fldEmployeeReviewerID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeReviewGrade", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeReviewGrade() As String
        Get
            Return Me._fldEmployeeReviewGrade
        End Get
        Set
            If (String.Equals(Me._fldEmployeeReviewGrade, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeReviewGrade = value
                Me.SendPropertyChanged("fldEmployeeReviewGrade")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeReviewNote", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeReviewNote() As String
        Get
            Return Me._fldEmployeeReviewNote
        End Get
        Set
            If (String.Equals(Me._fldEmployeeReviewNote, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeReviewNote = value
                Me.SendPropertyChanged("fldEmployeeReviewNote")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeReviewOrganization", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeReviewOrganization() As String
        Get
            Return Me._fldEmployeeReviewOrganization
        End Get
        Set
            If (String.Equals(Me._fldEmployeeReviewOrganization, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeReviewOrganization = value
                Me.SendPropertyChanged("fldEmployeeReviewOrganization")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeReviewOther", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeReviewOther() As String
        Get
            Return Me._fldEmployeeReviewOther
        End Get
        Set
            If (String.Equals(Me._fldEmployeeReviewOther, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeReviewOther = value
                Me.SendPropertyChanged("fldEmployeeReviewOther")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeReviewPerformance", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeReviewPerformance() As String
        Get
            Return Me._fldEmployeeReviewPerformance
        End Get
        Set
            If (String.Equals(Me._fldEmployeeReviewPerformance, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeReviewPerformance = value
                Me.SendPropertyChanged("fldEmployeeReviewPerformance")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeReviewPeriod", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeReviewPeriod() As String
        Get
            Return Me._fldEmployeeReviewPeriod
        End Get
        Set
            If (String.Equals(Me._fldEmployeeReviewPeriod, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeReviewPeriod = value
                Me.SendPropertyChanged("fldEmployeeReviewPeriod")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeReviewProductivity", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeReviewProductivity() As String
        Get
            Return Me._fldEmployeeReviewProductivity
        End Get
        Set
            If (String.Equals(Me._fldEmployeeReviewProductivity, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeReviewProductivity = value
                Me.SendPropertyChanged("fldEmployeeReviewProductivity")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeReviewSkills", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeReviewSkills() As String
        Get
            Return Me._fldEmployeeReviewSkills
        End Get
        Set
            If (String.Equals(Me._fldEmployeeReviewSkills, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeReviewSkills = value
                Me.SendPropertyChanged("fldEmployeeReviewSkills")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_OrganizationRatingID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property OrganizationRatingID() As System.Nullable(Of Integer)
        Get
            Return Me._OrganizationRatingID
        End Get
        Set
            If (Me._OrganizationRatingID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._OrganizationRatingID = value
                Me.SendPropertyChanged("OrganizationRatingID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PerformanceRatingID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PerformanceRatingID() As System.Nullable(Of Integer)
        Get
            Return Me._PerformanceRatingID
        End Get
        Set
            If (Me._PerformanceRatingID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PerformanceRatingID = value
                Me.SendPropertyChanged("PerformanceRatingID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProductivityRatingID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProductivityRatingID() As System.Nullable(Of Integer)
        Get
            Return Me._ProductivityRatingID
        End Get
        Set
            If (Me._ProductivityRatingID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ProductivityRatingID = value
                Me.SendPropertyChanged("ProductivityRatingID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SkillsRatingID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SkillsRatingID() As System.Nullable(Of Integer)
        Get
            Return Me._SkillsRatingID
        End Get
        Set
            If (Me._SkillsRatingID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SkillsRatingID = value
                Me.SendPropertyChanged("SkillsRatingID")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, tblEmployeeReview.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
