' Keeps an in-memory list of Questionnaire wrappers built from the PortalQuestionnaires table, and
' writes adds, edits and deletes back through the data context db. Load stores its query in client
' so that the list can rerun it. Each constructor loads the list and then subscribes to the shared
' Added, Modified and Deleted events of ManagerBase(Of Questionnaire). Save and Delete raise those
' events. Every other live manager acts only on events whose ManagerGuid differs from its own,
' refreshing or dropping its copy. Dispose must be called to unsubscribe, because the shared
' events otherwise keep the instance reachable and notified.
Partial Public Class QuestionnaireManager
    Inherits IRefreshableList(Of Questionnaire)
    Implements IDisposable
    Public Property [AuditChanges] As Boolean = False

    Public Sub New()
        Call [Load]()
        Call InitObjectWatchers()
    End Sub

    Public Sub New(QuestionnaireID As Integer)
        Call [Load](QuestionnaireID)
        Call InitObjectWatchers()
    End Sub

    Public Sub [Load]()
        client =
            Function()
                ' client is stored so the list can be reloaded by running it again. Only the first
                ' run uses the context as it is; every later run calls RefreshDataContext first.
                If (Not InitialLoad) Then
                    Call RefreshDataContext()
                End If

                InitialLoad = False

                Return (From x As PortalQuestionnaire In db.PortalQuestionnaires Select New Questionnaire(x)).ToList()
            End Function

        ' Clear runs before the query results are added, so a reload replaces the contents rather
        ' than appending to them.
        Call Clear()

        Call AddRange(client())
    End Sub

    ''' <summary>
    ''' Loads only the questionnaires whose ID matches; an unknown ID leaves the list empty.
    ''' </summary>
    Public Sub [Load](QuestionnaireID As Integer)
        client =
            Function()
                If (Not InitialLoad) Then
                    Call RefreshDataContext()
                End If

                InitialLoad = False

                ' QuestionnaireID is captured by the lambda, so every rerun of client reloads the
                ' same ID.
                Return (From x As PortalQuestionnaire In db.PortalQuestionnaires Where x.ID = QuestionnaireID Select New Questionnaire(x)).ToList()
            End Function

        Call Clear()

        Call AddRange(client())
    End Sub

    ''' <summary>
    ''' Adds a blank Questionnaire to the list only. Save treats its Identity of 0 as a new record
    ''' and inserts it, provided HasChanged is set.
    ''' </summary>
    Public Overrides Function AddNew() As Questionnaire
        Dim ret As New Questionnaire()

        Call Add(ret)

        Return ret
    End Function

    Public Overrides Sub [Delete](itm As Questionnaire)
        Dim managedObj As Questionnaire = itm

        ' Only records that exist in the table (Identity not 0) and belong to this manager
        ' (matching ManagerGuid) are announced and deleted from the database; anything else is
        ' just dropped from the list below.
        If (Not managedObj.Identity = 0 AndAlso managedObj.ManagerGuid = Guid) Then
            ' Other managers are notified before the database delete is submitted.
            Call RaiseDeleted(managedObj)

            Try
                Call db.PortalQuestionnaires.DeleteOnSubmit(managedObj._PortalQuestionnaire)
            Catch ex As Exception
                Dim toDelete As PortalQuestionnaire = db.PortalQuestionnaires.FirstOrDefault(Function(x) x.ID = managedObj.Identity)

                If (toDelete IsNot Nothing) Then
                    Call db.PortalQuestionnaires.DeleteOnSubmit(toDelete)
                End If
            End Try

            Call Utility.SubmitChanges(db)
        End If

        ' Removal from the list happens in every case, including unsaved items and items owned by
        ' another manager.
        Call Me.Remove(managedObj)
    End Sub

    Public Overloads Sub [Delete](itmList As List(Of Questionnaire))
        For Each itm As Questionnaire In itmList
            Call [Delete](itm)
        Next
    End Sub

    Public Overrides Sub Save()
        For Each itm As Questionnaire In Me
            Call Save(itm)
        Next
    End Sub

    Public Overrides Sub Save(itm As Questionnaire)
        Dim managedObj As Questionnaire = itm

        ' Unchanged items are skipped entirely: there is no submit and no event.
        If (managedObj.HasChanged) Then
            Dim isNewRecord As Boolean = (managedObj.Identity = 0)

            If (isNewRecord) Then
                Call db.PortalQuestionnaires.InsertOnSubmit(managedObj._PortalQuestionnaire)
            End If

            Try
                Call Utility.SubmitChanges(db)
            Catch ex As Exception
                If (isNewRecord) Then
                    Throw ex
                End If

                Dim existingRecord As PortalQuestionnaire = db.PortalQuestionnaires.FirstOrDefault(Function(x) x.ID = managedObj.Identity)

                If (existingRecord Is Nothing) Then
                    Throw ex
                End If

                ' Only the Xml column is carried over to the freshly fetched row, which then
                ' becomes the item's data source before the second submit; a failure there
                ' propagates.
                existingRecord.Xml = CType(managedObj.DataSource, PortalQuestionnaire).Xml

                managedObj.DataSource = existingRecord

                Call Utility.SubmitChanges(db)
            End Try

            ' HasChanged is cleared only after a successful submit, so a thrown error leaves the
            ' item marked as changed.
            managedObj.HasChanged = False

            ' The event is chosen by whether Identity was 0 on entry, so a new record raises Added
            ' even though it now has an ID.
            If (isNewRecord) Then
                Call RaiseAdded(managedObj)
            Else
                Call RaiseModified(managedObj)
            End If
        End If
    End Sub

    Public Function GetQuestionnairesAssociatedToQuestion(questionID As Integer) As List(Of QuestionReferencee)
        Dim ReturnObject As New List(Of QuestionReferencee)

        ' Searches only the questionnaires already loaded in this list, not the database; no match
        ' gives an empty list.
        For Each quest As Questionnaire In Me
            If (quest.AssociatedQuestionIDs.Where(Function(x) x = questionID).Any()) Then
                ReturnObject.Add(New QuestionReferencee() With {.QuestionnaireID = quest.Identity, .QuestionnaireTitle = quest.Title})
            End If
        Next

        Return ReturnObject
    End Function

    Public Function GetQuestionnairesAssociatedToQuestion(question As QuestionnaireQuestion) As List(Of QuestionReferencee)
        Return GetQuestionnairesAssociatedToQuestion(question.Identity)
    End Function

    Public Sub QuestionnaireAdded(itm As ManagedObjectEventArgs(Of Questionnaire))
        ' Events from this manager are ignored because its list already holds the change; an event
        ' from another manager makes the base list refresh just that ID.
        If (Not itm.ManagerGuid = Guid) Then Call MyBase.Refresh(itm.Identity)
    End Sub

    Public Sub QuestionnaireModded(itm As ManagedObjectEventArgs(Of Questionnaire))
        If (Not itm.ManagerGuid = Guid) Then Call MyBase.Refresh(itm.Identity)
    End Sub

    Public Sub QuestionnaireDeleted(itm As ManagedObjectEventArgs(Of Questionnaire))
        If (Not itm.ManagerGuid = Guid) Then
            ' A deletion made elsewhere removes the local copy if this list holds one; nothing is
            ' reloaded.
            Dim ToRemove As Questionnaire = FirstOrDefault(itm.Identity)

            If (ToRemove IsNot Nothing) Then
                Call Me.Remove(ToRemove)
            End If
        End If
    End Sub

    Private Sub InitObjectWatchers()
        AddHandler ManagerBase(Of Questionnaire).Added, AddressOf QuestionnaireAdded
        AddHandler ManagerBase(Of Questionnaire).Modified, AddressOf QuestionnaireModded
        AddHandler ManagerBase(Of Questionnaire).Deleted, AddressOf QuestionnaireDeleted
    End Sub

    Private Sub UninitObjectWatchers()
        RemoveHandler ManagerBase(Of Questionnaire).Added, AddressOf QuestionnaireAdded
        RemoveHandler ManagerBase(Of Questionnaire).Modified, AddressOf QuestionnaireModded
        RemoveHandler ManagerBase(Of Questionnaire).Deleted, AddressOf QuestionnaireDeleted
    End Sub

    ''' <summary>
    ''' Unhooks the shared event handlers so this instance stops reacting after disposal, then
    ''' disposes the base list.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Call UninitObjectWatchers()
        Call MyBase.Dispose()
    End Sub

    Public Shared Function GetUsedEntityTypes(Optional except As Integer = -1) As List(Of Integer)
        Dim usedEntityTypes As New List(Of Integer)

        ' A temporary manager loads every questionnaire, and the Using block disposes it at the
        ' end, which removes its event subscriptions.
        Using mgr As New QuestionnaireManager

            For Each quest As Questionnaire In mgr
                ' Passing a questionnaire's ID as except leaves that questionnaire's own entity
                ' types out of the result.
                If (Not quest.Identity = except) Then
                    ' IDs already collected from earlier questionnaires are filtered out before
                    ' adding. For example, [1, 2] followed by [2, 3] gives [1, 2, 3].
                    usedEntityTypes.AddRange(quest.EntityTypeIDs.Where(Function(x) Not usedEntityTypes.Contains(x)).ToList())
                End If
            Next

        End Using

        Return usedEntityTypes
    End Function
End Class
