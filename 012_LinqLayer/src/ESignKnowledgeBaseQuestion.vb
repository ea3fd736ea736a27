' Holds one knowledge-base question and answer keyed by the pair ContactID and AltContactID,
' reading it from the ESignatureKnowledgeBaseQuestions table when built and writing it back with
' Save. The key constructor checks DCount for the pair first and only then reads the first
' returned row through ReadFromDataRow. A pair with no stored row therefore leaves Question and
' Answer empty. Save repeats the same DCount check to choose UPDATE or INSERT, so a new pair is
' inserted on its first save and updated after that.
Imports PelvoNex.OTCommon.Utility

Public Class ESignKnowledgeBaseQuestion
    Implements IDisposable


#Region "Member Variables"
    Private _contactID As Integer = 0
    ''' <summary>
    ''' -1 matches the optional default in the key constructor and in the manager's Get, so a lookup
    ''' that leaves out the alternate ID targets the row stored with -1.
    ''' </summary>
    Private _altContactID As Integer = -1
    Private _question As String = String.Empty
    Private _answer As String = String.Empty
#End Region

#Region "Properties"
    Public ReadOnly Property ContactID As Integer
        Get
            Return _contactID
        End Get
    End Property

    Public ReadOnly Property AltContactID As Integer
        Get
            Return _altContactID
        End Get
    End Property

    Public Property Question As String
        Get
            Return _question
        End Get
        Set(value As String)
            ' Nothing becomes an empty string and longer text is cut, so a 300-character question
            ' keeps its first 256; values loaded by ReadFromDataRow go straight to the field and
            ' skip this step.
            _question = If(value, String.Empty)
            If _question.Length > 256 Then
                _question = _question.Substring(0, 256)
            End If
        End Set
    End Property

    Public Property Answer As String
        Get
            Return _answer
        End Get
        Set(value As String)
            _answer = If(value, String.Empty)
            If _answer.Length > 256 Then
                _answer = _answer.Substring(0, 256)
            End If
        End Set
    End Property

    Public ReadOnly Property HasQuestion As Boolean
        Get
            ' Whitespace-only text counts as no question, so "   " gives False.
            Return Not String.IsNullOrWhiteSpace(Question)
        End Get
    End Property

    Public ReadOnly Property HasAnswer As Boolean
        Get
            Return Not String.IsNullOrWhiteSpace(Answer)
        End Get
    End Property
#End Region

#Region "Constructors"
    Public Sub New(_contactID As Integer, Optional _altContactID As Integer = -1)
        Me._contactID = _contactID
        Me._altContactID = _altContactID

        If DCount("ContactID", "ESignatureKnowledgeBaseQuestions", $"ContactID = {ContactID} AND AltContactID = {AltContactID}") > 0 Then
            Using dt As DataTable = DTable($"SELECT ContactID, AltContactID, Question, Answer FROM ESignatureKnowledgeBaseQuestions WHERE ContactID = {ContactID} AND AltContactID = {AltContactID}")
                ReadFromDataRow(dt.Rows.Cast(Of DataRow)().FirstOrDefault())
            End Using
        End If
    End Sub

    Public Sub New(dr As DataRow)
        ReadFromDataRow(dr)
    End Sub

    ''' <summary>
    ''' Columns are read by name, so both the key query and the manager's SELECT * must return
    ''' ContactID, AltContactID, Question and Answer.
    ''' </summary>
    Private Sub ReadFromDataRow(dr As DataRow)
        _contactID = dr("ContactID")
        _altContactID = dr("AltContactID")
        _question = dr("Question")
        _answer = dr("Answer")
    End Sub
#End Region

#Region "Methods"
    Public Sub Save()
        Dim sql As String = String.Empty
        If DCount("ContactID", "ESignatureKnowledgeBaseQuestions", $"ContactID = {ContactID} AND AltContactID = {AltContactID}") > 0 Then
            ' Single quotes are doubled so that text like it's becomes it''s and stays inside the
            ' SQL literal; the integer key values are written as they are.
            sql = $"UPDATE ESignatureKnowledgeBaseQuestions SET Question = '{Question.Replace("'", "''")}', Answer = '{Answer.Replace("'", "''")}' WHERE ContactID = {ContactID} AND AltContactID = {AltContactID}"
        Else
            sql = $"INSERT INTO ESignatureKnowledgeBaseQuestions (ContactID, AltContactID, Question, Answer) VALUES ({ContactID}, {AltContactID}, '{Question.Replace("'", "''")}', '{Answer.Replace("'", "''")}')"
        End If
        RunSQL(sql)
    End Sub
#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                _contactID = 0
                _altContactID = 0
                Question = String.Empty
                Answer = String.Empty
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region

End Class
