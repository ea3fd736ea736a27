''' <summary>
''' Used by form to fill properties. A linked list is used as the flow of properties which is used may vary on the logic of the values of preceeding properties
''' </summary>
''' <remarks></remarks>
Public Class ContactProperty
    Implements IDisposable
    Public ContactID As Integer
    Public Contact As Contact
    Public PropertyName As System.Reflection.PropertyInfo
    Public Used As Boolean ' default should be true.
    Public Selected As Boolean

    Sub New()
        ContactID = 0
        Contact = Nothing
        PropertyName = Nothing
        Used = True
        Selected = False
    End Sub
    ' IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Disposing an entry also disposes the Contact it points to, once.
        If Not disposedValue Then
            If Contact IsNot Nothing Then Contact.Dispose()
        End If
        disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
''' <summary>
''' An iterator that hold the flow of properties and values for a contact.
''' </summary>
''' <remarks>NOT READY YET</remarks>
#Region "This is not ready yet"
''' <summary>
''' Keeps its entries in fLDInfoList, which the constructors, SetFlag, SetContact and Dispose use;
''' fLDInfo is the current node.
''' </summary>
Public Class ContactPropertyManager
    Inherits LinkedList(Of ContactProperty)
    Implements IManagerObject(Of ContactProperty), IDisposable
    Public ThisContact As Contact
    Public contactID As Integer = New Integer
    Public fLDInfoList As LinkedList(Of ContactProperty)
    Public fLDInfo As LinkedListNode(Of ContactProperty)

    Sub New()
        ThisContact = New Contact
        ' Every constructor starts the list with this one blank entry, bound to a new Contact with
        ' ID 0.
        fLDInfo = New LinkedListNode(Of ContactProperty)(New ContactProperty)
        fLDInfo.Value.Contact = ThisContact
        fLDInfo.Value.ContactID = contactID
        fLDInfoList = New LinkedList(Of ContactProperty)
        fLDInfoList.AddFirst(fLDInfo)
    End Sub

    Sub New(Cntct As Contact)
        Me.New()
        ThisContact = Cntct
        contactID = Cntct.ContactID
        For Each p As System.Reflection.PropertyInfo In Cntct.GetType.GetProperties
            ' Only properties with a value get an entry.
            If Cntct.GetValue(p.Name) IsNot Nothing Then
                ' Each pass builds a new node for the property, appends it, and makes it current.
                fLDInfo = New LinkedListNode(Of ContactProperty)(New ContactProperty)
                fLDInfo.Value.Contact = Cntct
                fLDInfo.Value.ContactID = Cntct.ContactID
                fLDInfo.Value.PropertyName = p
                fLDInfoList.AddLast(fLDInfo)
                fLDInfo = fLDInfoList.Last
            End If
        Next
    End Sub

    Sub New(ByVal cID As Integer)

        Me.New(New ContactManager(cID, ContactManager.ID_Type.ContactID, -1).First)
    End Sub
    Public Sub Save(itm As ContactProperty) Implements IManagerObject(Of ContactProperty).Save
        fLDInfo.Value = itm
    End Sub

    Public Sub Save() Implements IManagerObject(Of ContactProperty).Save
    End Sub

    Public Sub Delete(itm As ContactProperty) Implements IManagerObject(Of ContactProperty).Delete
        fLDInfoList.Remove(itm)

    End Sub

    Public Function AddNew() As ContactProperty Implements IManagerObject(Of ContactProperty).AddNew
        ' Returns the new entry, which is also the current node in fLDInfo.
        fLDInfo = New LinkedListNode(Of ContactProperty)(New ContactProperty)
        fLDInfoList.AddLast(fLDInfo)
        Return fLDInfo.Value
    End Function

    ''' <summary>
    ''' Rebinds entries in fLDInfoList only; entries of the inherited list keep their Contact.
    ''' </summary>
    Public Sub SetContact(cntct As Contact)
        If fLDInfoList IsNot Nothing Then
            For Each flld In fLDInfoList
                flld.Contact = cntct
                flld.ContactID = cntct.ContactID
            Next
        End If
    End Sub
    ''' <summary>
    ''' Toggles Selected for the named property; a property with no entry yet gets a new one,
    ''' already selected, at the end of the list.
    ''' </summary>
    Public Function SetFlag(Propname As String) As ContactProperty
        Dim ppname = GetType(Contact).GetProperty(Propname)
        Dim flld = (From c In fLDInfoList Where c.PropertyName Is ppname).FirstOrDefault
        fLDInfo = fLDInfoList.Find(flld)
        If fLDInfo Is Nothing Then
            flld = New ContactProperty
            flld.PropertyName = ppname
            flld.Selected = True
            flld.ContactID = contactID
            flld.Contact = ThisContact
            fLDInfoList.AddLast(flld)
            fLDInfo = fLDInfoList.Last
        ElseIf fLDInfo.Value.Selected Then
            fLDInfo.Value.Selected = False
        Else
            fLDInfo.Value.Selected = True
        End If

        Return flld

    End Function
    ' IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Dim lastitem = Me.LastOrDefault
                ' Each entry disposes its Contact too, and entries made here share ThisContact.
                For Each itm In fLDInfoList
                    itm.Dispose()
                Next
                fLDInfoList.Clear()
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
End Class
#End Region
