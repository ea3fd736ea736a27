' Nested helper classes that load lists of Invoice objects from the manager's LINQ to SQL context,
' each filtering tblInvoices differently: by invoice ids for one contact (included or excluded),
' by progress billing id, by one invoice number for a contact, by several numbers for a contact,
' or by several numbers across all contacts. Callers set the public fields, including Manager,
' before calling a load method. Every load method first checks Manager.InitialLoad: if it is not
' set, it calls RefreshDataContext and then FixNullDiscounts. It then clears the flag, so only the
' first load after the flag is set skips that step. Each row is wrapped as New Invoice(x,
' Manager).
Imports System.Data.Linq.SqlClient
Imports System.Windows.Forms
Imports OTAudit

Partial Public Class InvoiceManager
    Inherits IRefreshableList(Of Invoice)
    Implements IDisposable

    Friend NotInheritable Partial Class InvoiceIdFilter

#Region " Public Members "

        ''' <summary>
        ''' Must not be Nothing; each id is copied into the id set before the query is built.
        ''' </summary>
        Public InvoiceIds As List(Of Integer)
        ''' <summary>
        ''' False keeps only the listed ids; True keeps every invoice of the contact except the
        ''' listed ones.
        ''' </summary>
        Public Exclude As Boolean
        Public ContactId As Integer
        Public Manager As InvoiceManager

#End Region

        Friend Function LoadInvoicesByIds() As List(Of Invoice)
            Dim idSet As InvoiceIdSet = Nothing
            ' The constructor gets Nothing, so it copies nothing, and Ids stays unset until the
            ' new list is assigned below.
            idSet = New InvoiceIdSet(idSet)
            idSet.Parent = Me
            ' The refresh and discount fix run only when this is not the first load after
            ' InitialLoad was set.
            If Not Manager.InitialLoad Then
                Manager.RefreshDataContext()
                Manager.FixNullDiscounts()
            End If
            ' Clearing the flag makes every later load refresh first.
            Manager.InitialLoad = False
            idSet.Ids = New List(Of Integer)
            Dim query As IQueryable(Of Invoice)
            For Each id As Integer In InvoiceIds
                idSet.Ids.Add(id)
            Next
            ' Contains on a local list becomes an SQL IN test. For example, with ids {5, 7} and
            ' ContactId 3, this branch returns contact 3's invoices 5 and 7, and the Exclude
            ' branch returns all of contact 3's other invoices. An empty list gives nothing here,
            ' but every invoice of the contact in the Exclude branch.
            If Not Exclude Then
                query = From x In Manager.db.tblInvoices
                        Where x.fldInvoiceContactID = ContactId And idSet.Ids.Contains(x.fldInvoiceID)
                        Order By x.fldInvoiceDate
                        Select New Invoice(x, Manager)
            Else
                query = From x In Manager.db.tblInvoices
                        Where x.fldInvoiceContactID = ContactId And Not idSet.Ids.Contains(x.fldInvoiceID)
                        Order By x.fldInvoiceDate
                        Select New Invoice(x, Manager)
            End If
            ' ToList runs the query against the database here; until then it is only an
            ' expression.
            Return query.ToList()
        End Function

    End Class
    Friend NotInheritable Class InvoiceIdSet

#Region " Public Members "

        Public Ids As List(Of Integer)
        Public Parent As InvoiceManager.InvoiceIdFilter

#End Region

        ''' <summary>
        ''' Copies the list reference, so both sets share one list.
        ''' </summary>
        Public Sub New(other As InvoiceManager.InvoiceIdSet)
            If other IsNot Nothing Then
                Ids = other.Ids
            End If
        End Sub

    End Class
    Friend NotInheritable Class ProgressBillFilter

#Region " Public Members "

        Public BillingId As Integer
        Public Manager As InvoiceManager

#End Region

        Friend Function LoadProgressBillInvoices() As List(Of Invoice)
            If Not Manager.InitialLoad Then
                Manager.RefreshDataContext()
                Manager.FixNullDiscounts()
            End If
            Manager.InitialLoad = False
            ' There is no Order By, so rows come back in database order. An invoice linked to the
            ' billing more than once appears once per link.
            Return (From y In Manager.db.ProgressBillingInvoices
                    Join x In Manager.db.tblInvoices On y.InvoiceID Equals x.fldInvoiceID
                    Where y.ProgressBillID = BillingId
                    Select New Invoice(x, Manager)).ToList()
        End Function

    End Class
    Friend NotInheritable Class InvoiceNumberFilter

#Region " Public Members "

        Public InvoiceNumber As String
        Public ContactId As Integer
        Public Manager As InvoiceManager

