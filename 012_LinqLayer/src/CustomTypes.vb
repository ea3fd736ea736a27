' Wraps notification-setting rows from a LINQ to SQL data context in change-tracking objects, and
' keeps lists of them for one employee or one notification. Each wrapper's setters write straight
' into its entity and set HasChanged only when the value differs. The manager loads its rows in
' the constructor. Save queues inserts for wrappers whose ID is 0, then one SubmitChanges call
' stores those inserts together with edits to entities already loaded.
Option Explicit On
Option Infer On

Imports System.Data.SqlClient
Imports System.Data.Linq.SqlClient
Imports System.Data.Sql
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Net.Mail
Imports System.Security.Cryptography

Partial Public Class NotificationSetting
    Inherits LinqLayer.ManagedDTO

    ''' <summary>
    ''' This is the entity that every property reads and writes, and that the manager hands to the
    ''' data context.
    ''' </summary>
    Private _NotificationSettings As NotificationSettings

    Sub New()
        _NotificationSettings = New NotificationSettings
    End Sub

    Sub New(entity As NotificationSettings)
        _NotificationSettings = entity
    End Sub

    ''' <summary>
    ''' Setting ID has no effect, because the value always comes from the entity; the manager treats
    ''' 0 as a row that has not been inserted.
    ''' </summary>
    Public Property ID As Integer
        Get
            Return _NotificationSettings.ID
        End Get
        Set(value As Integer)
            'Read only
        End Set
    End Property

    Public Property NotificationID As String
        Get
            Return Utility.nz(_NotificationSettings.NotificationID, "")
        End Get
        Set(value As String)
            ' Because the check compares against the getter's result, assigning the value already
            ' returned leaves HasChanged unset.
            If Me.NotificationID <> value Then
                _NotificationSettings.NotificationID = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property EmployeeID As Integer
        Get
            Return Utility.nz(_NotificationSettings.EmployeeID, 0)
        End Get
        Set(value As Integer)
            If Me.EmployeeID <> value Then
                _NotificationSettings.EmployeeID = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property IsAimiEnabled As Boolean
        Get
            Return Utility.nz(_NotificationSettings.IsAimiEnabled, True)
        End Get
        Set(value As Boolean)
            If Me.IsAimiEnabled <> value Then
                _NotificationSettings.IsAimiEnabled = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property IsEmailEnabled As Boolean
        Get
            Return Utility.nz(_NotificationSettings.IsEmailEnabled, True)
        End Get
        Set(value As Boolean)
            If Me.IsEmailEnabled <> value Then
                _NotificationSettings.IsEmailEnabled = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property IsPersistent As Boolean
        Get
            Return Utility.nz(_NotificationSettings.IsPersistent, True)
        End Get
        Set(value As Boolean)
            If Me.IsPersistent <> value Then
                _NotificationSettings.IsPersistent = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Overrides Property DataSource As Object
        Get
            Return _NotificationSettings
        End Get
        Set(value As Object)
            ' CType throws for any object that is not a NotificationSettings; SaveNoSubmit uses
            ' this setter to swap in the entity it inserts.
            _NotificationSettings = CType(value, NotificationSettings)
        End Set
    End Property


    Protected Overrides Sub Dispose(disposing As Boolean)
    End Sub

    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return ID
        End Get
    End Property


End Class

Partial Public Class NotificationSettingManager
    Inherits IRefreshableList(Of NotificationSetting)

    ''' <summary>
    ''' The data context tracks the entities loaded here, so later setter writes on them are what
    ''' SubmitChanges persists.
    ''' </summary>
    Public Sub New(employeeID As Integer)
        Dim settings = From x In DB.NotificationSettings Where x.EmployeeID = employeeID
        For Each m As NotificationSettings In settings
            Add(New NotificationSetting(entity:=m))
        Next
    End Sub

    Public Sub New(notificationID As String)
        Dim settings = From x In DB.NotificationSettings Where x.NotificationID = notificationID
        For Each m As NotificationSettings In settings
            Add(New NotificationSetting(entity:=m))
        Next
    End Sub
    Public Overrides Function AddNew() As NotificationSetting
        Dim p As New NotificationSetting
        Add(p)
        Return p
    End Function

    Public Overrides Sub Delete(itm As NotificationSetting)
        ' With an ID of 0 the row was never inserted, so the item is only dropped from the list.
        If itm.ID <> 0 Then
            DB.NotificationSettings.DeleteOnSubmit(CType(itm.DataSource, NotificationSettings))
            DB.SubmitChanges()
        End If
        Me.Remove(itm)
    End Sub

    Public Overrides Sub RefreshItem(itm As NotificationSetting)
        ' KeepChanges reloads only the values not changed locally, so unsaved edits survive.
        DB.Refresh(Data.Linq.RefreshMode.KeepChanges, itm.DataSource)
    End Sub

    ''' <summary>
    ''' For example, with three items of which one is flagged, SubmitChanges runs once; with none
    ''' flagged it is skipped. Flags are cleared only after the submit, so an exception leaves them
    ''' set.
    ''' </summary>
    Public Overrides Sub Save()
        Dim changed As Boolean = False
        For Each itm As NotificationSetting In Me
            If itm.HasChanged Then
                SaveNoSubmit(itm)
                changed = True
            End If
        Next
        If changed Then DB.SubmitChanges()
        For Each itm As NotificationSetting In Me
            itm.HasChanged = False
        Next
    End Sub

    ''' <summary>
    ''' This submits every change pending in the context, not just this item's.
    ''' </summary>
    Public Overrides Sub Save(itm As NotificationSetting)
        SaveNoSubmit(itm)
        DB.SubmitChanges()
    End Sub

    Private Sub SaveNoSubmit(itm As NotificationSetting)
        ' The copy is used only when ID is 0; for a loaded item it is discarded, because its edits
        ' already sit on its tracked entity.
        Dim notificationSettings As New NotificationSettings With {
            .ID = itm.ID,
            .EmployeeID = itm.EmployeeID,
            .IsAimiEnabled = itm.IsAimiEnabled,
            .IsEmailEnabled = itm.IsEmailEnabled,
            .IsPersistent = itm.IsPersistent,
            .NotificationID = itm.NotificationID
        }
        If itm.ID = 0 Then
            itm.DataSource = notificationSettings
            DB.NotificationSettings.InsertOnSubmit(notificationSettings)
        End If
    End Sub

End Class
