' Keeps an in-memory list of ESignInformation wrappers over ESignatureInfos rows and writes their
' changes back through the LINQ to SQL context db. Each constructor picks one filter, stores it as
' the delegate client and fills the list by calling it once. Later calls of client refresh the
' context before querying again. LoadQuery adds rows from any compiled query without duplicating
' wrappers already held. Save inserts or updates changed items and Delete removes them, each
' submitting through Utility.SubmitChanges and then raising the matching added, modified or
' deleted notification, while the shared StatusUpdated event is fired from other code through
' RaiseStatusUpdated.
Imports System.Linq.Expressions
Imports System.Data.Linq
Imports System.Data.SqlClient

Public Class ESignInformationManager
    Inherits IRefreshableList(Of ESignInformation)
    Implements IManagerObject(Of ESignInformation)

    ''' <summary>
    ''' Shared, so a handler hears updates announced for every manager instance; the argument is
    ''' whatever ESignatureID the caller passes to RaiseStatusUpdated.
    ''' </summary>
    Public Shared Event StatusUpdated(ByVal esignatureID As Integer)


    'Startup
    Public Sub New(Optional ByVal opt As ESignInformationManagerOption = ESignInformationManagerOption.LoadAll)
        Select Case opt
            Case ESignInformationManagerOption.LoadAll
                client = Function()
                                   ' InitialLoad is set False at the end of every run, so only a
                                   ' run that finds it still True skips RefreshDataContext; every
                                   ' later run refreshes the context first so the query sees
                                   ' current rows rather than cached entities.
                                   If Not InitialLoad Then
                                       RefreshDataContext()
                                   End If
                                   InitialLoad = False
                                   ' No Where clause here, so hidden rows are loaded too.
                                   Return (From x In db.ESignatureInfos Select New ESignInformation(x)).ToList
                               End Function
            Case ESignInformationManagerOption.LoadNone
                client = Function()
                                   If Not InitialLoad Then
                                       RefreshDataContext()
                                   End If
                                   InitialLoad = False
                                   ' Returns an empty list on every run, so the manager starts
                                   ' empty and is filled only through LoadQuery or AddNew.
                                   Return New List(Of ESignInformation)
                               End Function
            Case ESignInformationManagerOption.MustHaveFormLetterID
                client = Function()
                                   If Not InitialLoad Then
                                       RefreshDataContext()
                                   End If
                                   InitialLoad = False
                                   ' A FormLetterID of 0 or less counts as having none, and hidden
                                   ' rows are dropped.
                                   Return (From x In db.ESignatureInfos Where x.FormLetterID > 0 And x.Hidden = False Select New ESignInformation(x)).ToList
                               End Function

            Case ESignInformationManagerOption.MustHaveTemplateID
                client = Function()
                                   If Not InitialLoad Then
                                       RefreshDataContext()
                                   End If
                                   InitialLoad = False
                                   Return (From x In db.ESignatureInfos Where x.ESignTemplateID > 0 And x.Hidden = False Select New ESignInformation(x)).ToList
                               End Function
            Case ESignInformationManagerOption.Viewed
                client = Function()
                                   If Not InitialLoad Then
                                       RefreshDataContext()
                                   End If
                                   InitialLoad = False
                                   ' Unlike the other filters in this constructor, this one keeps
                                   ' hidden rows; any non-null ViewedBy counts as viewed.
                                   Return (From x In db.ESignatureInfos Where x.ViewedBy IsNot Nothing Select New ESignInformation(x)).ToList
                               End Function
            Case ESignInformationManagerOption.Declined
                client = Function()
                                   If Not InitialLoad Then
                                       RefreshDataContext()
                                   End If
                                   InitialLoad = False
                                   ' HasValue guards the nullable flag, so a null Declined column
                                   ' counts as not declined; the EmailSent, Inactive and Expired
                                   ' branches below follow the same pattern.
                                   Return (From x In db.ESignatureInfos Where x.Declined.HasValue AndAlso x.Declined = True And x.Hidden = False Select New ESignInformation(x)).ToList
                               End Function
            Case ESignInformationManagerOption.EmailSent
                client = Function()
                                   If Not InitialLoad Then
                                       RefreshDataContext()
                                   End If
                                   InitialLoad = False
                                   Return (From x In db.ESignatureInfos Where x.EmailSent.HasValue AndAlso x.EmailSent = True And x.Hidden = False Select New ESignInformation(x)).ToList
                               End Function
            Case ESignInformationManagerOption.Inactive
                client = Function()
                                   If Not InitialLoad Then
                                       RefreshDataContext()
                                   End If
                                   InitialLoad = False
                                   Return (From x In db.ESignatureInfos Where x.Inactive.HasValue AndAlso x.Inactive = True And x.Hidden = False Select New ESignInformation(x)).ToList
                               End Function
            Case ESignInformationManagerOption.Expired
                client = Function()
                                   If Not InitialLoad Then
                                       RefreshDataContext()
                                   End If
                                   InitialLoad = False
                                   Return (From x In db.ESignatureInfos Where x.Expired.HasValue AndAlso x.Expired = True And x.Hidden = False Select New ESignInformation(x)).ToList
                               End Function
        End Select
        ' This is the first run of client, so it skips RefreshDataContext.
        Me.AddRange(client())
    End Sub
    ''' <summary>
    ''' id is matched against whichever column filterBy names; for example New(42,
    ''' FilterByContactID) loads the non-hidden rows whose ContactID is 42. Every branch here
    ''' excludes hidden rows.
    ''' </summary>
    Public Sub New(ByVal id As Integer, ByVal filterBy As ESignInformationManagerFilterOption)
        Select Case filterBy
            Case ESignInformationManagerFilterOption.FilterByContactID
                client = Function()
                                   If Not InitialLoad Then
                                       RefreshDataContext()
                                   End If
                                   InitialLoad = False
                                   Return (From x In db.ESignatureInfos Where x.ContactID = id And x.Hidden = False Select New ESignInformation(x)).ToList
                               End Function
            Case ESignInformationManagerFilterOption.FilterByDocumentID
                client = Function()
                                   If Not InitialLoad Then
                                       RefreshDataContext()
                                   End If
                                   InitialLoad = False
                                   Return (From x In db.ESignatureInfos Where x.DocumentID = id And x.Hidden = False Select New ESignInformation(x)).ToList
                               End Function
            Case ESignInformationManagerFilterOption.FilterByDocumentYear
                client = Function()
                                   If Not InitialLoad Then
                                       RefreshDataContext()
                                   End If
                                   InitialLoad = False
                                   ' Here id carries a year number, compared directly with
                                   ' DocumentYear.
                                   Return (From x In db.ESignatureInfos Where x.DocumentYear = id And x.Hidden = False Select New ESignInformation(x)).ToList
                               End Function
            Case ESignInformationManagerFilterOption.FilterByDocumentCategory
                client = Function()
                                   If Not InitialLoad Then
                                       RefreshDataContext()
                                   End If
                                   InitialLoad = False
                                   Return (From x In db.ESignatureInfos Where x.DocumentCategoryID = id And x.Hidden = False Select New ESignInformation(x)).ToList
                               End Function
            Case ESignInformationManagerFilterOption.FilterByDocumentProjectID
                client = Function()
                                   If Not InitialLoad Then
                                       RefreshDataContext()
                                   End If
                                   InitialLoad = False
                                   Return (From x In db.ESignatureInfos Where x.DocumentProjectID = id And x.Hidden = False Select New ESignInformation(x)).ToList
                               End Function
            Case ESignInformationManagerFilterOption.FilterByFormLetterID
                client = Function()
                                   If Not InitialLoad Then
                                       RefreshDataContext()
                                   End If
                                   InitialLoad = False
                                   Return (From x In db.ESignatureInfos Where x.FormLetterID = id And x.Hidden = False Select New ESignInformation(x)).ToList
                               End Function
            Case ESignInformationManagerFilterOption.FilterByTemplateID
                client = Function()
                                   If Not InitialLoad Then
                                       RefreshDataContext()
                                   End If
                                   InitialLoad = False
                                   Return (From x In db.ESignatureInfos Where x.ESignTemplateID = id And x.Hidden = False Select New ESignInformation(x)).ToList

                               End Function
        End Select
        ' This is the first run of client, so it skips RefreshDataContext.
        Me.AddRange(client())
    End Sub
    ''' <summary>
    ''' Runs a caller-supplied query against db and returns the matching wrappers, also adding any
    ''' not yet held to this list. applyAfterCompile lets the caller narrow or order the compiled
    ''' result, and options sets which related rows are loaded eagerly.
    ''' </summary>
    Public Function LoadQuery(ByVal query As Expression(Of Func(Of PelriNorDataContext, IQueryable(Of ESignatureInfo))), Optional ByVal applyAfterCompile As Func(Of IQueryable(Of ESignatureInfo), IQueryable(Of ESignatureInfo)) = Nothing, Optional ByVal options As System.Data.Linq.DataLoadOptions = Nothing) As IList(Of ESignInformation)
        Dim lst As New List(Of ESignInformation)
        If applyAfterCompile Is Nothing Then
            applyAfterCompile = Function(x) x
        End If

        Try
            ' LINQ to SQL refuses changes to DeferredLoadingEnabled or LoadOptions once the
            ' context has run a query, so such a failure is logged through
            ' Utility.HandleExceptionXML and loading carries on with the context's current
            ' settings.
            If db.DeferredLoadingEnabled Then
                db.DeferredLoadingEnabled = False
            End If
            If options IsNot Nothing Then
                db.LoadOptions = options
            End If
        Catch ex As Exception
            Utility.HandleExceptionXML(ex)
        End Try
        ' The query is compiled again on each call and run against the current db; with no
        ' applyAfterCompile the identity function leaves the result unchanged.
        Dim compiled = CompiledQuery.Compile(query)
        For Each itm In applyAfterCompile(compiled(db))
            ' A row whose ID is already in the list reuses the existing wrapper, so callers get
            ' the same instance the list holds and nothing is added twice; the returned list can
            ' therefore mix newly added and previously loaded items.
            If Not Me.ContainsKey(itm.ID) Then
                Dim tmpNew As New ESignInformation(itm)
                Me.Add(tmpNew)
                lst.Add(tmpNew)
            Else
                lst.Add(Me.FirstOrDefault(itm.ID))
            End If
        Next
        Return lst
    End Function
    ''' <summary>
    ''' Nothing is inserted into the context here; Save does that later for items whose Identity is
    ''' still 0.
    ''' </summary>
    Public Overrides Function AddNew() As ESignInformation
        Dim tmp As New ESignInformation()
        Add(tmp)
        Return tmp
    End Function

    Public Overrides Sub Delete(ByVal itm As ESignInformation)
        ' Identity 0 means the row was never saved, so there is nothing to delete and the item
        ' stays in the list.
        If itm.Identity = 0 Then Return
        ' Items whose ManagerGuid differs from this manager's Guid are left untouched.
        If itm.ManagerGuid <> Guid Then Return
        ' Listeners are notified before the database delete, so they hear of it even if the submit
        ' below throws.
        RaiseDeleted(itm)
        Try
            ' DeleteOnSubmit throws when the wrapped entity is not tracked by the current db, such
            ' as one loaded by an earlier context; the fallback looks the row up by ID in the
            ' current context and skips the delete if it is gone.
            db.ESignatureInfos.DeleteOnSubmit(itm._ESignatureInfo)
        Catch exp As Exception
            Dim tmp = (From x In db.ESignatureInfos Where x.ID = itm.Identity).FirstOrDefault
            If tmp IsNot Nothing Then db.ESignatureInfos.DeleteOnSubmit(tmp)
        End Try
        Utility.SubmitChanges(db)
        ' The item leaves the list only after the submit returns without throwing.
        Remove(itm)
    End Sub

    Public Overrides Sub Save()
        ' Save(itm) returns at once for unchanged items, so only changed ones are submitted, with
        ' one submit per item.
        For Each itm In Me
            Save(itm)
        Next
    End Sub
    Public Overrides Sub Save(ByVal itm As ESignInformation)
        If Not itm.HasChanged Then Return
        ' Identity 0 marks an unsaved item: an item still at 0 is inserted and later raises Added,
        ' while one with Identity 17 is only updated and raises Modified.
        Dim isNew As Boolean = itm.Identity = 0

        'Don't insert if an update will do
        If isNew Then
            db.ESignatureInfos.InsertOnSubmit(itm._ESignatureInfo)
        End If

        'Submit
        Try
            Utility.SubmitChanges(db)
        Catch ex As Exception
            ' A failed insert is rethrown; only updates of existing rows get the retry below.
            If isNew = True Then
                Throw ex
            Else
                ' The retry fetches the row again from the current context, copies every field
                ' from the wrapper onto it, points the wrapper's DataSource at that entity and
                ' submits once more; if the row no longer exists the original exception is
                ' rethrown.
                Dim tmp = (From x In db.ESignatureInfos Where x.ID = itm.Identity).FirstOrDefault
                If tmp Is Nothing Then
                    Throw ex
                Else
                    tmp.Completed = itm.Completed
                    tmp.Consented = itm.Consented
                    tmp.ContactID = itm.ContactID
                    tmp.ContactName = itm.ContactName
                    tmp.Declined = itm.Declined
                    tmp.DeclinedBy = itm.DeclinedBy
                    tmp.DeclinedReason = itm.DeclinedReason
                    tmp.DeclinedTime = itm.DeclinedTime
                    tmp.DocumentCategoryID = itm.DocumentCategoryID
                    tmp.DocumentID = itm.DocumentID
                    tmp.DocumentName = itm.DocumentName
                    tmp.DocumentProjectID = itm.DocumentProjectID
                    tmp.DocumentYear = itm.DocumentYear
                    tmp.EmailedTo = itm.EmailedTo
                    tmp.EmailSent = itm.EmailSent
                    tmp.ESignatureID = itm.ESignatureID
                    tmp.ESignatureStatus = itm.ESignatureStatus
                    tmp.ESignTemplateID = itm.ESignTemplateID
                    tmp.Expired = itm.Expired
                    tmp.FormLetterID = itm.FormLetterID
                    tmp.Hidden = itm.Hidden
                    tmp.Inactive = itm.Inactive
                    tmp.LastNotificationDate = itm.LastNotificationDate
                    tmp.SentBy = itm.SentBy
                    tmp.SentDate = itm.SentDate
                    tmp.SignedBy = itm.SignedBy
                    tmp.SignedDocumentID = itm.SignedDocumentID
                    tmp.SignerCount = itm.SignerCount
                    tmp.ViewedBy = itm.ViewedBy
                    itm.DataSource = tmp
                    ' A failure of this second submit is not caught and reaches the caller with
                    ' HasChanged still set.
                    Utility.SubmitChanges(db)
                End If
            End If
        End Try

        'SubmitChanges done
        itm.HasChanged = False
        ' HasChanged is cleared only after a submit succeeds, so any exception above leaves the
        ' item marked for the next Save.
        If isNew Then
            RaiseAdded(itm)
        Else
            RaiseModified(itm)
        End If
    End Sub

    ''' <summary>
    ''' A VB event can only be raised inside its declaring class, so this shared method lets other
    ''' code announce a status change to every StatusUpdated handler.
    ''' </summary>
    Public Shared Sub RaiseStatusUpdated(ByVal esignatureID As Integer)
        RaiseEvent StatusUpdated(esignatureID)
    End Sub

    Public Function AddNew1() As ESignInformation Implements IManagerObject(Of ESignInformation).AddNew
    End Function

    Public Sub Delete1(ByVal itm As ESignInformation) Implements IManagerObject(Of ESignInformation).Delete
    End Sub

    Public Sub Save1() Implements IManagerObject(Of ESignInformation).Save
    End Sub

    Public Sub Save1(ByVal itm As ESignInformation) Implements IManagerObject(Of ESignInformation).Save
    End Sub

End Class
