''' <summary>
''' Keeps an in-memory list of invoice number ranges loaded from tblInvoiceNumberRanges and tries to
''' keep one of them selected. Each range's SelectedChanged and RequestValidation events are wired
''' to CheckSelected and ValidateEndRanges as it enters the list, so edits to one range reselect or
''' trim its neighbours' ending numbers. Save validates every range, drops those that other ranges
''' already cover, queues inserts for new ones, submits through the shared data context and re-sorts
''' by starting number. NextInvoiceNumber draws from the selected range; when that range is used up
''' it moves to a later range or creates one, and stores the choice in the company cache.
''' </summary>
Public Class InvoiceNumberRangeManager
    Inherits List(Of InvoiceNumberRange)
    ''' <summary>
    ''' All loads, deletes and saves go through this one context, so DeleteOnSubmit and
    ''' InsertOnSubmit calls stay queued until Save submits them.
    ''' </summary>
    Dim db As New PelriNorDataContext(GetSQLConnectionString(120))
    Public Event RequestResetBindings()
    Private _CompanyID As Integer
    Public Sub New(CompanyID As Integer)
        _CompanyID = CompanyID
        'Get all of the ranges available
        For Each R As tblInvoiceNumberRanges In (From x In db.tblInvoiceNumberRanges Order By x.BeginningNumber)
            Dim rng As New InvoiceNumberRange(R)
            AddHandler rng.SelectedChanged, AddressOf CheckSelected
            AddHandler rng.RequestValidation, AddressOf ValidateEndRanges
            Add(rng)
        Next
        ' When the table is empty, an open-ended range is seeded at the lowest numbered invoice,
        ' or at 600000 when the lookup returns nothing. Save inserts it at once.
        If (From x In db.tblInvoiceNumberRanges).Count = 0 Then
            Dim rng As New InvoiceNumberRange
            rng.BeginningNumber = nz(DLookup("fldInvoiceNumber", "tblInvoice", "fldInvoiceNumber is not null order by fldInvoiceNumber"), 600000)
            AddHandler rng.SelectedChanged, AddressOf CheckSelected
            AddHandler rng.RequestValidation, AddressOf ValidateEndRanges
            Add(rng)
            Save()
        End If
        ' The range whose ID matches the stored selection is selected; if none matches, the
        ' lowest-starting range is selected instead.
        If Where(Function(x) x.RangeID = MyCompany.Cache(_CompanyID).MyCompany2.SelectedInvoiceNumberRangeID).Count > 0 Then
            Where(Function(x) x.RangeID = MyCompany.Cache(_CompanyID).MyCompany2.SelectedInvoiceNumberRangeID).FirstOrDefault.SelectedRange = True
        Else
            FirstOrDefault.SelectedRange = True
        End If
    End Sub

    ''' <summary>
    ''' The new range is only appended here. It reaches the database when Save finds its RangeID is
    ''' 0.
    ''' </summary>
    Public Function AddNew() As InvoiceNumberRange
        Dim rng As New InvoiceNumberRange
        AddHandler rng.SelectedChanged, AddressOf CheckSelected
        AddHandler rng.RequestValidation, AddressOf ValidateEndRanges
        Add(rng)
        Return rng
    End Function

    Public Sub Delete(itm As InvoiceNumberRange)
        ' Deletion needs no invoices inside the range, or another range that already covers it. A
        ' range with RangeID 0 was never stored, so it is only removed from the list. If it was
        ' selected, the first remaining range takes over.
        If CanDelete(itm) OrElse ItmUnneeded(itm) Then
            'then it can be deleted
            If itm.RangeID <> 0 Then db.tblInvoiceNumberRanges.DeleteOnSubmit(itm.RangeTable)
            Remove(itm)
            RemoveHandler itm.SelectedChanged, AddressOf CheckSelected
            RemoveHandler itm.RequestValidation, AddressOf ValidateEndRanges
            If itm.SelectedRange AndAlso Count > 0 Then Me(0).SelectedRange = True
        Else
            If DisableUI = False Then
                MsgBox("This item cannot be deleted because it contains invoices.", MsgBoxStyle.OkOnly, "Warning")
            End If
        End If
    End Sub

    Public Function CanDelete(itm As InvoiceNumberRange) As Boolean
        ' Counts invoices numbered from BeginningNumber up to EndingNumber; an open-ended range
        ' counts every number at or above its start. For example, range 600000–600999 is blocked
        ' when invoice 600500 exists.
        If DCount("fldInvoiceID", "tblInvoice", String.Format("fldInvoiceNumber >= " & itm.BeginningNumber & If(itm.EndingNumber IsNot Nothing, " and fldInvoiceNumber <= " & itm.EndingNumber.Value, ""))) > 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' For an open-ended item the count includes the item itself, so it is unneeded only when a
    ''' second open range starts at or below it. With open ranges at 500 and 700, the one at 700 is
    ''' unneeded. A closed item is unneeded when another range contains it (100–199 inside 50–300),
    ''' when an open range starts at or before it, or when another range has the same bounds.
    ''' </summary>
    Public Function ItmUnneeded(itm As InvoiceNumberRange)
        If itm.EndingNumber Is Nothing Then
            Return Where(Function(compareTo) itm.BeginningNumber >= compareTo.BeginningNumber AndAlso
                             compareTo.EndingNumber Is Nothing).Count > 1
        Else
            Return Where(Function(compareTo) (Not itm Is compareTo AndAlso
                             itm.BeginningNumber >= compareTo.BeginningNumber AndAlso
                             itm.BeginningNumber <= compareTo.EndingNumber AndAlso
                             itm.EndingNumber <= compareTo.EndingNumber AndAlso
                             itm.EndingNumber >= compareTo.BeginningNumber) OrElse
                         (Not itm Is compareTo AndAlso
                             itm.BeginningNumber >= compareTo.BeginningNumber AndAlso
                             compareTo.EndingNumber Is Nothing) OrElse
                         (Not itm Is compareTo AndAlso
                             itm.BeginningNumber = compareTo.BeginningNumber AndAlso
                             itm.EndingNumber = compareTo.EndingNumber)).Count > 0
        End If
    End Function

    Public Sub Save()
        ' Loops over a copy because items may be removed inside the loop. Each item is validated
        ' first, so its ending number is trimmed before the redundancy check.
        For Each itm As InvoiceNumberRange In ToList()
            ValidateEndRanges(itm)
            If ItmUnneeded(itm) Then
                'then it is not needed
                If itm.RangeID <> 0 Then
                    db.tblInvoiceNumberRanges.DeleteOnSubmit(itm.RangeTable)
                    Remove(itm)
                    If itm.SelectedRange AndAlso Count > 0 Then Me(0).SelectedRange = True
                End If
            Else
                If itm.RangeID = 0 Then db.tblInvoiceNumberRanges.InsertOnSubmit(itm.RangeTable)
            End If
        Next
        ' Sends the queued deletes, inserts and ending-number edits in one submit.
        SubmitChanges(db)
        ' Re-sorting keeps index 0 as the lowest range after AddNew has appended at the end.
        Dim sorted As List(Of InvoiceNumberRange) = OrderBy(Function(x) x.BeginningNumber).ToList()
        Clear()
        AddRange(sorted)
    End Sub

    Public Sub ValidateEndRanges(itm As InvoiceNumberRange)
        'item needs an ending number when other ranges don't start before this one
        If Where(Function(x) x.BeginningNumber > itm.BeginningNumber).Count > 0 Then
            If itm.EndingNumber Is Nothing Then
                itm.EndingNumber = (From x In Where(Function(x) x.BeginningNumber > itm.BeginningNumber) Order By x.BeginningNumber).First.BeginningNumber - 1
            End If
        End If

        ' A closed item's end is cut below any later start, so 1000–6000 beside a range starting
        ' at 5000 becomes 1000–4999.
        If Not itm.EndingNumber Is Nothing Then
            For Each _range As InvoiceNumberRange In (From x In Me Order By x.BeginningNumber)
                If Not itm Is _range AndAlso
                    itm.BeginningNumber < _range.BeginningNumber Then
                    'if item's endingNumber is greater than or equal to any other beginning number,
                    'then we truncate item's ending number to one before that beginning number
                    If itm.EndingNumber >= _range.BeginningNumber Then
                        itm.RangeTable.EndingNumber = _range.BeginningNumber - 1
                    End If
                End If
            Next
        Else
            ' The item stays open-ended. Every other range is closed one below its next start and
            ' then cut back if it reaches the item's start: with the item open at 8000, a range
            ' 7000–9000 becomes 7000–7999.
            For Each _range As InvoiceNumberRange In (From x In Me Order By x.BeginningNumber)
                'if item's endingnumber is null (has no end),
                'then end the other items that reach item's BeginningNumber at item's BeginningNumber -1
                If Not itm Is _range Then
                    If Where(Function(x) x.BeginningNumber > _range.BeginningNumber).Count > 0 Then
                        'if there is already another item that starts after this one
                        'this item should END one number before that one begins -- always
                        If _range.EndingNumber Is Nothing Then
                            _range.RangeTable.EndingNumber = (From x In Where(Function(x) x.BeginningNumber > _range.BeginningNumber) Order By x.BeginningNumber).First.BeginningNumber - 1
                        End If
                    End If
                    If _range.EndingNumber >= itm.BeginningNumber Then
                        _range.RangeTable.EndingNumber = itm.BeginningNumber - 1
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Similar to CanDelete, but an open range only counts invoices below its next available
    ''' number.
    ''' </summary>
    Public Function InvoiceRangeHasInvoices(itm As InvoiceNumberRange) As Boolean
        Dim whereClause = "fldInvoiceNumber >= " & itm.BeginningNumber
        If itm.EndingNumber IsNot Nothing Then
            whereClause &= " and fldInvoiceNumber <= " & itm.EndingNumber.Value
        Else
            whereClause &= " and fldInvoiceNumber < " & itm.NextNumberAvailableInRange
        End If
        If DCount("fldInvoiceID", "tblInvoice", whereClause) > 0 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Handlers are detached around each change so that setting SelectedRange on other ranges does
    ''' not re-enter this method. A newly selected range clears all others. A deselection scans for
    ''' any selected range and, finding none, selects index 0. Bindings are then asked to refresh.
    ''' </summary>
    Private Sub CheckSelected(sender As Object, e As EventArgs)
        If sender.GetType Is GetType(InvoiceNumberRange) Then
            Dim itm As InvoiceNumberRange = sender
            If itm.SelectedRange Then
                'then make sure all others are deselected
                For Each itmN As InvoiceNumberRange In Me
                    RemoveHandler itmN.SelectedChanged, AddressOf CheckSelected
                    If Not itmN Is itm Then itmN.SelectedRange = False
                    AddHandler itmN.SelectedChanged, AddressOf CheckSelected
                Next
            Else
                'make sure at least one is always selected
                Dim selectedFound As Boolean = False
                For Each itmN As InvoiceNumberRange In Me
                    RemoveHandler itmN.SelectedChanged, AddressOf CheckSelected
                    If itmN.SelectedRange = True Then selectedFound = True
                    AddHandler itmN.SelectedChanged, AddressOf CheckSelected
                    If selectedFound = True Then Exit For
                Next
                If selectedFound = False Then
                    RemoveHandler Me(0).SelectedChanged, AddressOf CheckSelected
                    Me(0).SelectedRange = True
                    AddHandler Me(0).SelectedChanged, AddressOf CheckSelected
                End If
            End If
            RaiseEvent RequestResetBindings()
        End If
    End Sub

    ''' <summary>
    ''' When the selected range has no numbers left, the next usable range is selected. Its ID is
    ''' saved in the company cache so the constructor reselects it on the next load.
    ''' </summary>
    Public Function NextInvoiceNumber() As Integer
        'Step 1:  Get current number range
        Dim currentRange As InvoiceNumberRange = Where(Function(x) x.SelectedRange).FirstOrDefault
        'step 2:  find next number, determine which range and what number should be used
        If currentRange.HasAvailableNumbers = True Then
            Return currentRange.NextNumberAvailableInRange
        Else
            'current range is not useable
            'find range that is useable
            currentRange = GetNextRange(currentRange)
            currentRange.SelectedRange = True
            MyCompany.Cache(_CompanyID).MyCompany2.SelectedInvoiceNumberRangeID = currentRange.RangeID
            MyCompany.Cache(_CompanyID).Save()
            Return currentRange.NextNumberAvailableInRange
        End If
    End Function

    Public Function GetNextRange(current As InvoiceNumberRange) As InvoiceNumberRange
        ' Only ranges starting above the current one are tried, in list order, and the first with
        ' numbers left wins.
        Dim gnr As IEnumerable(Of InvoiceNumberRange) = Where(Function(x) x.BeginningNumber > current.BeginningNumber)
        If gnr.Count > 0 Then
            For Each g In gnr
                If g.HasAvailableNumbers Then Return g
            Next
        End If
        Dim newRng As InvoiceNumberRange = AddNew()
        ' Ascending order puts Nothing endings first, so the last item has the highest end. With
        ' ends 4999 and 9999, the new range starts at 10000. Save then inserts it and trims its
        ' neighbours.
        newRng.BeginningNumber = OrderBy(Function(x) x.EndingNumber).LastOrDefault.EndingNumber + 1
        Save()
        Return newRng
    End Function
End Class
