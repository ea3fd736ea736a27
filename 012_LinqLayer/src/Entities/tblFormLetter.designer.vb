Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblFormLetters. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblFormLetters")>  _
Partial Public Class tblFormLetter
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldFormLetterID As Integer
    
    Private _fldFormLetterBody As String
    
    Private _fldFormLetterSignature As String
    
    Private _fldFormLetterType As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFormLetterID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFormLetterID() As Integer
        Get
            Return Me._fldFormLetterID
        End Get
        Set
            If ((Me._fldFormLetterID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldFormLetterID = value
                Me.SendPropertyChanged("fldFormLetterID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFormLetterBody", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFormLetterBody() As String
        Get
            Return Me._fldFormLetterBody
        End Get
        Set
            If (String.Equals(Me._fldFormLetterBody, value) = false) Then
                Me.SendPropertyChanging
                Me._fldFormLetterBody = value
                Me.SendPropertyChanged("fldFormLetterBody")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFormLetterSignature", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFormLetterSignature() As String
        Get
            Return Me._fldFormLetterSignature
        End Get
        Set
            If (String.Equals(Me._fldFormLetterSignature, value) = false) Then
                Me.SendPropertyChanging
                Me._fldFormLetterSignature = value
                Me.SendPropertyChanged("fldFormLetterSignature")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFormLetterType", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFormLetterType() As System.Nullable(Of Integer)
        Get
            Return Me._fldFormLetterType
        End Get
        Set
            If (Me._fldFormLetterType.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldFormLetterType = value
                Me.SendPropertyChanged("fldFormLetterType")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, tblFormLetter.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
