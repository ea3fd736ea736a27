' Builds and persists an in-memory list of time card expense line items on top of a LINQ data
' context that the list creates and owns. Each constructor runs one query against
' tblTimeCardExpenses, for an invoice, a time card or a time card and expense code, and wraps each
' row in an ExpenseLineItem. Save and ForceSave queue inserts for new items, submit through the
' shared context, then set the expense flag on the item's time card. Delete removes the row and
' clears that flag once the card has no expenses left. Dispose releases the items first and then
' the context.
Imports System.Web
Imports Newtonsoft.Json

Public Class ExpenseLineItemManager
          Inherits List(Of ExpenseLineItem)
    Implements IDisposable, _
                IManagerObject(Of ExpenseLineItem)

#Region " Properties "

    ''' <summary>
    ''' Chooses which invoice expenses the invoice constructor loads: ordinary expenses or the sales
    ''' tax expense rows.
    ''' </summary>
    Enum ItemType
        Expenses
        SalesTax
    End Enum

    ''' <summary>
    ''' Every query, insert and delete in this list goes through this one context, so it must stay
    ''' alive until Dispose.
    ''' </summary>
    Private db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))

#End Region

#Region " IDisposible Support "

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' Items are disposed and the list cleared even when disposing is False; only the context is
    ''' left alone in that case.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            For Each itm As ExpenseLineItem In Me
                itm.Dispose()
            Next

            Me.Clear()

            If disposing AndAlso db IsNot Nothing Then
                db.Dispose()
            End If
        End If
        ' Set outside the check, so a second call does nothing.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#End Region

#Region " Methods & Subs "

    Public Sub New()

        MyBase.New()
    End Sub

    Public Sub New(inv As Invoice, IType as ItemType)
        MyBase.New()

        ' A nonzero InvoiceID is treated as True, so an unsaved invoice with ID 0 gives an empty
        ' list.
        If inv.InvoiceID Then
            ' The sales tax code comes from the company of the invoice contact; a missing value
            ' becomes 0, meaning there is no tax code.
            Dim TaxCodeID As Integer = Utility.nz(Utility.DLookup("fldSalesTaxExpenseCode", "tblMyCompanyInfo", "fldCompanyID = " & Utility.GetContactCompanyID(inv.ContactID)), 0)
            ' With TaxCodeID = 5, Expenses loads every expense on the invoice's time cards except
            ' code 5; with TaxCodeID = 0 it loads them all.
            If IType = ItemType.Expenses Then
                Dim tlist = From x In db.tblTimeCardExpenses
                            Join y As tblTimeCard In db.tblTimeCards On x.fldTCExpenseTimeCardID Equals y.fldTimeCardID
                            Where y.fldTimeCardInvoiceID = inv.InvoiceID AndAlso (x.fldTCExpenseCodeID <> TaxCodeID OrElse (TaxCodeID = 0))
                            Select x
                For Each itm In tlist
                    Add(New ExpenseLineItem(itm))
                Next
            ElseIf TaxCodeID Then
                Dim tlist = From x In db.tblTimeCardExpenses
                            Join y As tblTimeCard In db.tblTimeCards On x.fldTCExpenseTimeCardID Equals y.fldTimeCardID
                            Where y.fldTimeCardInvoiceID = inv.InvoiceID _
                            AndAlso x.fldTCExpenseCodeID = TaxCodeID _
                            AndAlso x.fldTCExpenseBillable
                            Select x
                For Each itm In tlist
                    Add(New ExpenseLineItem(itm))
                Next
            End If
        End If

    End Sub

    Public Sub New(TimeCardID As Integer, ExpenseCodeID As Integer)
        MyBase.New()

        ' Loads every row for the time card and code, with no billable filter.
        Dim tlist = From x In db.tblTimeCardExpenses
                    Where x.fldTCExpenseTimeCardID = TimeCardID _
                    AndAlso x.fldTCExpenseCodeID = ExpenseCodeID
                    Select x
        For Each itm In tlist
            Me.Add(New ExpenseLineItem(itm))
        Next
    End Sub

    Public Sub New(tc As TimeCard)
        MyBase.New()

        ' As in the invoice constructor, the time card's sales tax rows are left out unless the
        ' company has no tax code (0).
        Dim TaxCodeID As Integer = Utility.nz(Utility.DLookup("fldSalesTaxExpenseCode", "tblMyCompanyInfo", "fldCompanyID = " & Utility.GetContactCompanyID(tc.ContactID)), 0)

        Dim tlist = From x In db.tblTimeCardExpenses
                    Where x.fldTCExpenseTimeCardID = tc.TimeCardID _
                    AndAlso (x.fldTCExpenseCodeID <> TaxCodeID _
                    OrElse (TaxCodeID = 0))
        For Each itm In tlist
            Me.Add(New ExpenseLineItem(itm))
        Next

    End Sub

    ''' <summary>
    ''' Retrieves all the expense items
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetAllExpenses()

        ' Adds to whatever is already in the list, so calling it twice loads each row twice.
        Dim tlist = From x In db.tblTimeCardExpenses _
                    Select x
        For Each itm In tlist
            Me.Add(New ExpenseLineItem(itm))
        Next

    End Sub

    Public Function AddExpense(TimeCard As TimeCard) As ExpenseLineItem
        ' Add a new item to the list
        Dim tItem As New ExpenseLineItem()
        tItem.TimeCardID = TimeCard.TimeCardID
        ' Marked changed so that Save inserts it even before any field is edited.
        tItem.HasChanged = True
        Me.Add(tItem)
        Return tItem

    End Function

    ''' <summary>
    ''' Unlike AddExpense, sets neither TimeCardID nor HasChanged.
    ''' </summary>
    Public Function AddNew() As ExpenseLineItem Implements IManagerObject(Of ExpenseLineItem).AddNew
        Dim itm As New ExpenseLineItem()
        Me.Add(itm)
        Return itm
    End Function

    Public Sub Save() Implements IManagerObject(Of ExpenseLineItem).Save
        For Each itm In Me
            Save(itm)
        Next
    End Sub

    ''' <summary>
    ''' Skips items with HasChanged False.
    ''' </summary>
    Public Sub Save(itm As ExpenseLineItem) Implements IManagerObject(Of ExpenseLineItem).Save
        If itm.HasChanged Then

            ' An ID of 0 means the row has never been stored, so it is queued for insert; existing
            ' rows are tracked by the context already.
            If itm.TCExpenseID = 0 Then
                ' This is a new item
                db.tblTimeCardExpenses.InsertOnSubmit(itm.TimeCardExpenseTable)
            End If

            ' SubmitChanges sends every pending change in the shared context, not only this
            ' item's.
            db.SubmitChanges()
            itm.HasChanged = False

            ' Flags the time card as having expenses after every save, even if the flag is already
            ' set.
            Utility.RunSQL("UPDATE tblTimeCard SET fldTimeCardExpense = 1 WHERE fldTimeCardID = " & itm.TimeCardID)

        End If
    End Sub

    ''' <summary>
    ''' Same steps as Save(itm), but ignores HasChanged and submits once per item.
    ''' </summary>
    Public Sub ForceSave()
        '' Force all items to be saved regardless of their status
        For Each itm In Me

            If itm.TCExpenseID = 0 Then
                ' This is a new item
                db.tblTimeCardExpenses.InsertOnSubmit(itm.TimeCardExpenseTable)
            End If

            db.SubmitChanges()
            itm.HasChanged = False

            Utility.RunSQL("UPDATE tblTimeCard SET fldTimeCardExpense = 1 WHERE fldTimeCardID = " & itm.TimeCardID)

        Next

    End Sub

    Public Sub Delete(itm As ExpenseLineItem) Implements IManagerObject(Of ExpenseLineItem).Delete
        ' Items never stored (ID 0) are only taken out of the list, with no database call.
        If itm.TCExpenseID Then
            ' Delete this item
            itm.HasChanged = True
            db.tblTimeCardExpenses.DeleteOnSubmit(itm.TimeCardExpenseTable)
            db.SubmitChanges()

            ' The count runs after the delete is submitted, so removing the last expense on a card
            ' clears its flag.
            If Utility.DCount("fldTCExpenseID", "tblTimeCardExpense", "fldTCExpenseTimeCardID = " & itm.TimeCardID) = 0 Then
                ' There are no more expenses on this time card, remove the flag off of the time card
                Utility.RunSQL("UPDATE tblTimeCard SET fldTimeCardExpense = 0 WHERE fldTimeCardID = " & itm.TimeCardID)
            End If
        End If
        ' Remove from list
        Me.Remove(itm)
    End Sub
#End Region

End Class
