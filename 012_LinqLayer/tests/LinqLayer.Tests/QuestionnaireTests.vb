Imports Xunit

''' <summary>
''' Questionnaires and choices keep their content as XML in their row; the portal module reads
''' them back through Deserialized.
''' </summary>
Public Class QuestionnaireTests

    <Fact>
    Public Sub QuestionnaireXmlIsReadBackWithTheRowsID()
        Dim q As New Questionnaire
        q.Serialize(New QuestionnaireObject With {
            .Title = "Intake",
            .EntityTypeIDs = New List(Of Integer) From {2},
            .Questions = New List(Of QuestionDetails) From {New QuestionDetails With {.ID = 11}, New QuestionDetails With {.ID = 12}}})
        Dim row = CType(q.DataSource, PortalQuestionnaire)
        row.ID = 5

        Dim reread As New Questionnaire(row)

        Assert.True(q.HasChanged)
        Assert.Equal("Intake", reread.Title)
        Assert.Equal({2}, reread.EntityTypeIDs)
        Assert.Equal({11, 12}, reread.AssociatedQuestionIDs)
        Assert.Equal(5, reread.Deserialized.ID)
    End Sub

End Class
