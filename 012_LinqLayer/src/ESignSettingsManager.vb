' Loads one company's e-signature settings through the LINQ data context into ESignSettings
' wrappers and saves changed wrappers back with SubmitChanges. The constructor guarantees at least
' one item. If the company has no row, it adds a new wrapper, which its own CompanyID assignment
' marks changed, so the first Save inserts it. LoadQuery merges further results into the list by
' ID.
Imports System.Data.Linq
Imports PelvoNex.OTCommon.Utility

Partial Public Class ESignSettingsManager
    Inherits IRefreshableList(Of ESignSettings)

#Region "Constructors"
    Public Sub New(_companyID As Integer)
        ' The query is stored in client and is also run once here to fill the list.
        client = Function() (From x In db.ESignatureSettings Where x.CompanyID = _companyID Select New ESignSettings(x)).ToList()
        AddRange(client.Invoke())
        If Count = 0 Then
            Add(New ESignSettings(_companyID))
        End If
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    '''     Run query against db.ESignatureSettings.
    ''' </summary>
    ''' <param name="applyAfterCompile"> (optional, default is null) 
    '''     Gets an applied Expression in a Lambda that will be applied to the IQueryable before ToList is called
    ''' </param>
    Public Overloads Function LoadQuery(query As Expressions.Expression(Of Func(Of PelriNorDataContext, IQueryable(Of ESignatureSettings))),
                                        Optional applyAfterCompile As Func(Of IQueryable(Of ESignatureSettings), IQueryable(Of ESignatureSettings)) = Nothing,
                                        Optional options As System.Data.Linq.DataLoadOptions = Nothing) As IList(Of ESignSettings)
        Dim ret As New List(Of ESignSettings)
        If applyAfterCompile Is Nothing Then applyAfterCompile = Function(x) x
        Try
            If db.DeferredLoadingEnabled Then
                db.DeferredLoadingEnabled = False
            End If

            ' A failure while setting these options is passed to HandleExceptionXML, and the query
            ' still runs.
            If options IsNot Nothing Then db.LoadOptions = options
        Catch ex As Exception
            HandleExceptionXML(ex)
        End Try
        Dim ttt = CompiledQuery.Compile(query)
        For Each itm In applyAfterCompile(ttt(db))
            ' An ID already in the list reuses its existing wrapper, so ret and the list share one
            ' object per ID and any pending edits on it are kept.
            If Not ContainsKey(itm.ID) Then
                Dim l As New ESignSettings(itm)
                Add(l)
                ret.Add(l)
            Else
                ret.Add([FirstOrDefault](itm.ID))
            End If
        Next
        Return ret
    End Function

    Public Overrides Sub Delete(itm As ESignSettings)
        Throw New NotSupportedException()
    End Sub

    Public Overrides Sub Save()
        For Each itm In Me
            Save(itm)
        Next
    End Sub

    Public Overrides Sub Save(itm As ESignSettings)
        If itm.HasChanged Then
            ' Identity 0 means the row has no ID yet, so it is queued for insert; a row that has
            ' an ID is updated through the tracked entity when SubmitChanges runs.
            Dim isNew = itm.Identity = 0
            If isNew Then db.ESignatureSettings.InsertOnSubmit(itm.DataSource)
            Try
                SubmitChanges(db)
            Catch ex As Exception
                If isNew Then
                    Throw ex
                Else
                    Dim t = db.ESignatureSettings.FirstOrDefault(Function(x) x.ID = itm.Identity)
                    If t IsNot Nothing Then Throw ex
                    itm.DataSource = t
                    SubmitChanges(db)
                End If
            End Try
            ' The flag is cleared only after a successful submit, and Added or Modified is raised
            ' to match the insert or the update.
            itm.HasChanged = False
            If isNew Then
                RaiseAdded(itm)
            Else
                RaiseModified(itm)
            End If
        End If
    End Sub

    Public Overrides Function AddNew() As ESignSettings
        Throw New NotSupportedException()
    End Function
#End Region
End Class
