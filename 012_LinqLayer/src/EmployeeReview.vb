' Wraps one employee review row and keeps its sensitive fields encrypted in a separate XML column,
' with a list-based manager that loads, saves and deletes those rows through one LINQ to SQL data
' context. IDs, date and lock flag live on the EmployeeReviewData row, while eight text fields and
' five rating IDs each live as an encrypted child of one XMLData element. Each field setter
' ignores writes while isLocked is set and otherwise sets HasChanged. Save skips unchanged
' reviews, submits the row, then writes the XML by ReviewID in a separate UPDATE.
Imports System.Data.Linq.SqlClient
Imports System.Xml.Linq
Imports System.Data.SqlClient

''' <summary>
''' Holds a reference to its row rather than copies of its values, so property sets change the row
''' object itself, and changes to loaded rows reach the database when the manager submits.
''' </summary>
Public Class EmployeeReview

    ''' <summary>
    ''' Declared without a type, so the field holds an Object; the HasChanged property converts it
    ''' to Boolean on read.
    ''' </summary>
    Private _HasChanged = False
    ''' <summary>
    ''' Root XMLData element holding the encrypted fields; when it is Nothing, SensitiveData fetches
    ''' it again by EmployeeReviewID.
    ''' </summary>
    Private _sensitiveData As XElement
    Private _EmployeeReviewTable As EmployeeReviewData

    ''' <summary>
    ''' Creates an unsaved review with a fresh row, which Save inserts while EmployeeReviewID is 0,
    ''' and an empty XMLData root; HasChanged starts True so the first Save is not skipped.
    ''' </summary>
    Sub New()
        EmployeeReviewTable = New EmployeeReviewData
        _sensitiveData = New XElement("XMLData")
        HasChanged = True
    End Sub


    ''' <summary>
    ''' Wraps a row already loaded from the database; HasChanged keeps its False default, so an
    ''' untouched loaded review is skipped by Save.
    ''' </summary>
    Sub New(ByVal tbl As EmployeeReviewData)
        EmployeeReviewTable = tbl
        ' Must follow the row assignment, because EmployeeReviewID reads ReviewID from
        ' _EmployeeReviewTable; if the row has no stored XML, GetEncryptedData writes an empty
        ' root to the database during this constructor.
        _sensitiveData = LinqLayer.EmployeeReviewManager.GetEncryptedData(EmployeeReviewID)
    End Sub

    Public Property EmployeeReviewTable() As EmployeeReviewData
        Get
            Return _EmployeeReviewTable
        End Get
        Set(ByVal value As EmployeeReviewData)
            _EmployeeReviewTable = value
        End Set
    End Property

    Public Property HasChanged() As Boolean
        Get
            Return _HasChanged
        End Get
        Set(ByVal value As Boolean)
            _HasChanged = value
        End Set
    End Property

    'Main Table fields
    Public Property EmployeeReviewID As Integer
        Get
            Return nz(_EmployeeReviewTable.ReviewID, 0)
        End Get
        Set(value As Integer)
            ' When the review is locked the assignment is dropped silently and HasChanged is not
            ' set; every field setter below follows the same rule.
            If isLocked Then
                'do not change value
            Else
                _EmployeeReviewTable.ReviewID = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property EmployeeReviewEmpID As Integer
        Get
            Return nz(_EmployeeReviewTable.ReviewedEmployeeID, 0)
        End Get
        Set(value As Integer)
            If isLocked Then
                'do not change value
            Else
                _EmployeeReviewTable.ReviewedEmployeeID = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property EmployeeReviewerID As Integer
        Get
            Return nz(_EmployeeReviewTable.ReviewerEmployeeID, 0)
        End Get
        Set(value As Integer)
            If isLocked Then
                'do not change value
            Else
                _EmployeeReviewTable.ReviewerEmployeeID = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property EmployeeReviewDate As Date
        Get
            Return nz(_EmployeeReviewTable.ReviewDate, NullDate)
        End Get
        Set(value As Date)
            If isLocked Then
                'do not change value
            Else
                _EmployeeReviewTable.ReviewDate = value
                HasChanged = True
            End If
        End Set
    End Property


    ''' <summary>
    ''' Reads and writes the encrypted ReviewNote child of SensitiveData; every text property down
    ''' to EmployeeReviewOther repeats this pattern with its own element name.
    ''' </summary>
    Public Property EmployeeReviewNote As String
        Get
            Dim tmpVal As String = String.Empty
            ' A missing element reads as an empty string, so a field that was never set shows
            ' blank instead of failing.
            If SensitiveData.Element("ReviewNote") IsNot Nothing Then
                tmpVal = SensitiveData.Element("ReviewNote").Value.Decrypt()
            End If
            Return tmpVal
        End Get
        Set(value As String)
            If isLocked Then
                'do not change value
            Else
                ' tmpData refers to the same XElement that SensitiveData returns, so the Add or
                ' Value change below edits the cached element in place, and the assignment at the
                ' end stores that same object again.
                Dim tmpData = SensitiveData
                ' Creates the element on first write and overwrites its text afterwards, so these
                ' setters never add a second element with the same name.
                If tmpData.Element("ReviewNote") Is Nothing Then
                    tmpData.Add(New XElement("ReviewNote", value.Encrypt()))
                Else
                    tmpData.Element("ReviewNote").Value = value.Encrypt
                End If
                ' The SensitiveData setter does not mark changes itself, so this line is what
                ' makes Save write the XML back.
                HasChanged = True
                SensitiveData = tmpData
            End If
        End Set
    End Property

    Public Property EmployeeReviewGrade As String
        Get
            Dim tmpVal As String = String.Empty
            If SensitiveData.Element("ReviewGrade") IsNot Nothing Then
                tmpVal = SensitiveData.Element("ReviewGrade").Value.Decrypt()
            End If
            Return tmpVal
        End Get
        Set(value As String)
            If isLocked Then
                'do not change value
            Else
                Dim tmpData = SensitiveData
                If tmpData.Element("ReviewGrade") Is Nothing Then
                    tmpData.Add(New XElement("ReviewGrade", value.Encrypt()))
                Else
                    tmpData.Element("ReviewGrade").Value = value.Encrypt
                End If
                HasChanged = True
                SensitiveData = tmpData
            End If
        End Set
    End Property

    Public Property EmployeeReviewPeriod As String
        Get
            Dim tmpVal As String = String.Empty
            If SensitiveData.Element("ReviewPeriod") IsNot Nothing Then
                tmpVal = SensitiveData.Element("ReviewPeriod").Value.Decrypt()
            End If
            Return tmpVal
        End Get
        Set(value As String)
            If isLocked Then
                'do not change value
            Else
                Dim tmpData = SensitiveData
                If tmpData.Element("ReviewPeriod") Is Nothing Then
                    tmpData.Add(New XElement("ReviewPeriod", value.Encrypt()))
                Else
                    tmpData.Element("ReviewPeriod").Value = value.Encrypt
                End If
                HasChanged = True
                SensitiveData = tmpData
            End If
        End Set
    End Property
    Public Property EmployeeReviewPerformance As String
        Get
            Dim tmpVal As String = String.Empty
            If SensitiveData.Element("ReviewPerformance") IsNot Nothing Then
                tmpVal = SensitiveData.Element("ReviewPerformance").Value.Decrypt()
            End If
            Return tmpVal
        End Get
        Set(value As String)
            If isLocked Then
                'do not change value
            Else
                Dim tmpData = SensitiveData
                If tmpData.Element("ReviewPerformance") Is Nothing Then
                    tmpData.Add(New XElement("ReviewPerformance", value.Encrypt()))
                Else
                    tmpData.Element("ReviewPerformance").Value = value.Encrypt
                End If
                HasChanged = True
                SensitiveData = tmpData
            End If
        End Set
    End Property
    Public Property EmployeeReviewProductivity As String
        Get
            Dim tmpVal As String = String.Empty
            If SensitiveData.Element("ReviewProductivity") IsNot Nothing Then
                tmpVal = SensitiveData.Element("ReviewProductivity").Value.Decrypt()
            End If
            Return tmpVal
        End Get
        Set(value As String)
            If isLocked Then
                'do not change value
            Else
                Dim tmpData = SensitiveData
                If tmpData.Element("ReviewProductivity") Is Nothing Then
                    tmpData.Add(New XElement("ReviewProductivity", value.Encrypt()))
                Else
                    tmpData.Element("ReviewProductivity").Value = value.Encrypt
                End If
                HasChanged = True
                SensitiveData = tmpData
            End If
        End Set
    End Property
    Public Property EmployeeReviewOrganization As String
        Get
            Dim tmpVal As String = String.Empty
            If SensitiveData.Element("ReviewOrganization") IsNot Nothing Then
                tmpVal = SensitiveData.Element("ReviewOrganization").Value.Decrypt()
            End If
            Return tmpVal
        End Get
        Set(value As String)
            If isLocked Then
                'do not change value
            Else
                Dim tmpData = SensitiveData
                If tmpData.Element("ReviewOrganization") Is Nothing Then
                    tmpData.Add(New XElement("ReviewOrganization", value.Encrypt()))
                Else
                    tmpData.Element("ReviewOrganization").Value = value.Encrypt
                End If
                HasChanged = True
                SensitiveData = tmpData
            End If
        End Set
    End Property
    Public Property EmployeeReviewSkills As String
        Get
            Dim tmpVal As String = String.Empty
            If SensitiveData.Element("ReviewSkills") IsNot Nothing Then
                tmpVal = SensitiveData.Element("ReviewSkills").Value.Decrypt()
            End If
            Return tmpVal
        End Get
        Set(value As String)
            If isLocked Then
                'do not change value
            Else
                Dim tmpData = SensitiveData
                If tmpData.Element("ReviewSkills") Is Nothing Then
                    tmpData.Add(New XElement("ReviewSkills", value.Encrypt()))
                Else
                    tmpData.Element("ReviewSkills").Value = value.Encrypt
                End If
                HasChanged = True
                SensitiveData = tmpData
            End If
        End Set
    End Property
    Public Property EmployeeReviewOther As String
        Get
            Dim tmpVal As String = String.Empty
            If SensitiveData.Element("ReviewOther") IsNot Nothing Then
                tmpVal = SensitiveData.Element("ReviewOther").Value.Decrypt()
            End If
            Return tmpVal
        End Get
        Set(value As String)
            If isLocked Then
                'do not change value
            Else
                Dim tmpData = SensitiveData
                If tmpData.Element("ReviewOther") Is Nothing Then
                    tmpData.Add(New XElement("ReviewOther", value.Encrypt()))
                Else
                    tmpData.Element("ReviewOther").Value = value.Encrypt
                End If
                HasChanged = True
                SensitiveData = tmpData
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rating IDs are stored as encrypted text and parsed after decrypting; a missing element or
    ''' text that does not parse yields 0, never Nothing, even though the property type is nullable.
    ''' </summary>
    Public Property PerformanceRatingID As Integer?
        Get
            Dim tmpVal As Integer = 0
            If SensitiveData.Element("PerformanceRatingID") IsNot Nothing Then
                Integer.TryParse(SensitiveData.Element("PerformanceRatingID").Value.Decrypt(), tmpVal)
            End If
            Return tmpVal
        End Get
        Set(value As Integer?)
            If isLocked Then
                'do not change value
            Else
                Dim tmpData = SensitiveData
                If tmpData.Element("PerformanceRatingID") Is Nothing Then
                    ' Setting Nothing stores the encrypted form of an empty string, because
                    ' ToString of an Integer? with no value gives an empty string; reading it back
                    ' then fails to parse and returns 0.
                    tmpData.Add(New XElement("PerformanceRatingID", value.ToString().Encrypt()))
                Else
                    tmpData.Element("PerformanceRatingID").Value = value.ToString().Encrypt
                End If
                HasChanged = True
                SensitiveData = tmpData
            End If
        End Set
    End Property
    Public Property ProductivityRatingID As Integer?
        Get
            Dim tmpVal As Integer = 0
            If SensitiveData.Element("ProductivityRatingID") IsNot Nothing Then
                Integer.TryParse(SensitiveData.Element("ProductivityRatingID").Value.Decrypt(), tmpVal)
            End If
            Return tmpVal
        End Get
        Set(value As Integer?)
            If isLocked Then
                'do not change value
            Else
                Dim tmpData = SensitiveData
                If tmpData.Element("ProductivityRatingID") Is Nothing Then
                    tmpData.Add(New XElement("ProductivityRatingID", value.ToString().Encrypt()))
                Else
                    tmpData.Element("ProductivityRatingID").Value = value.ToString().Encrypt
                End If
                HasChanged = True
                SensitiveData = tmpData
            End If
        End Set
    End Property
    Public Property OrganizationRatingID As Integer?
        Get
            Dim tmpVal As Integer = 0
            If SensitiveData.Element("OrganizationRatingID") IsNot Nothing Then
                Integer.TryParse(SensitiveData.Element("OrganizationRatingID").Value.Decrypt(), tmpVal)
            End If
            Return tmpVal
        End Get
        Set(value As Integer?)
            If isLocked Then
                'do not change value
            Else
                Dim tmpData = SensitiveData
                If tmpData.Element("OrganizationRatingID") Is Nothing Then
                    tmpData.Add(New XElement("OrganizationRatingID", value.ToString().Encrypt()))
                Else
                    tmpData.Element("OrganizationRatingID").Value = value.ToString().Encrypt
                End If
                HasChanged = True
                SensitiveData = tmpData
            End If
        End Set
    End Property
    Public Property SkillsRatingID As Integer?
        Get
            Dim tmpVal As Integer = 0
            If SensitiveData.Element("SkillsRatingID") IsNot Nothing Then
                Integer.TryParse(SensitiveData.Element("SkillsRatingID").Value.Decrypt(), tmpVal)
            End If
            Return tmpVal
        End Get
        Set(value As Integer?)
            If isLocked Then
                'do not change value
            Else
                Dim tmpData = SensitiveData
                If tmpData.Element("SkillsRatingID") Is Nothing Then
                    tmpData.Add(New XElement("SkillsRatingID", value.ToString().Encrypt()))
                Else
                    tmpData.Element("SkillsRatingID").Value = value.ToString().Encrypt
                End If
                HasChanged = True
                SensitiveData = tmpData
            End If
        End Set
    End Property

    Public Property ConclusionRatingID As Integer?
        Get
            Dim tmpVal As Integer = 0
            If SensitiveData.Element("ConclusionRatingID") IsNot Nothing Then
                Integer.TryParse(SensitiveData.Element("ConclusionRatingID").Value.Decrypt(), tmpVal)
            End If
            Return tmpVal
        End Get
        Set(value As Integer?)
            If isLocked Then
                'do not change value
            Else
                Dim tmpData = SensitiveData
                If tmpData.Element("ConclusionRatingID") Is Nothing Then
                    tmpData.Add(New XElement("ConclusionRatingID", value.ToString().Encrypt()))
                Else
                    tmpData.Element("ConclusionRatingID").Value = value.ToString().Encrypt
                End If
                HasChanged = True
                SensitiveData = tmpData
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads the XML by EmployeeReviewID only when the cache is empty; the constructors normally
    ''' fill it, so this fetch runs after the field has been set to Nothing.
    ''' </summary>
    Public Property SensitiveData As XElement
        Get
            If _sensitiveData Is Nothing Then
                _sensitiveData = LinqLayer.EmployeeReviewManager.GetEncryptedData(EmployeeReviewID)
            End If
            Return _sensitiveData
        End Get
        Set(value As XElement)
            ' Assignment is ignored on a locked review, and unlike the field setters this one does
            ' not mark HasChanged.
            If isLocked Then
                'do not change value
            Else
                _sensitiveData = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The lock flag lives on the row; its setter does not check the lock, so a locked review can
    ''' be unlocked, and it always marks HasChanged so Save persists the change.
    ''' </summary>
    Public Property isLocked As Boolean?
        Get
            Return nz(_EmployeeReviewTable.isLocked, False)
        End Get
        Set(value As Boolean?)
            _EmployeeReviewTable.isLocked = value
            HasChanged = True
        End Set
    End Property

