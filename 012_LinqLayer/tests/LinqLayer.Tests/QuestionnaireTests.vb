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

    <Fact>
    Public Sub AnEmptyQuestionManagerLoadsTheQuestionsOnRefresh()
        StandIn.Use()
        Try
            Dim row As New PortalQuestionnaireQuestion With {.Xml = <QuestionObject><Display>Reloaded</Display></QuestionObject>}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.PortalQuestionnaireQuestions.InsertOnSubmit(row)
                db.SubmitChanges()
            End Using

            Using questions As New QuestionnaireQuestionManager(QuestionManagerCreationFlags.EmptyManager)
                Assert.Empty(questions)
                questions.Refresh()
                Assert.Contains(row.ID, questions.Select(Function(q) q.Identity))
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AQuestionListManagerRereadsAQuestionAnotherManagerSaved()
        StandIn.Use()
        Try
            Dim row As New PortalQuestionnaireQuestion With {.Xml = <QuestionObject><Display>Before</Display></QuestionObject>}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.PortalQuestionnaireQuestions.InsertOnSubmit(row)
                db.SubmitChanges()
            End Using

            Using questions As New QuestionnaireQuestionManager(New List(Of QuestionDetails) From {New QuestionDetails With {.ID = row.ID}})
                Using other As New QuestionnaireQuestionManager(row.ID)
                    Assert.Single(other).Xml = "<QuestionObject><Display>After</Display></QuestionObject>"
                    other.Save()
                End Using
                Assert.Contains("After", Assert.Single(questions).Xml)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
