' Gathers every kind of dated entry kept for one contact into one flat list of NoteItems so they
' can be shown and edited together: notes, schedule entries, calls, to-dos, project notes and time
' cards. The constructor loads each source through its own manager and copies its fields into a
' NoteItems, tagging each item with a Type string and a matching TypeID from 1 to 6. Save
' dispatches on that Type string, reloads the matching source manager for the same contact, finds
' the original record by ID and writes back only the note text and subject. The Type and ID of
' each item must therefore stay as loaded for an edit to reach the right record.
Imports System.Data.Linq

''' <summary>
''' One row of the combined list; ID holds the source record's key, which is an appointment, project
''' or time card ID depending on Type.
''' </summary>
Public Class NoteItems
    Implements IDisposable, IComparable(Of NoteItems)

    Private _HasChanged As Boolean = False
    Private _Note As String = ""
    Private _Subject As String = ""
    ''' <summary>
    ''' Save does not read this flag, so it does not limit what gets written.
    ''' </summary>
    Public Property HasChanged As Boolean
        Set(value As Boolean)
            _HasChanged = value
        End Set
        Get
            Return _HasChanged
        End Get
    End Property


    Public Property EmployeeInitials As String

    Public Property ID As Integer

    Public Property ItemDate As Date

    Public Property [Type] As String

    Public Property TypeID As Integer


    Public Property EventTypeID As Integer

    Public Property Subject As String
        Set(value As String)
            ' VB's <> treats Nothing and "" as equal, so assigning Nothing to an empty subject
            ' neither stores it nor flags a change. Items filled by the constructor start from "",
            ' so any non-empty loaded subject or note sets HasChanged to True.
            If _Subject <> value Then
                _Subject = value
                HasChanged = True
            End If
        End Set
        Get
            Return _Subject
        End Get
    End Property


    Public Property Note As String
        Set(value As String)
            If _Note <> value Then

                _Note = value
                HasChanged = True
            End If

        End Set
        Get
            Return _Note
        End Get
    End Property

    ''' <summary>
    ''' Treats every pair of items as equal.
    ''' </summary>
    Public Function CompareTo(other As NoteItems) As Integer Implements IComparable(Of NoteItems).CompareTo
        Return 0
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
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

