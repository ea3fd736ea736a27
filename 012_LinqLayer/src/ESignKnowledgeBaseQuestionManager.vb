' Keeps an in-memory list of knowledge-base questions and hands out one shared instance per
' ContactID and AltContactID pair. The constructor can fill the list from every table row. Get
' returns the cached instance, or builds one (which loads any stored row) and adds it, so later
' calls for the same pair return the same object. Save writes either one given question or every
' listed question through its own Save.
Imports PelvoNex.OTCommon.Utility

Public Class ESignKnowledgeBaseQuestionManager
    Inherits List(Of ESignKnowledgeBaseQuestion)
    Implements IDisposable


#Region "Enums"
    Public Enum LoadMethod
        None
        All
    End Enum
#End Region

#Region "Constructors"
    Public Sub New(Optional loadMethod As LoadMethod = LoadMethod.None)
        ' LoadMethod.None leaves the list empty, so questions then enter only through Get.
        If loadMethod = LoadMethod.All Then
            Using dt As DataTable = DTable("SELECT * FROM ESignatureKnowledgeBaseQuestions")
                AddRange(dt.Rows.Cast(Of DataRow)().Select(Function(x) New ESignKnowledgeBaseQuestion(x)).ToList())
            End Using
        End If
    End Sub
#End Region

#Region "Methods"
    Public Function [Get](contactID As Integer, Optional altContactID As Integer = -1) As ESignKnowledgeBaseQuestion
        Dim question As ESignKnowledgeBaseQuestion = Me.FirstOrDefault(Function(x) x.ContactID = contactID AndAlso x.AltContactID = altContactID)
        If question Is Nothing Then
            question = New ESignKnowledgeBaseQuestion(contactID, altContactID)
            Add(question)
        End If
        Return question
    End Function

    Public Sub Save(Optional question As ESignKnowledgeBaseQuestion = Nothing)
        If question IsNot Nothing Then
            question.Save()
        Else
            ' Each item chooses UPDATE or INSERT for itself, so every question in the list is
            ' written, whether or not it was edited.
            ForEach(Sub(x As ESignKnowledgeBaseQuestion)
                        x.Save()
                    End Sub)
        End If
    End Sub
#End Region

#Region "IDisposable Support"
    ' To detect redundant calls
    Private disposedValue As Boolean

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                ForEach(Sub(x As ESignKnowledgeBaseQuestion)
                            x.Dispose()
                        End Sub)
                ' The list is cleared after disposing, so it no longer holds the reset items.
                Me.Clear()
            End If
        End If

        disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region

End Class
