' Keeps a list of QuestionnaireLink wrappers over LinkedQuestionnaires rows and writes inserts,
' edits and deletions back to the database. Load stores its query in client, so the base list can
' run it again, and then fills the list from it. Every manager listens on the shared
' ManagerBase(Of QuestionnaireLink) events. It ignores notifications carrying its own Guid, and
' for the rest it refreshes or drops the affected item. The constructors attach these handlers and
' Dispose detaches them.
Partial Public Class QuestionnaireLinkManager
    Inherits IRefreshableList(Of QuestionnaireLink)
    Implements IDisposable

    Public Enum IDTypes
        QuestionnaireLinkID = 0
        QuestionnaireID = 1
        LinkedQuestionnaireID = 2
    End Enum

    Public Sub New()
        Load()

        'Init the object watchers
        InitObjectWatchers()
    End Sub

    Public Sub New(ByVal identity As Integer, ByVal idType As QuestionnaireLinkManager.IDTypes)
        Load(identity, idType)

        'Init the object watchers
        InitObjectWatchers()
    End Sub

    ''' <summary>
    ''' Items with Identity 0, or owned by another manager, are only removed from this list.
    ''' </summary>
    Public Overrides Sub Delete(itm As QuestionnaireLink)
        'Only talk to the db if the object is 
        'in the database
        If itm.Identity <> 0 AndAlso itm.ManagerGuid = Guid Then
            'Raise the deleted event
            RaiseDeleted(itm)

            ' RaiseDeleted has already run, even if the submit later fails. If the context rejects
            ' DataSource, the row is fetched by ID and that instance is queued. If no row is
            ' found, nothing is queued.
            Try
                db.LinkedQuestionnaires.DeleteOnSubmit(itm.DataSource)
            Catch ex As Exception
                Dim dg As LinkedQuestionnaire = (From x In db.LinkedQuestionnaires Where x.ID = itm.Identity).FirstOrDefault
                If dg IsNot Nothing Then
                    db.LinkedQuestionnaires.DeleteOnSubmit(dg)
                End If
            End Try
            ' A failure here propagates and skips the list removal below.
            Utility.SubmitChanges(db)
        End If

        'Remove from the list
        MyBase.Remove(itm)
    End Sub

    Public Overloads Sub Delete(itmList As List(Of QuestionnaireLink))
        ' itmList must not be this manager, because each Delete removes from this list while it is
        ' enumerated.
        For Each itm In itmList
            Delete(itm)
        Next
    End Sub

    Public Overrides Sub Save()
        'This calls save for each itm in the list 
        'If it was deleted it should not be in the list
        For Each itm As QuestionnaireLink In Me
            Save(itm)
        Next
    End Sub

    Public Overrides Sub Save(itm As QuestionnaireLink)
        If itm.HasChanged Then
            ' Identity 0 decides both insert versus update and which event is raised at the end.
            Dim isNew As Boolean = itm.Identity = 0

            If isNew Then
                db.LinkedQuestionnaires.InsertOnSubmit(itm.DataSource)
            End If
            Try
                ' If the submit fails for an existing item, its row is reloaded by ID, the four
                ' link fields are copied onto it and the submit is retried. A new item, or a
                ' missing row, rethrows.
                Utility.SubmitChanges(db)
            Catch ex As Exception
                If isNew Then Throw ex
                Dim dq As LinkedQuestionnaire = (From x In db.LinkedQuestionnaires Where x.ID = itm.Identity).FirstOrDefault
                If dq Is Nothing Then Throw
                dq.QuestionnaireID = itm.QuestionnaireID
                dq.LinkedQuestionnaireID = itm.LinkedQuestionnaireID
                dq.QuestionID = itm.OnQuestionID
                dq.AnswerID = itm.OnAnswerID
                ' If this retry fails, HasChanged stays True and no event is raised.
                Utility.SubmitChanges(db)

            End Try

            'Reset the changes flag
            itm.HasChanged = False

            If isNew Then
                RaiseAdded(itm)
            Else
                RaiseModified(itm)
            End If
        End If
    End Sub

    Public Overrides Function AddNew() As QuestionnaireLink
        Dim ret As New QuestionnaireLink
        ' Save inserts the item while its Identity is 0.
        Add(ret)
        Return ret
    End Function

#Region "Object Watchers"
    Public Sub QuestionnaireLinkAdded(itm As ManagedObjectEventArgs(Of QuestionnaireLink))
        ' Notifications from this manager are skipped, because its list already holds the change.
        If itm.ManagerGuid = Guid Then Return
        MyBase.Refresh(itm.Identity)
    End Sub

    Public Sub QuestionnaireLinkModded(itm As ManagedObjectEventArgs(Of QuestionnaireLink))
        If itm.ManagerGuid = Guid Then Return
        MyBase.Refresh(itm.Identity)
    End Sub

    Public Sub QuestionnaireLinkDeleted(itm As ManagedObjectEventArgs(Of QuestionnaireLink))
        If itm.ManagerGuid = Guid Then Return
        ' Only the local entry is removed, with no database call.
        Dim ql As QuestionnaireLink = FirstOrDefault(itm.Identity)
        If ql IsNot Nothing Then Remove(ql)
    End Sub

    Private Sub InitObjectWatchers()
        ' The events are shared, so each handler keeps this manager reachable until
        ' UninitObjectWatchers removes it.
        AddHandler ManagerBase(Of QuestionnaireLink).Added, AddressOf QuestionnaireLinkAdded
        AddHandler ManagerBase(Of QuestionnaireLink).Modified, AddressOf QuestionnaireLinkModded
        AddHandler ManagerBase(Of QuestionnaireLink).Deleted, AddressOf QuestionnaireLinkDeleted
    End Sub

    Private Sub UninitObjectWatchers()
        RemoveHandler ManagerBase(Of QuestionnaireLink).Added, AddressOf QuestionnaireLinkAdded
        RemoveHandler ManagerBase(Of QuestionnaireLink).Modified, AddressOf QuestionnaireLinkModded
        RemoveHandler ManagerBase(Of QuestionnaireLink).Deleted, AddressOf QuestionnaireLinkDeleted
    End Sub

#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        'Make sure to remove the object watchers
        UninitObjectWatchers()
        MyBase.Dispose()
    End Sub


    ''' <summary>
    ''' The query is kept in client so the list can run it again later. Only runs after the
    ''' first call RefreshDataContext.
    ''' </summary>
    Public Overloads Sub Load()
        'Plug in the load code here
        client = Function()
                        ' While InitialLoad is True, the current context is queried as it is. The
                        ' flag is then cleared, so each later run of client replaces the context
                        ' first.
                        If Not InitialLoad Then
                            RefreshDataContext()
                        End If
                        InitialLoad = False
                        Return (From x In db.LinkedQuestionnaires
                                Select New QuestionnaireLink(x)).ToList
                    End Function

        'Call in base class to do the work
        Clear()
        ' Clearing first makes a reload replace the contents rather than append to them.
        AddRange(client.Invoke())
    End Sub

    Public Overloads Sub Load(identity As Integer, idType As IDTypes)
        'Plug in the load code here
        Select Case idType
            ' Each lambda captures identity, so refreshes repeat the filter. For example, Load(5,
            ' IDTypes.QuestionnaireID) keeps re-reading the links whose QuestionnaireID is 5.
            Case IDTypes.QuestionnaireLinkID
                client = Function()
                                If Not InitialLoad Then
                                    RefreshDataContext()
                                End If
                                InitialLoad = False
                                Return (From x In db.LinkedQuestionnaires Where x.ID = identity
                                        Select New QuestionnaireLink(x)).ToList
                            End Function
            Case IDTypes.LinkedQuestionnaireID
                client = Function()
                                If Not InitialLoad Then
                                    RefreshDataContext()
                                End If
                                InitialLoad = False
                                Return (From x In db.LinkedQuestionnaires Where x.LinkedQuestionnaireID = identity
                                        Select New QuestionnaireLink(x)).ToList
                            End Function
            Case IDTypes.QuestionnaireID
                client = Function()
                                If Not InitialLoad Then
                                    RefreshDataContext()
                                End If
                                InitialLoad = False
                                Return (From x In db.LinkedQuestionnaires Where x.QuestionnaireID = identity
                                        Select New QuestionnaireLink(x)).ToList
                            End Function
        End Select

        ' An idType outside the three cases leaves client as an earlier Load set it, or Nothing.
        Clear()
        AddRange(client.Invoke())
    End Sub
End Class