End Class

''' <summary>
''' Loads EmployeeReview objects through one data context that lives as long as the manager; saves
''' and deletes submit through that same context, which is the one that loaded the rows.
''' </summary>
Public Class EmployeeReviewManager
    Inherits List(Of EmployeeReview)
    Implements IDisposable, IManagerObject(Of EmployeeReview)

    ''' <summary>
    ''' Shared by every load, insert and delete of this manager, and released by Dispose.
    ''' </summary>
    Dim db As New PelriNorDataContext(GetSQLConnectionString(120))

    Sub New()

        ' Loads every review, newest ReviewDate first; wrapping each row triggers one XML lookup
        ' by ReviewID in the EmployeeReview constructor.
        For Each tbl In (From x In db.EmployeeReviewDatas Order By x.ReviewDate Descending)
            Add(New EmployeeReview(tbl))
        Next
    End Sub

    Sub New(ByVal EmployeeID As Integer)

        ' Same as above, limited to reviews in which the given employee is the one reviewed, not
        ' the reviewer.
        For Each tbl In (From x In db.EmployeeReviewDatas Where x.ReviewedEmployeeID = EmployeeID Order By x.ReviewDate Descending)
            Add(New EmployeeReview(tbl))
        Next

    End Sub

    ''' <summary>
    ''' The new review is added to this list only; nothing reaches the database until Save, which
    ''' inserts it because its ID is 0.
    ''' </summary>
    Public Function AddNew() As EmployeeReview Implements IManagerObject(Of EmployeeReview).AddNew
        Dim ep As New EmployeeReview
        Me.Add(ep)
        Return ep

    End Function

    Public Sub Save(ByVal itm As EmployeeReview) Implements IManagerObject(Of EmployeeReview).Save
        ' Untouched items are skipped, which is why loaded reviews start with HasChanged False.
        If itm.HasChanged = False Then Exit Sub


        ' An ID of 0 marks a row not yet in the database; existing loaded rows need no call here
        ' because the context already tracks them.
        If itm.EmployeeReviewID = 0 Then
            db.EmployeeReviewDatas.InsertOnSubmit(itm.EmployeeReviewTable)

        End If

        SubmitChanges(db)

        ' The XML column is written by a separate UPDATE keyed on ReviewID after the row is
        ' submitted, so the row exists when it runs; an UPDATE that matches no row changes
        ' nothing.
        SaveEncryptedData(itm.EmployeeReviewID, itm.SensitiveData)
        ' Cleared only after both writes, so if either throws, the item stays marked for another
        ' Save.
        itm.HasChanged = False
    End Sub

    Public Sub Save() Implements IManagerObject(Of EmployeeReview).Save
        ' Save(itm) never adds or removes list items, so iterating Me while saving is allowed.
        For Each itm In Me
            Save(itm)
        Next
    End Sub

    Public Sub Delete(ByVal itm As EmployeeReview) Implements IManagerObject(Of EmployeeReview).Delete
        ' A review with ID 0 was never inserted, so there is no row to delete; the XML lives in
        ' the same row, so deleting the row removes it too.
        If itm.EmployeeReviewID > 0 Then
            db.EmployeeReviewDatas.DeleteOnSubmit(itm.EmployeeReviewTable)
            SubmitChanges(db)
        End If
        ' Runs in both cases, so the list drops the item even if it was never saved.
        Remove(itm)
    End Sub

    Friend Const spUpdateData As String = "DECLARE @xNew xml; DECLARE @reviewid int; SET @reviewid = {0}; SET @xNew = N'{1}'; UPDATE EmployeeReviewData SET XMLData = @xNew WHERE ReviewID = @reviewid"

    Private Const spUpdateDataParams As String = "UPDATE EmployeeReviewData SET XMLData = @xNew WHERE ReviewID = @reviewid"

    Friend Shared Sub SaveEncryptedData(ByVal ReviewID As Integer, ByVal data As XElement)
        ' The whole root, encrypted children included, is serialised by ToString and replaces
        ' whatever XMLData held for that review.
        ScalarConnection.RunSql(spUpdateDataParams, New SqlParameter() {New SqlParameter("@reviewid", ReviewID), New SqlParameter("@xNew", data.ToString)})
    End Sub

    ''' <summary>
    ''' Returns the stored XML for a review, or a new empty XMLData root if the column is empty or
    ''' null; in that case the empty root is also written back so later reads find it.
    ''' </summary>
    Friend Shared Function GetEncryptedData(ReviewID As Integer) As XElement
        Dim xmlVal As String = nz(DLookup("XMLData", "EmployeeReviewData", "ReviewID = " & ReviewID), "")
        Dim tmp As New XElement("XMLData")
        If xmlVal = "" Then
            SaveEncryptedData(ReviewID, tmp)
        Else
            ' Parse throws on text that is not well-formed XML, and nothing here catches it.
            tmp = XElement.Parse(xmlVal)
        End If

        Return tmp
    End Function
#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposedValue ensures the context is disposed at most once, however often Dispose is
        ' called.
        If Not Me.disposedValue Then
            If disposing Then
                db.Dispose()
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
