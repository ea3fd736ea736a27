' Loads, saves and deletes e-signature form letters through the shared db context, wrapping each
' row in ESignFormLetterInformation. Save submits each changed item, raising Added when its
' Identity was 0 and Modified otherwise, then clears HasChanged. Delete touches the table only for
' stored items whose ManagerGuid matches this manager, but always removes the item from the list.
Imports System.Linq.Queryable
Imports System.Linq.Expressions
Public Class ESignFormLetterManager
    Inherits IRefreshableList(Of ESignFormLetterInformation)

    ''' <summary>
    ''' Passing True skips loading, leaving the list empty.
    ''' </summary>
    Public Sub New(Optional loadNone As Boolean = False)
        'Constructors
        If Not loadNone Then AddRange(db.ESignatureFormLetters.Select(Function(x) New ESignFormLetterInformation(x)).ToList)
    End Sub

    Public Overrides Sub Delete(itm As ESignFormLetterInformation)
        If itm.Identity AndAlso itm.ManagerGuid = Guid Then
            RaiseDeleted(itm)
            Try
                db.ESignatureFormLetters.DeleteOnSubmit(itm.DataSource)
            Catch ex As Exception
                Dim dbCert = db.ESignatureFormLetters.FirstOrDefault(Function(x) x.ID = itm.Identity)
                If dbCert IsNot Nothing Then
                    db.ESignatureFormLetters.DeleteOnSubmit(dbCert)
                End If
            End Try

            Utility.SubmitChanges(db)
        End If
        Me.Remove(itm)
    End Sub

    Public Overrides Sub Save()
        Me.ForEach(Sub(x) Save(x))
    End Sub
    Public Overrides Sub Save(itm As ESignFormLetterInformation)
        If itm.HasChanged = True Then

            Dim newInfo As Boolean = (itm.Identity = 0)
            Dim dbCert As ESignatureFormLetters
            If newInfo Then
                db.ESignatureFormLetters.InsertOnSubmit(CType(itm.DataSource, ESignatureFormLetters))
            End If
            Try
                Utility.SubmitChanges(db)
            Catch ex As Exception
                ' For an existing item, a failed submit is retried on a freshly loaded row
                ' carrying the item's Name, which then replaces the wrapped row; new items, or IDs
                ' no longer in the table, rethrow.
                If newInfo Then Throw ex
                dbCert = db.ESignatureFormLetters.FirstOrDefault(Function(x) x.ID = itm.Identity)
                If dbCert Is Nothing Then Throw ex
                dbCert.Name = itm.Name
                itm.DataSource = dbCert
                Utility.SubmitChanges(db)
            End Try


            itm.HasChanged = False

            If newInfo Then
                Me.RaiseAdded(itm)
            Else
                Me.RaiseModified(itm)
            End If


        End If
    End Sub
    Public Overrides Function AddNew() As ESignFormLetterInformation
        Dim newItm As New ESignFormLetterInformation
        Me.Add(newItm)
        Return newItm
    End Function

End Class 
