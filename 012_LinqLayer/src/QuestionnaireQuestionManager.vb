' Keeps an in-memory list of questionnaire questions in step with the PortalQuestionnaireQuestions
' table of the data context db. Each constructor calls one Load overload, which stores a query
' delegate in client, fills the list from it, and then hooks the base list's Added, Modified and
' Deleted events. Save and Delete write to db and raise those events. The handlers ignore events
' carrying this manager's Guid and react to other events by reloading or removing items. Dispose
' removes the handlers again.
Imports OTAudit

Public Class QuestionnaireQuestionManager
    Inherits IRefreshableList(Of QuestionnaireQuestion)
    Implements IDisposable
    Public Property AuditChanges As Boolean = False
    ''' <summary>
    ''' Set only by the list-based Load. Its delegate rereads the IDs from here on every run, so
    ''' replacing this list changes what a later run returns.
    ''' </summary>
    Public Property Questions As List(Of QuestionDetails)
    Sub New()
        MyBase.New()
        Load()
        InitObjectWatchers()
    End Sub
    Sub New(ByVal QuestionID As Integer)
        MyBase.New()

        Load(QuestionID)
        InitObjectWatchers()
    End Sub
    Sub New(ByVal filter As Func(Of PortalQuestionnaireQuestion, Boolean))
        Load(filter)
        InitObjectWatchers()
    End Sub

    Sub New(ByVal cflags As QuestionManagerCreationFlags)

        Load(cflags)
        InitObjectWatchers()
    End Sub
    Sub New(ByVal questions As List(Of QuestionDetails))
        Load(questions)
        InitObjectWatchers()
    End Sub
    Overloads Sub Load()
        ' The delegate is kept in client so it can run again. The first run queries the context as
        ' it is, and every later run calls RefreshDataContext before querying.
        client = Function()

                       If Not InitialLoad Then
                           RefreshDataContext()
                       End If
                       InitialLoad = False


                       Return (From x As PortalQuestionnaireQuestion In db.PortalQuestionnaireQuestions
                               Select New QuestionnaireQuestion(x)).ToList
                   End Function
        Clear()
        AddRange(client())
    End Sub
    Overloads Sub Load(ByVal QuestionID As Integer)
        client = Function()

                       If Not InitialLoad Then
                           RefreshDataContext()
                       End If
                       InitialLoad = False


                       ' QuestionID is captured by the delegate, so every rerun keeps the same ID
                       ' filter.
                       Return (From x As PortalQuestionnaireQuestion In db.PortalQuestionnaireQuestions
                               Where x.ID = QuestionID
                               Select New QuestionnaireQuestion(x)).ToList
                   End Function
        Clear()
        AddRange(client())
    End Sub
    Overloads Sub Load(ByVal filter As Func(Of PortalQuestionnaireQuestion, Boolean))
        client = Function()

                       If Not InitialLoad Then
                           RefreshDataContext()
                       End If
                       InitialLoad = False


                       Dim l As New List(Of QuestionnaireQuestion)
                       ' filter is a plain delegate rather than an expression, so the whole table
                       ' is read and each row is tested in memory.
                       For Each itm In db.PortalQuestionnaireQuestions
                           If filter(itm) Then
                               l.Add(New QuestionnaireQuestion(itm))
                           End If
                       Next
                       Return l
                   End Function
        Clear()
        AddRange(client())
    End Sub
    Overloads Sub Load(ByVal cflags As QuestionManagerCreationFlags)
        client = Function()

                       ' Unlike the other overloads, InitialLoad is cleared only in the Else
                       ' branch, which is the branch the first run takes.
                       If Not InitialLoad Then
                           RefreshDataContext()
                       Else
                           InitialLoad = False
                           ' EmptyManager gives an empty list on the first load only; every later
                           ' load reads every row.
                           Select Case cflags
                               Case QuestionManagerCreationFlags.EmptyManager
                                   Return New List(Of QuestionnaireQuestion)
                           End Select
                       End If


                       Return (From x As PortalQuestionnaireQuestion In db.PortalQuestionnaireQuestions
                               Select New QuestionnaireQuestion(x)).ToList
                   End Function
        Clear()
        AddRange(client())
    End Sub
    Overloads Sub Load(ByVal questions As List(Of QuestionDetails))
        Me.Questions = questions
        client = Function()
                       If Not InitialLoad Then

                           RefreshDataContext()
                       End If
                       InitialLoad = False

                       Dim ids = (From x In Me.Questions
                                      Select x.ID).ToList


                       ' With an empty Questions list nothing matches, and the result is an empty
                       ' list.
                       Return (From x As PortalQuestionnaireQuestion In db.PortalQuestionnaireQuestions
                               Where ids.Contains(x.ID)
                               Select New QuestionnaireQuestion(x)).ToList
                   End Function
        Clear()
        AddRange(client())
    End Sub

    Public Overrides Function AddNew() As QuestionnaireQuestion
        ' The new question exists only in memory. It reaches the table through Save, which inserts
        ' items whose Identity is 0.
        Dim q As New QuestionnaireQuestion
        Me.Add(q)
        Return q
    End Function
    Public Overrides Sub Delete(ByVal itm As QuestionnaireQuestion)
        ' Identity converts to Boolean here. An unsaved question (Identity 0), or one whose
        ' ManagerGuid belongs to another manager, skips the database and is only removed from the
        ' list below.
        If itm.Identity Then
            If itm.ManagerGuid = Me.Guid Then

                RaiseDeleted(itm)
                Try

                    ' If the entity cannot be marked for deletion in this context, the catch looks
                    ' the row up by ID in db and deletes that instance instead. A missing row is
                    ' left alone.
                    db.PortalQuestionnaireQuestions.DeleteOnSubmit(itm._PortalQuestionnaireQuestion)
                Catch ex As Exception
                    Dim del = db.PortalQuestionnaireQuestions.FirstOrDefault(Function(x) x.ID = itm.Identity)
                    If del IsNot Nothing Then
                        db.PortalQuestionnaireQuestions.DeleteOnSubmit(del)
                    End If

                End Try
                SubmitChanges(db)
            End If
        End If
        Remove(itm)
    End Sub
    Public Overloads Sub Delete(ByVal id As Integer)

        ' ToList takes a snapshot first, because Delete removes items from this list during the
        ' loop.
        For Each i In (From x In Me
                       Where x.Identity = id).ToList
            Delete(i)
        Next
    End Sub
    Public Overrides Sub Save()
        For Each i In Me
            Save(i)
        Next
    End Sub
    Public Overrides Sub Save(ByVal itm As QuestionnaireQuestion)
        If itm.HasChanged Then

            ' Identity 0 means the row was never inserted, as with an item made by AddNew.
            Dim addMode As Boolean = (itm.Identity = 0)

            If addMode Then
                db.PortalQuestionnaireQuestions.InsertOnSubmit(itm._PortalQuestionnaireQuestion)
            End If

            Try
                SubmitChanges(db)
            Catch ex As Exception
                ' An insert failure is rethrown. On an update failure the current row is fetched
                ' by ID, given the item's Xml, set as the item's DataSource and submitted again.
                ' If that row is gone, the original error is rethrown.
                If addMode Then
                    Throw ex
                Else
                    Dim dbitm = db.PortalQuestionnaireQuestions.FirstOrDefault(Function(x) x.ID = itm.Identity)
                    If dbitm Is Nothing Then Throw ex
                    dbitm.Xml = DirectCast(itm.DataSource, PortalQuestionnaireQuestion).Xml
                    itm.DataSource = dbitm
                    SubmitChanges(db)
                End If
            End Try

            ' Reached only after a successful submit, so a failed save leaves HasChanged set.
            itm.HasChanged = False

            If addMode Then
                RaiseAdded(itm)
            Else
                RaiseModified(itm)
            End If
        End If
    End Sub

    Function GetQuestionsAssociatedToChoice(ByVal choiceID As Integer) As List(Of ChoiceReferencee)
        Dim references As New List(Of ChoiceReferencee)

        For Each itm As QuestionnaireQuestion In Me
            Dim cids As List(Of Integer) = itm.AssociatedChoiceIDs
            ' Any makes each question appear once, however many times choiceID occurs in its list.
            If cids.Where(Function(x) x = choiceID).Any Then
                references.Add(New ChoiceReferencee With {
                               .QuestionID = itm.Identity,
                               .QuestionDisplay = itm.Display})
            End If
        Next

        Return references
    End Function

    Function GetQuestionsAssociatedToChoice(ByVal choice As QuestionnaireChoice)
        ' Delegates to the integer overload using the choice's Identity.
        Return GetQuestionsAssociatedToChoice(choice.Identity)
    End Function

    Private Sub QuestionAdded(ByVal itm As ManagedObjectEventArgs(Of QuestionnaireQuestion))
        ' Events are acted on only when their ManagerGuid differs from this manager's Guid, so
        ' this manager's own saves do not reload it.
        If itm.ManagerGuid <> Me.Guid Then
            'Note, because questions can be dynamically added, Instead of simply adding the quuestion to the list, refresh the list instead
            MyBase.Refresh(IRefreshableList(Of QuestionnaireQuestion).RefreshMode.Overwrite)
        End If
    End Sub

    Private Sub QuestionModded(ByVal itm As ManagedObjectEventArgs(Of QuestionnaireQuestion))
        If itm.ManagerGuid <> Me.Guid Then
            MyBase.Refresh(IRefreshableList(Of QuestionnaireQuestion).RefreshMode.Overwrite)
        End If
    End Sub
    Private Sub QuestionDeleted(ByVal itm As ManagedObjectEventArgs(Of QuestionnaireQuestion))
        If itm.ManagerGuid <> Me.Guid Then
            ' A delete from another manager only removes the local copy found by Identity. Nothing
            ' is reloaded.
            Dim del = Me.FirstOrDefault(itm.Identity)
            If del IsNot Nothing Then
                Me.Remove(del)
            End If
        End If
    End Sub
    Private Sub InitObjectWatchers()
        AddHandler MyBase.Added, AddressOf QuestionAdded
        AddHandler MyBase.Modified, AddressOf QuestionModded
        AddHandler MyBase.Deleted, AddressOf QuestionDeleted
    End Sub
    Private Sub UninitObjectWatchers()
        RemoveHandler MyBase.Added, AddressOf QuestionAdded
        RemoveHandler MyBase.Modified, AddressOf QuestionModded
        RemoveHandler MyBase.Deleted, AddressOf QuestionDeleted
    End Sub
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Handlers are removed before the base disposes, undoing InitObjectWatchers.
        UninitObjectWatchers()
        MyBase.Dispose()
    End Sub
End Class
