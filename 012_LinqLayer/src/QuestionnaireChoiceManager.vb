' Keeps an in-memory list of questionnaire choices, each wrapping a PortalQuestionnaireChoice row
' from the data context db, and writes adds, edits and deletes back to that context. Every Load
' overload stores its query in client and runs it at once, so the list can be rebuilt later by
' invoking client again. Only the first run skips the data context refresh. Save and Delete submit
' changes and raise Added, Modified or Deleted, and the handlers hooked in each constructor react
' only to events from other managers by refreshing or dropping matching items; Dispose unhooks
' them.
Imports System.Linq
Public Class QuestionnaireChoiceManager
    Inherits IRefreshableList(Of QuestionnaireChoice)
    Implements IDisposable
    Public Property AuditChanges As Boolean = False
    ''' <summary>
    ''' Each constructor loads first and then hooks the event watchers, so a manager stays
    ''' subscribed until it is disposed.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Load()
        InitObjectWatchers()
    End Sub

    ''' <summary>
    ''' Holds only the row whose ID equals ChoiceID. An ID with no row gives an empty list, which
    ''' the display lookups in QuestionnaireLink check through Count.
    ''' </summary>
    Public Sub New(ChoiceID As Integer)
        MyBase.New()
        Load(ChoiceID)
        InitObjectWatchers()
    End Sub

    Public Sub New(filter As Func(Of PortalQuestionnaireChoice, Boolean))
        MyBase.new()
        Load(filter)
        InitObjectWatchers()
    End Sub

    Public Sub New(choices As List(Of ChoiceDetails))
        MyBase.New
        Load(choices)
        InitObjectWatchers()
    End Sub

    Public Overloads Sub Load()
        ' The query is kept in client so it can be run again. Every run after the first refreshes
        ' the data context before reading.
        client =
            Function()
                ' InitialLoad is cleared on the first run, so only later runs of client call
                ' RefreshDataContext before querying.
                If Not InitialLoad Then
                    RefreshDataContext()
                End If
                InitialLoad = False
                Return (From _choice In db.PortalQuestionnaireChoices
                        Select New QuestionnaireChoice(_choice)).ToList
            End Function
        ' Clearing before addRange makes a reload replace the list rather than append to it.
        Clear()
        addRange(client.Invoke)
    End Sub

    Public Overloads Sub Load(ChoiceID As Integer)
        client =
            Function()
                If Not InitialLoad Then
                    RefreshDataContext()
                End If
                InitialLoad = False
                Return (From _choice In db.PortalQuestionnaireChoices
                        Where _choice.ID = ChoiceID
                        Select New QuestionnaireChoice(_choice)).ToList
            End Function
        Clear()
        addRange(client.Invoke)
    End Sub

    Public Overloads Sub Load(filter As Func(Of PortalQuestionnaireChoice, Boolean))
        client =
            Function()
                If Not InitialLoad Then
                    RefreshDataContext()
                End If
                InitialLoad = False
                Dim _choices As New List(Of QuestionnaireChoice)
                ' The filter is a plain delegate, not an expression, so every row is fetched and
                ' tested in memory.
                For Each _choice In db.PortalQuestionnaireChoices
                    If filter.Invoke(_choice) Then
                        _choices.Add(New QuestionnaireChoice(_choice))
                    End If
                Next
                Return _choices
            End Function
        Clear()
        addRange(client.Invoke)
    End Sub

    Public Overloads Sub Load(choices As List(Of ChoiceDetails))
        client =
            Function()
                If Not InitialLoad Then
                    RefreshDataContext()
                End If
                InitialLoad = False
                Dim _choices As New List(Of QuestionnaireChoice)
                ' Only the ID of each ChoiceDetails is used. Duplicate IDs in choices add no extra
                ' items, since each table row is visited once.
                Dim _ids = choices.Select(Function(x) x.ID)
                For Each _choice In db.PortalQuestionnaireChoices
                    If _ids.Contains(_choice.ID) Then
                        _choices.Add(New QuestionnaireChoice(_choice))
                    End If
                Next
                Return _choices
            End Function
        Clear()
        addRange(client.Invoke)
    End Sub

    ''' <summary>
    ''' Nothing is written to the database here; Save inserts the choice once it has HasChanged set
    ''' and Identity 0.
    ''' </summary>
    Public Overrides Function AddNew() As QuestionnaireChoice
        AddNew = New QuestionnaireChoice
        Add(AddNew)
    End Function

    Public Overrides Sub Delete(itm As QuestionnaireChoice)
        ' Only items with a row ID that carry this manager's Guid are deleted from the database.
        ' Any other item is just removed from the list.
        If itm.Identity <> 0 AndAlso itm.ManagerGuid = Guid Then
            RaiseDeleted(itm)
            ' If the held entity cannot be marked for deletion, the row is looked up by ID in this
            ' context and that instance is deleted instead.
            Try
                db.PortalQuestionnaireChoices.DeleteOnSubmit(itm._PortalQuestionnaireChoice)
            Catch ex As Exception
                Dim _remove = db.PortalQuestionnaireChoices.FirstOrDefault(Function(x) x.ID = itm.Identity)
                If _remove IsNot Nothing Then
                    db.PortalQuestionnaireChoices.DeleteOnSubmit(_remove)
                End If
            End Try
            Utility.SubmitChanges(db)
        End If
        Remove(itm)
    End Sub

    Public Overrides Sub Save()
        ' Each item is saved with its own submit, so a failure part way through leaves the earlier
        ' items already written.
        For Each _choice In Me
            Save(_choice)
        Next
    End Sub

    Public Overrides Sub Save(itm As QuestionnaireChoice)
        ' Identity 0 marks an unsaved choice, which is queued for insert; if its submit fails, the
        ' error is rethrown.
        If itm.HasChanged = True Then
            Dim _isNew As Boolean = itm.Identity = 0
            If _isNew Then
                db.PortalQuestionnaireChoices.InsertOnSubmit(itm._PortalQuestionnaireChoice)
            End If
            Try
                Utility.SubmitChanges(db)
            Catch ex As Exception
                ' A failed submit for an existing row is retried once. The row is reloaded by ID,
                ' the edited Xml is copied onto it, the item is rebound to it, and the submit runs
                ' again. If the row is gone, the original error is rethrown.
                If _isNew Then
                    Throw ex
                Else
                    Dim _Item = db.PortalQuestionnaireChoices.FirstOrDefault(Function(x) x.ID = itm.Identity)
                    If _Item IsNot Nothing Then
                        _Item.Xml = itm._PortalQuestionnaireChoice.Xml
                        itm.DataSource = _Item
                        Utility.SubmitChanges(db)
                    Else
                        Throw ex
                    End If
                End If
            End Try
            ' Reached only after a successful submit. For example, Identity 0 before saving gives
            ' RaiseAdded, and any other Identity gives RaiseModified.
            itm.HasChanged = False
            If _isNew Then
                RaiseAdded(itm)
            Else
                RaiseModified(itm)
            End If
        End If
    End Sub

    Sub ChoiceAdded(itm As ManagedObjectEventArgs(Of QuestionnaireChoice))
        ' Events carrying this manager's own Guid come from its own Save or Delete and are
        ' ignored. Events from other managers reload that one item.
        If itm.ManagerGuid <> Guid Then
            MyBase.Refresh(itm.Identity)
        End If
    End Sub

    Sub ChoiceModded(itm As ManagedObjectEventArgs(Of QuestionnaireChoice))
        If itm.ManagerGuid <> Guid Then
            MyBase.Refresh(itm.Identity)
        End If
    End Sub

    Sub ChoiceDeleted(itm As ManagedObjectEventArgs(Of QuestionnaireChoice))
        ' Removes only the local copy; the database row was already handled by the manager that
        ' raised the event.
        If itm.ManagerGuid <> Guid Then
            Dim _RemoveItm = Me.FirstOrDefault(itm.Identity)
            If _RemoveItm IsNot Nothing Then
                Remove(_RemoveItm)
            End If
        End If
    End Sub
    Public Sub InitObjectWatchers()
        AddHandler MyBase.Added, AddressOf ChoiceAdded
        AddHandler MyBase.Modified, AddressOf ChoiceModded
        AddHandler MyBase.Deleted, AddressOf ChoiceDeleted
    End Sub

    Public Sub UninitObjectWatchers()
        RemoveHandler MyBase.Added, AddressOf ChoiceAdded
        RemoveHandler MyBase.Modified, AddressOf ChoiceModded
        RemoveHandler MyBase.Deleted, AddressOf ChoiceDeleted
    End Sub
    ''' <summary>
    ''' Unhooks the watchers before the base disposal. Callers that create a manager in a Using
    ''' block, as QuestionnaireLink does, rely on this to drop the subscriptions.
    ''' </summary>
    Sub Dispose() Implements IDisposable.Dispose
        UninitObjectWatchers()
        MyBase.Dispose()
    End Sub
End Class