#End Region

        Friend Function LoadInvoicesByNumber() As List(Of Invoice)
            If Not Manager.InitialLoad Then
                Manager.RefreshDataContext()
                Manager.FixNullDiscounts()
            End If
            Manager.InitialLoad = False
            ' The text is converted to an integer to match fldInvoiceNumber, so "0042" matches
            ' invoice number 42.
            Dim query = From x In Manager.db.tblInvoices
                        Where x.fldInvoiceNumber = Convert.ToInt32(InvoiceNumber) And x.fldInvoiceContactID = ContactId
                        Order By x.fldInvoiceDate
            Return (From x In query
                    Select New Invoice(x, Manager)).ToList()
        End Function

    End Class
    Friend NotInheritable Class ContactInvoiceNumbersFilter

#Region " Public Members "

        Public InvoiceNumbers As List(Of String)
        Public ContactId As Integer
        Public Manager As InvoiceManager

#End Region

        ''' <summary>
        ''' Copies the numbers reference and ContactId but not Manager, which must be set before
        ''' loading.
        ''' </summary>
        Public Sub New(other As InvoiceManager.ContactInvoiceNumbersFilter)
            If other IsNot Nothing Then
                InvoiceNumbers = other.InvoiceNumbers
                ContactId = other.ContactId
            End If
        End Sub

        Friend Function LoadInvoicesByNumbers() As List(Of Invoice)
            Dim numberSet As InvoiceNumberSet = Nothing
            numberSet = New InvoiceNumberSet(numberSet)
            numberSet.Parent = Me
            If Not Manager.InitialLoad Then
                Manager.RefreshDataContext()
                Manager.FixNullDiscounts()
            End If
            Manager.InitialLoad = False
            ' The list is typed Integer? so Contains can take fldInvoiceNumber directly.
            numberSet.Numbers = New List(Of Integer?)
            For Each number As String In InvoiceNumbers
                ' A string that CInt cannot convert throws before any query is built.
                numberSet.Numbers.Add(CInt(number))
            Next
            ' With numbers {"101", "102"} and ContactId 3, this returns contact 3's invoices
            ' numbered 101 or 102, oldest first.
            Dim query = From x In Manager.db.tblInvoices
                        Where x.fldInvoiceContactID = ContactId And numberSet.Numbers.Contains(x.fldInvoiceNumber)
                        Order By x.fldInvoiceDate
            Return (From x In query
                    Select New Invoice(x, Manager)).ToList()
        End Function

    End Class
    
    
    Friend NotInheritable Class InvoiceNumberSet

#Region " Public Members "

        Public Numbers As List(Of Integer?)
        Public Parent As InvoiceManager.ContactInvoiceNumbersFilter

#End Region

        Public Sub New(other As InvoiceManager.InvoiceNumberSet)
            If other IsNot Nothing Then
                Numbers = other.Numbers
            End If
        End Sub

    End Class
    Friend NotInheritable Class InvoiceNumbersFilter

#Region " Public Members "

        Public InvoiceNumbers As List(Of String)
        Public Manager As InvoiceManager

#End Region

        ''' <summary>
        ''' Copies only the number list reference; Manager must still be set before loading.
        ''' </summary>
        Public Sub New(other As InvoiceManager.InvoiceNumbersFilter)
            If other IsNot Nothing Then
                InvoiceNumbers = other.InvoiceNumbers
            End If
        End Sub

        Friend Function LoadInvoicesByNumbers() As List(Of Invoice)
            Dim numberList As InvoiceNumberList = Nothing
            numberList = New InvoiceNumberList(numberList)
            If Not Manager.InitialLoad Then
                Manager.RefreshDataContext()
                Manager.FixNullDiscounts()
            End If
            Manager.InitialLoad = False
            numberList.Numbers = New List(Of Integer?)
            For Each number As String In InvoiceNumbers
                numberList.Numbers.Add(CInt(number))
            Next
            ' There is no contact condition, so the same number under different contacts returns
            ' every match.
            Dim query = From x In Manager.db.tblInvoices
                        Where numberList.Numbers.Contains(x.fldInvoiceNumber)
                        Order By x.fldInvoiceDate
            Return (From x In query
                    Select New Invoice(x, Manager)).ToList()
        End Function

    End Class
    
    
    Friend NotInheritable Class InvoiceNumberList

#Region " Public Members "

        Public Numbers As List(Of Integer?)

#End Region

        ''' <summary>
        ''' Shares the other list's reference rather than copying its items.
        ''' </summary>
        Public Sub New(other As InvoiceManager.InvoiceNumberList)
            If other IsNot Nothing Then
                Numbers = other.Numbers
            End If
        End Sub

    End Class
    Friend NotInheritable Partial Class RefreshArguments

#Region " Public Members "

        Public Flag As Boolean
        Public ItemId As Integer
        Public Manager As InvoiceManager

#End Region


    End Class
    
End Class