Public Class NoteItemsManager
    Inherits List(Of NoteItems)
    Implements IDisposable
    Implements IManagerObject(Of NoteItems)

    Private db As PelriNorDataContext = New PelriNorDataContext(Utility.GetSQLConnectionString(ConnCmdTimeout.DEFAULT))
    ''' <summary>
    ''' Contact whose records Save reloads; set once in the constructor.
    ''' </summary>
    Private conID As Integer = 0
    Private empID As Integer = 0

    ''' <summary>
    ''' Items are appended by source in a fixed order (notes, schedules, calls, to-dos, project
    ''' notes, time cards) and are not sorted afterwards.
    ''' </summary>
    Public Sub New(ContactID As Integer, EmployeeID As Integer)
        MyBase.New

        conID = ContactID
        empID = EmployeeID

        Dim nm As New NoteManager(ContactID)
        Dim sm As New ScheduleManager(ContactID, ScheduleManager.ID_Type.ContactID)

        Dim cm As New CallsManager(ContactID)

        Dim tdm As New ToDoManager(ContactID)
        Dim prm As New ProjectManager(ContactID, True)
        Dim tcm As New TimeCardManager(ContactID, TimeCardManager.IDType.ContactID)

        nm.ForEach(Sub(n)



                       Dim ni As New NoteItems

                       ni.EmployeeInitials = Utility.GetStaffInitials(n.EmployeeID)
                       ni.ID = n.AppointmentID
                       ni.ItemDate = n.NoteDate
                       ni.Note = Utility.nz(n.MemoString, "")
                       ni.Subject = Utility.nz(n.EditString, "")
                       ni.Type = "Note"
                       ' TypeID mirrors the Type string, from 1 for Note to 6 for TimeCard; Save
                       ' itself checks only Type.
                       ni.TypeID = 1
                       ni.EventTypeID = n.TypeID
                       Me.Add(ni)


                   End Sub)

        sm.ForEach(Sub(s)
                       Dim ni As New NoteItems

                       ni.EmployeeInitials = Utility.GetStaffInitials(s.EmployeeID)
                       ni.ID = s.AppointmentID
                       ni.ItemDate = s.ScheduleDate
                       ni.Note = Utility.nz(s.Notes, "")
                       ni.Subject = Utility.nz(s.EditString, "")
                       ni.Type = "Schedule"
                       ni.TypeID = 2
                       ni.EventTypeID = s.EventTypeID

                       Me.Add(ni)

                   End Sub)

        cm.ForEach(Sub(c)
                       Dim ni As New NoteItems

                       ' Calls take their initials from CallFor rather than from an EmployeeID.
                       ni.EmployeeInitials = Utility.GetStaffInitials(c.CallFor)
                       ni.ID = c.AppointmentID
                       ni.ItemDate = c.CallDate
                       ni.Note = Utility.nz(c.Notes, "")
                       ni.Subject = Utility.nz(c.EditString, "")
                       ni.Type = "Call"
                       ni.TypeID = 3
                       ni.EventTypeID = c.TypeID


                       Me.Add(ni)

                   End Sub)

        tdm.ForEach(Sub(t)
                        Dim ni As New NoteItems

                        ni.EmployeeInitials = Utility.GetStaffInitials(t.EmployeeID)
                        ni.ID = t.AppointmentID
                        ni.ItemDate = t.ToDoDate
                        ni.Note = Utility.nz(t.Notes, "")
                        ni.Subject = Utility.nz(t.EditString, "")
                        ni.Type = "ToDo"
                        ni.TypeID = 4
                        ni.EventTypeID = t.TypeID


                        Me.Add(ni)

                    End Sub)

        ' A project with no notes adds no items.
        prm.ForEach(Sub(p)

                        Dim pnm As New ProjectNotesManager(p.ProjectID)

                        pnm.ForEach(Sub(pn)
                                        Dim ni As New NoteItems

                                        ' One item per project note, but ID, date and initials
                                        ' come from the project, so all notes of one project share
                                        ' an ID and Save tells them apart by position. For
                                        ' example, project 42 with three notes gives three items
                                        ' with ID 42, in the order ProjectNotesManager returned
                                        ' them.
                                        ni.EmployeeInitials = Utility.GetStaffInitials(p.EmployeeID)
                                        ni.ID = p.ProjectID
                                        ni.ItemDate = p.DueDate
                                        ni.Note = Utility.nz(pn.Text, "")
                                        ni.Subject = pn.Subject
                                        ni.Type = "Project"
                                        ni.TypeID = 5
                                        ni.EventTypeID = 0


                                        Me.Add(ni)
                                    End Sub)


                    End Sub)

        tcm.ForEach(Sub(t)
                        Dim ni As New NoteItems

                        ni.EmployeeInitials = Utility.GetStaffInitials(t.EmployeeID)
                        ni.ID = t.TimeCardID
                        ni.ItemDate = t.TimeCardDate
                        ni.Note = Utility.nz(t.Note, "")
                        ' Time cards carry no subject, and Save writes back only their note.
                        ni.Subject = ""
                        ni.Type = "TimeCard"
                        ni.TypeID = 6
                        ni.EventTypeID = 0

                        Me.Add(ni)

                    End Sub)



    End Sub

    ''' <summary>
    ''' The new item has no Type, so Save matches no Case and persists nothing for it.
    ''' </summary>
    Public Function AddNew() As NoteItems Implements IManagerObject(Of NoteItems).AddNew

        AddNew = New NoteItems
        Me.Add(AddNew)

    End Function

    Public Sub Delete(itm As NoteItems) Implements IManagerObject(Of NoteItems).Delete

    End Sub

    ''' <summary>
    ''' Saves every item whether changed or not, and each call builds a fresh source manager, so the
    ''' cost grows with the list size.
    ''' </summary>
    Public Sub Save() Implements IManagerObject(Of NoteItems).Save

        For Each itm As NoteItems In Me
            Save(itm)
        Next

    End Sub

    ''' <summary>
    ''' Only Note and Subject are written back; date, type and initials are not persisted from here.
    ''' If no source record matches the ID, nothing is saved.
    ''' </summary>
    Public Sub Save(itm As NoteItems) Implements IManagerObject(Of NoteItems).Save

        Select Case itm.Type

            Case "Note"

                Dim nm As New NoteManager(conID)

                For Each n In nm
                    If itm.ID = n.AppointmentID Then
                        n.Notes = itm.Note
                        n.EditString = itm.Subject
                        nm.Save(n)
                    End If
                Next

            Case "Schedule"

                Dim sm As New ScheduleManager(conID, ScheduleManager.ID_Type.ContactID)

                For Each s In sm
                    If itm.ID = s.AppointmentID Then
                        s.Notes = itm.Note
                        s.EditString = itm.Subject
                        sm.Save(s)
                    End If
                Next

            Case "Call"

                Dim cm As New CallsManager(conID)

                For Each c In cm
                    If itm.ID = c.AppointmentID Then
                        c.Notes = itm.Note
                        c.EditString = itm.Subject
                        cm.Save(c)
                    End If
                Next

            Case "ToDo"
                Dim tdm As New ToDoManager(conID)

                For Each t In tdm
                    If itm.ID = t.AppointmentID Then
                        t.Notes = itm.Note
                        t.EditString = itm.Subject
                        tdm.Save(t)
                    End If
                Next

            Case "Project"
                Dim prm As New ProjectManager(conID, True)

                For Each p In prm
                    If itm.ID = p.ProjectID Then
                        Dim pnm As New ProjectNotesManager(p.ProjectID)
                        ' Gives this item's position among the project items that share its ID,
                        ' matched by reference. For example, the second of three items for project
                        ' 42 gives 1, so pnm(1) is updated. This depends on ProjectNotesManager
                        ' returning the notes in the same order as at load.
                        Dim idx As Integer = Me.FindAll(Function(x) x.Type = "Project" AndAlso x.ID = itm.ID).IndexOf(itm)
                        ' An index beyond the notes now stored is skipped rather than written to
                        ' another note.
                        If idx >= 0 AndAlso idx < pnm.Count Then
                            Dim n = pnm(idx)
                            n.Text = itm.Note
                            n.Subject = itm.Subject
                            pnm.Save(n)
                        End If
                    End If
                Next
            Case "TimeCard"

                Dim tcm As New TimeCardManager(conID, TimeCardManager.IDType.ContactID)

                For Each tc In tcm
                    If itm.ID = tc.TimeCardID Then
                        tc.Note = itm.Note

                        tcm.Save(tc)
                    End If
                Next


        End Select

    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Only the context is released; the items hold nothing that needs disposing.
                If db IsNot Nothing Then db.Dispose()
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
