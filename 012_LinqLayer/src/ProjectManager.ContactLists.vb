Imports System.Data.Linq
Imports System.Data.OleDb
Imports System.Dynamic
Imports System.Transactions
Imports OTP.Enums
Imports OTP.WPFFilters


Partial Public Class ProjectManager
    Inherits IRefreshableList(Of Project)


    ''' <summary>
    ''' Retrieves a list of projects for the given contact, sorted by due date
    ''' </summary>
    ''' <param name="ContactId"></param>
    ''' <param name="IncludeBilling">If true, projects of contacts billed to the given contact are returned as well.</param>
    ''' <param name="IncludeCompleted">If true, completed projects are added after the open ones.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetList(ContactId As Integer, IncludeBilling As Boolean, IncludeCompleted As Boolean) As List(Of Project)
        ' Every call after the first refreshes the data context before querying; the first call
        ' uses the context as it stands.
        If Not InitialLoad Then
            RefreshDataContext()
        End If
        InitialLoad = False
        Dim projects As New List(Of Project)

        If IncludeBilling Then

            ' The join takes the contact's own projects plus those of contacts whose billing
            ' contact is ContactId. A null completed flag counts as open.
            Dim dtsB = From p In db.tblProjects Join c In db.tblContacts On p.fldProjectContactID Equals c.fldContactID
                       Where (c.fldBillingContactID = ContactId Or c.fldContactID = ContactId) And (p.fldProjectCompleted = False Or p.fldProjectCompleted Is Nothing)
                       Order By p.fldProjectDueDate.Value Ascending
                       Select p
            For Each projctmp In dtsB
                projects.Add(New Project(projctmp))
            Next

            If IncludeCompleted Then
                ' If() maps a null completed flag to False, so each project lands in exactly one
                ' of the open or completed lists.
                Dim dtsCopt = From p In db.tblProjects Join c In db.tblContacts On p.fldProjectContactID Equals c.fldContactID
                              Where (c.fldBillingContactID = ContactId Or c.fldContactID = ContactId) And If(p.fldProjectCompleted, False) = True
                              Order By p.fldProjectDueDate.Value Ascending
                              Select p
                For Each projctmp In dtsCopt
                    projects.Add(New Project(projctmp))
                Next
            End If
        Else
            ' Without billing, only projects whose own contact is ContactId are returned.
            Dim dtsBi = From p In db.tblProjects
                        Where p.fldProjectContactID = ContactId And (p.fldProjectCompleted = False Or p.fldProjectCompleted Is Nothing)
                        Order By p.fldProjectDueDate.Value Ascending
            For Each projctmp In dtsBi
                projects.Add(New Project(projctmp))
            Next
            If IncludeCompleted Then
                ' Here completed projects come newest due date first, while open ones stay oldest
                ' first. Projects with a null completed flag are left out.
                Dim dtsBc = From p In db.tblProjects Where p.fldProjectContactID = ContactId And p.fldProjectCompleted = True
                            Order By p.fldProjectDueDate.Value Descending
                For Each projctmp In dtsBc
                    projects.Add(New Project(projctmp))
                Next
            End If
        End If
        Return projects
    End Function
    ''' <summary>
    ''' Retrieves a list of projects for the given year, open projects first, then by due date
    ''' </summary>
    ''' <param name="Year"></param>
    ''' <param name="contactId">If greater than zero, only the projects of this contact are returned.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetList(contactId As Integer, Year As Integer) As List(Of Project)
        If Not InitialLoad Then
            RefreshDataContext()
        End If
        InitialLoad = False
        Dim projects As List(Of Project)
        ' A contactId of zero or below returns the year's projects for all contacts.
        If contactId > 0 Then
            ' Sorting on the completed flag puts False before True, so open projects come first.
            Dim dtsY = From p In db.tblProjects
                       Where p.fldProjectContactID = contactId And
                           p.fldProjectYear = Year
                       Order By p.fldProjectCompleted, p.fldProjectDueDate
            projects = New List(Of Project)
            For Each projctmp In dtsY
                projects.Add(New Project(projctmp))
            Next


        Else        ' all contacts
            Dim dtsA = From p In db.tblProjects
                       Where p.fldProjectYear = Year
                       Order By p.fldProjectCompleted, p.fldProjectDueDate
            projects = New List(Of Project)
            For Each projctmp In dtsA
                projects.Add(New Project(projctmp))
            Next

        End If

        Return projects

    End Function



End Class
