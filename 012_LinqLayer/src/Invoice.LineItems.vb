' Builds and keeps the line items of an invoice from its time cards, and also holds helpers for
' late-fee text, pay-now fields and error reporting. CreateLineItems picks a builder by invoice
' type and then runs a fixed pipeline: it clears the cached _LineItems, refreshes time cards,
' re-validates the summary amount, sales tax and amount, rewrites descriptions for work codes and
' time card notes, restores archived descriptions, saves, and raises RefreshRequired.
' UpdateOrAddLineItems and ReCreateLineItems pass in the stored type and detail level.
' ReCreateLineItems first wipes the existing rows with SQL. The line item entry points do nothing
' while InvoiceID is 0.
Imports System.ComponentModel
Imports OTSharedControlLibrary.DataControls.Database
Imports System.Web.UI.WebControls
Imports PortalService.ServiceModel.DTO
Imports System.Data.Linq.SqlClient
Imports PortalServiceModel

Partial Public Class Invoice
    Inherits ManagedDTO
    Implements IComparable(Of Invoice)
    Implements IQbRefItem

#Region "Properties"

    ''' <summary>
    ''' Returns one tab-indented block per late charge, then a footnote that quotes the grace period
    ''' of the first charge only. It returns an empty string when there are no charges, so First
    ''' below never runs on an empty collection.
    ''' </summary>
    Public ReadOnly Property LateFeeBreakDown As String
        Get
            If Me.LateCharges.Any() = True Then
                ' Aggregate starts from an empty string and appends each charge. Amounts use
                ' two-decimal currency format, each block ends with two line breaks, and one more
                ' break comes before the footnote.
                Dim msgInfo As String = LateCharges.Aggregate(String.Empty, Function(ret, charge)
                                                                                Return ret & String.Format("Invoice #: {0} ", charge.LateInvoiceNumber) & vbCrLf & vbTab &
                                                                                String.Format("Invoice Date: {0}", charge.LateInvoiceDate.ToShortDateString()) & vbCrLf & vbTab &
                                                                                String.Format("Late Date: {0}", charge.LateInvoiceLateDate.ToShortDateString()) & vbCrLf & vbTab &
                                                                                String.Format("Days Late: {0}", charge.DaysLate) & vbCrLf & vbTab &
                                                                                String.Format("Amount Due: {0}", charge.LateInvoiceChargeableAmount.ToString("C2")) & vbCrLf & vbTab &
                                                                                String.Format("Late Charge: {0}{1}", charge.LateFeeAmount.ToString("C2"), vbCrLf & vbCrLf)
                                                                            End Function) & vbCrLf &
                    String.Format("*Late Date is the Invoice Date + the {0} day grace period", Me.LateCharges.First.GracePeriodValue)

                Return msgInfo
            Else
                Return ""
            End If
        End Get
    End Property

#End Region

#Region "Private Utility Functions"
    Private Sub RefreshExpenseMileageItems()
        _expenseItems = Nothing
        _mileageItems = Nothing
    End Sub

    ''' <summary>
    ''' Joins the non-empty messages with single spaces, so a stack of "A", "" and "B" gives "A B".
    ''' The stack is cleared even when nothing is raised, and ErrorCorrected fires only when some
    ''' text remains.
    ''' </summary>
    Private Sub SendErrors()
        Dim buildString As String = ""
        For Each er In Me.errorStack
            If er <> "" Then
                If buildString <> "" Then buildString &= " "
                buildString &= er
            End If
        Next
        Me.errorStack.Clear()
        If buildString <> "" Then
            RaiseEvent ErrorCorrected(buildString)
        End If
    End Sub

    Public Overloads Sub Reload()
        ' Without a manager the call does nothing.
        If Me.manager IsNot Nothing Then
            Me.manager.Reload(Me)
        End If
    End Sub

    ''' <summary>
    ''' Clears only the token, link and profile and marks the invoice unpaid. The dates and the
    ''' canceled flag stay as they are; DeletePayNowInformation resets those.
    ''' </summary>
    Public Sub RemovePayNowInformation()
        Me.PayNowToken = Nothing
        Me.APXPayNowLink = Nothing
        Me.PayNowMerchantProfileID = Nothing
        Me.PayNowIsPaid = False
    End Sub
    Public Sub DeletePayNowInformation()
        Me.PayNowLastSent = Utility.NullDate
        Me.PayNowIssueDate = Utility.NullDate
        Me.PayNowExpiryDate = Utility.NullDate
        Me.PayNowIsCanceled = False
    End Sub

    ''' <summary>
    ''' Rebuilds without deleting the current rows, so the builders can reuse existing items. nz
    ''' falls back to Summary_Invoice and Summary_Detail when the stored values are unset.
    ''' </summary>
    Public Sub UpdateOrAddLineItems()
        If Me.InvoiceID = 0 Then
            Return
        End If

        CreateLineItems(nz(Me.InvoiceTypeNew, InvoiceManager.InvoiceType.Summary_Invoice), nz(Me.LevelOfDetail, InvoiceManager.InvoiceDetailLevel.Summary_Detail))
    End Sub

    Public Sub ReCreateLineItems()
        If Me.InvoiceID = 0 Then
            Return
        End If
        ' Detaches the time cards and deletes every line item row first, so the builder starts
        ' from an empty set.
        RemoveCurrentItemRelations()
        CreateLineItems(nz(Me.InvoiceTypeNew, InvoiceManager.InvoiceType.Summary_Invoice), nz(Me.LevelOfDetail, InvoiceManager.InvoiceDetailLevel.Summary_Detail))
    End Sub

    ''' <summary>
    ''' forceNew lists time card IDs whose lines keep their newly generated description instead of
    ''' the archived one restored near the end.
    ''' </summary>
    Public Sub CreateLineItems(invType As InvoiceManager.InvoiceType, detailLevel As InvoiceManager.InvoiceDetailLevel, Optional forceNew() As Integer = Nothing)
        If Me.InvoiceID = 0 Then
            Return
        End If

        ' The legal builder takes no detail level. Any type not listed here, Summary and Custom
        ' included, falls to the single summary line item.
        Select Case invType
            Case InvoiceManager.InvoiceType.Date_Invoice
                CreateDateLineItems(detailLevel)
            Case InvoiceManager.InvoiceType.Department_Invoice
                CreateDeptLineItems(detailLevel)
            Case InvoiceManager.InvoiceType.Group_Invoice
                CreateGroupLineItems(detailLevel)
            Case InvoiceManager.InvoiceType.Legal_Invoice
                CreateLegalLineItems()
            Case InvoiceManager.InvoiceType.Project_Invoice
                CreateProjectLineItems(detailLevel)
            Case InvoiceManager.InvoiceType.Staff_Invoice
                CreateStaffLineItems(detailLevel)
            Case InvoiceManager.InvoiceType.WorkCode_Invoice
                CreateWorkCodeLineItems(detailLevel)
            Case Else
                CreateSummaryLineItem()
        End Select

        ' Runs after the builder has saved, so the validations and description passes below go
        ' through InvoiceLineItems instead of the builder's cached list.
        Me.ResetLineItems()

        Me.RefreshTimeCards()

        Me.ValidateSummaryAmount()
        Me.ValidateSalesTax()
        Me.ValidateAmount()

        ' Strips any leading work code text, long form first and then short, and then any leading
        ' dash. It then prepends the chosen work code text again, so running the pass again does
        ' not stack prefixes.
        If Me.InvoiceTypeNew <> InvoiceManager.InvoiceType.WorkCode_Invoice AndAlso Me.LevelOfDetail = InvoiceManager.InvoiceDetailLevel.Full_Detail AndAlso Me.PrintWorkCodes Then
            Using rtb As New RichTextBox
                For Each lItem In Me.InvoiceLineItems
                    Dim wDesc As String = Utility.GetWorkCodeDescription(lItem.WorkCodeID)
                    Dim wdLong As String = Utility.GetWorkCodeLongDescription(lItem.WorkCodeID)
                    If wdLong = "" Then
                        wdLong = wDesc
                    End If
                    ' RichTextBox text uses bare LF line breaks, so the work code text is
                    ' normalized the same way before it is compared with rtb.Text.
                    Dim wdLongRepl As String = wdLong.Replace(vbCrLf, vbLf)
                    Dim wdRepl As String = wDesc.Replace(vbCrLf, vbLf)

                    If Utility.IsTextRTF(lItem.Description) Then
                        rtb.Rtf = lItem.Description

                        ' The length guard keeps Select inside the text before the prefix is
                        ' compared and cut.
                        If rtb.Text.Length >= wdLongRepl.Length Then
                            rtb.Select(0, wdLongRepl.Length)
                            If rtb.SelectedText = wdLongRepl Then
                                rtb.SelectedText = ""
                            End If
                        End If

                        If rtb.Text.Length >= wdRepl.Length Then
                            rtb.Select(0, wdRepl.Length)
                            If rtb.SelectedText = wdRepl Then
                                rtb.SelectedText = ""
                            End If
                        End If

                        ' Removes a dash left from an earlier " - " separator. For "- Met client"
                        ' the span "- M" becomes "M", giving "Met client".
                        If rtb.Text.Length >= 3 Then
                            'check to see if it already starts with "- ", remove if it does
                            rtb.Select(0, 3)
                            If rtb.SelectedText.Contains("-") Then
                                rtb.SelectedText = rtb.SelectedText.Replace("-", "").Trim
                            End If
                        End If

                        If Me.PrintWorkCodes Then
                            Dim txt As String = rtb.Text
                            ' DefaultLongWorkCodes chooses long or short text. " - " is added only
                            ' when text remains and does not already start with a dash, so short
                            ' code "CONS" and "Met client" give "CONS - Met client".
                            Dim str As String = If(Me.DefaultLongWorkCodes, wdLong, wDesc)

                            If txt <> "" AndAlso Not txt.StartsWith("-") Then
                                str &= " - "
                            End If

                            ' Putting an empty selection at position 0 makes the assignment insert
                            ' the prefix and keep the existing formatting of the body.
                            rtb.Select(0, 0)
                            rtb.SelectedText = str
                        End If

                        lItem.Description = rtb.Rtf
                    Else
                        'plain text
                        If lItem.Description.Length >= wdLong.Length AndAlso lItem.Description.Substring(0, wdLongRepl.Length) = wdLongRepl Then
                            lItem.Description = (lItem.Description & " ").Substring(wdLong.Length)
                        End If

                        If lItem.Description.Length >= wdRepl.Length AndAlso lItem.Description.Substring(0, wdRepl.Length) = wdRepl Then
                            ' For description "CONS" and short text "CONS", ("CONS ").Substring(4)
                            ' leaves " ". The trim below turns that into "", so no separator is
                            ' added.
                            lItem.Description = (lItem.Description & " ").Substring(wDesc.Length)
                        End If

                        If lItem.Description.Length >= 3 AndAlso lItem.Description.Substring(0, 3).Contains("-") Then
                            lItem.Description = lItem.Description.Substring(0, 3).Replace("-", "").Trim & lItem.Description.Substring(3)
                        End If

                        If Me.PrintWorkCodes Then
                            ' Trimming removes the padding space that the strip steps above can
                            ' leave behind.
                            Dim txt As String = lItem.Description.Trim
                            Dim str As String = If(Me.DefaultLongWorkCodes, wdLong, wDesc)

                            If txt <> "" AndAlso Not txt.StartsWith("-") Then
                                str &= " - "
                            End If

                            lItem.Description = str & txt
                        End If
                    End If
                Next
            End Using
        End If

        ' The invoice font is set before loading, so plain-text descriptions pick it up when they
        ' are turned into RTF at the end of the loop.
        If Me.LevelOfDetail = InvoiceManager.InvoiceDetailLevel.Full_Detail Then
            Using rtb As New RichTextBox
                rtb.Font = New Drawing.Font(Me.FontType, CSng(Me.FontSize))
                For Each lItem As InvLineItem In Me.InvoiceLineItems
                    If lItem.Description.IsRTF Then
                        rtb.Rtf = lItem.Description
                    Else
                        rtb.Text = lItem.Description
                    End If

                    Dim timeCardNotes As String = ""
                    Dim timeCardNotesWithoutDup As String = ""
                    ' Distinct, non-blank notes are collected. timeCardNotes gets,
                    ' comma-separated, only the notes the description lacks;
                    ' timeCardNotesWithoutDup concatenates them with no separator and is used to
                    ' strip notes when printing is off.
                    For Each itm As TimeCard In lItem.AssociatedTimeCards
                        If itm.Note.Trim <> String.Empty AndAlso Not timeCardNotes.Contains(itm.Note) Then
                            'check to see if the line item description contains the timecard note.  If it does, don't put it in since it's already there
                            If Not rtb.Text.Contains(itm.Note) Then
                                If timeCardNotes.Trim <> String.Empty Then timeCardNotes &= ", "
                                timeCardNotes &= itm.Note.Trim
                            End If

                            timeCardNotesWithoutDup &= itm.Note.Trim
                        End If
                    Next

                    ' With printing on, notes are appended after " - " unless the text already
                    ' ends with a dash. With printing off, earlier notes are removed: "Review -
                    ' Call" with the single note "Call" becomes "Review".
                    If Me.PrintTimeCardNotes Then
                        If timeCardNotes.Trim <> String.Empty Then
                            If rtb.Text.Trim <> "" Then
                                If Not rtb.Text.Trim.EndsWith("-") Then
                                    rtb.Text &= " - "
                                End If
                                rtb.Text &= timeCardNotes
                            Else
                                rtb.Text = timeCardNotes
                            End If
                        End If
                    Else
                        If rtb.Text = timeCardNotesWithoutDup Then
                            rtb.Text = ""
                        ElseIf timeCardNotesWithoutDup <> "" Then
                            rtb.Text = rtb.Text.Replace(" - " & timeCardNotesWithoutDup, "")
                        End If
                    End If
                    ' Each description is stored as RTF after this pass, even when it started as
                    ' plain text.
                    lItem.Description = rtb.Rtf
                Next
            End Using
        End If

        ' Descriptions from the archive replace the generated ones when the comma-separated time
        ' card ID strings match exactly. The same IDs in a different order do not match.
        If Me.InvoiceTypeNew <> InvoiceManager.InvoiceType.Summary_Invoice AndAlso Me.InvoiceTypeNew <> InvoiceManager.InvoiceType.Custom_Invoice Then
            If forceNew Is Nothing Then forceNew = {}

            Dim ta = (From line As InvLineItem In Me.InvoiceLineItems
                      Join arch As InvLineItemArchive In Me.InvoiceLineItemsArchive
                          On line.TimeCardIDs Equals arch.TimeCardIDs
                      Select line, arch)

            For Each itm In ta
                ' Lines that share any time card ID with forceNew keep their generated
                ' description.
                If forceNew.Length > 0 Then
                    Dim lineTcIDs = itm.line.TimeCardIDs.Split(","c)
                    Dim tcIDs = (From x In lineTcIDs Select Convert.ToInt32(x)).ToArray
                    If ContainsAny(tcIDs, forceNew) Then Continue For
                End If
                itm.line.Description = itm.arch.Description
            Next
        End If

        ' A single save persists every description change made above before listeners are told to
        ' refresh.
        Me.InvoiceLineItems.Save()

        RaiseEvent RefreshRequired()
    End Sub

    Public Sub ResetLineItems()
        ' An unsaved invoice keeps its cached list.
        If Me.InvoiceID <> 0 Then
            'reset and get the new line items
            _LineItems = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Per card, billable time times rate is rounded to two decimals away from zero. Markup dollars
    ''' and override dollars are then added unrounded, and nulls count as 0. For 2.5 h at 40.25,
    ''' 100.625 becomes 100.63. Quantity adds billable time and markup hours, and an empty list
    ''' leaves both at 0.
    ''' </summary>
    Private Sub GetQtyAndAmount(ByRef lItem As InvLineItem, ByRef tcList As IEnumerable(Of tblTimeCard))
        lItem.Quantity = 0.0
        lItem.Amount = 0.0
        For Each tCard In tcList
            lItem.Amount += Math.Round(nz(tCard.fldTimeCardBillableTime, 0) * nz(tCard.fldTimeCardBillableRate, 0), 2, MidpointRounding.AwayFromZero) + nz(tCard.fldTimeCardMarkUpDollars, 0) + nz(tCard.OverrideDollars, 0)
            lItem.Quantity += nz(tCard.fldTimeCardBillableTime, 0) + nz(tCard.fldTimeCardMarkUpHrs, 0)
        Next
    End Sub

    ''' <summary>
    ''' Uses the precomputed values of each card. Each card's amount is rounded before summing, so
    ''' the total can differ from rounding the sum.
    ''' </summary>
    Private Sub GetQtyAndAmount(ByRef lItem As InvLineItem, ByRef tcList As TimeCardManager)
        lItem.Quantity = 0.0
        lItem.Amount = 0.0
        For Each tCard In tcList
            lItem.Amount += Math.Round(tCard.BillableAmountPlusOverRide, 2, MidpointRounding.AwayFromZero)
            lItem.Quantity += tCard.BillableTimeWithMarkups
        Next
    End Sub

    ''' <summary>
    ''' Time cards are unlinked before the rows are deleted, so no card keeps a LineItemID pointing
    ''' to a deleted row.
    ''' </summary>
    Private Sub RemoveCurrentItemRelations()
        Utility.RunSQL("UPDATE tblTimeCard SET LineItemID = 0 WHERE fldTimeCardInvoiceID = " & Me.InvoiceID)
        Utility.RunSQL("DELETE FROM InvoiceLineItems WHERE InvoiceID = " & Me.InvoiceID)
        _LineItems = Nothing
    End Sub

    ''' <summary>
    ''' Keeps at most one existing line item. With more than one, all non-summary items are deleted
    ''' and any extras are then trimmed. A single remaining item of another type is kept and
    ''' retyped.
    ''' </summary>
    Private Sub CreateSummaryLineItem()
        _LineItems = New InvLineItemManager(Me.InvoiceID)
        If _LineItems.Count > 1 AndAlso _
           _LineItems.Where(Function(x As InvLineItem) x.LineItemTypeID <> InvoiceManager.InvoiceType.Summary_Invoice).Count > 0 Then
            Dim rList = _LineItems.Where(Function(x As InvLineItem) x.LineItemTypeID <> InvoiceManager.InvoiceType.Summary_Invoice).ToList
            _LineItems.Delete(rList)
        End If
        Do Until _LineItems.Count <= 1
            _LineItems.Delete(_LineItems(1))
        Loop

        Dim itm As InvLineItem
        If _LineItems.Count = 1 Then
            itm = _LineItems(0)
            itm.LineItemTypeID = Me.InvoiceTypeNew
            itm.InvoiceID = Me.InvoiceID
            itm.Quantity = 1.0
            itm.ServiceDate = Me.InvoiceDate
        Else
            ' Only a new item gets BillingDesc, so a reused item keeps its current description.
            itm = _LineItems.AddNew
            itm.LineItemTypeID = Me.InvoiceTypeNew
            itm.InvoiceID = Me.InvoiceID
            itm.Quantity = 1.0
            itm.ServiceDate = Me.InvoiceDate
            itm.Description = Me.BillingDesc
        End If

        'Associate all timecards to the LineItem
        If Me.InvoiceTimeCards.Count > 0 Then
            _LineItems.Save()
            'Associate must happen AFTER the save to avoid a null_key constraint in the database due to not having an ID
            itm.AssociateTimeCards(Me.InvoiceTimeCards)

            ' Sums BillableAmountPlusOverRide without per-card rounding and stores it on both the
            ' invoice and the item.
            Me.SummaryAmount = Me.InvoiceTimeCards.Sum(Function(x) x.BillableAmountPlusOverRide)
            itm.Amount = Me.SummaryAmount
        Else
            ' Without time cards, the line amount backs out expenses, mileage and both taxes. For
            ' Amount 500, expense and mileage 50, and taxes 30 and 0, the result is 420.
            itm.Amount = Me.Amount - Me.ExpenseMileageAmount - Me.PrimarySalesTaxAmount - Me.SecondarySalesTaxAmount
        End If
        _LineItems.Save()
    End Sub

    ''' <summary>
    ''' Runs only for saved Custom invoices with at least one item. An empty list leaves the
    ''' existing items untouched instead of clearing them.
    ''' </summary>
    Public Sub ReplaceCustomLineItems(items As List(Of InvLineItem))
        If Me.InvoiceID = 0 Then
            Return
        End If

        If items.Count = 0 Then
            Return
        End If

        If Me.InvoiceTypeNew <> InvoiceManager.InvoiceType.Custom_Invoice Then
            Return
        End If

        RemoveCurrentItemRelations()

        ' Amount, description and quantity are copied into new rows. The incoming items are not
        ' saved themselves.
        _LineItems = New InvLineItemManager(Me)

        For Each item In items
            Dim itm As InvLineItem = _LineItems.AddNew
            itm.InvoiceID = Me.InvoiceID
            itm.Amount = item.Amount
            itm.Description = item.Description
            itm.Quantity = item.Quantity
            itm.IsCustomLineItem = True
            itm.LineItemTypeID = InvoiceManager.InvoiceType.Custom_Invoice

            itm.ShowQuantity = Me.DefaultPrintHours

            ' Each item is saved before its time cards are linked, because the association needs
            ' the database ID.
            _LineItems.Save(itm)

            itm.AssociateTimeCards(item.AssociatedTimeCards)
        Next
        ' need to make sure that the summary amount is the same as the sum of the item amounts.
        ' this is to avoid rounding errors.
        Me.ValidateSummaryAmount()

        RaiseEvent RefreshRequired()
    End Sub
    'Remnant of earlier lineitem system, where single staff ordered time was in multiple lineitems and lineitem descriptions lacking for no timecards
    Private Sub RemoveFullDetailLineItemsWithNoTimeCards(ByRef itmManager As InvLineItemManager, ByVal q As IEnumerable(Of tblTimeCard))
        ' Gathers the line item IDs still referenced by the given time cards. Non-summary items
        ' outside that set lose their time card links, which are saved, and are then deleted.
        ' Summary items are always kept.
        Dim wExistingLineIDs = (From x In q
                                Where nz(x.LineItemID, 0) <> 0
                                Select x.LineItemID).Distinct.ToList
        Dim r = (From x As InvLineItem In itmManager
                 Where Not wExistingLineIDs.Contains(x.LineItemID) _
                    AndAlso x.LineItemTypeID <> InvoiceManager.InvoiceType.Summary_Invoice).ToList
        For Each lItem In r
            For Each tCard In lItem.AssociatedTimeCards
                tCard.LineItemID = 0
            Next
            lItem.AssociatedTimeCards.Save()
        Next
        If r.Count > 0 Then
            itmManager.Delete(r)
        End If
    End Sub
    ''Figure out here if we need  to create a new line item (timecard not associated already or no line item exists by this StaffID yet)
    ''otherwise we can just set the timecard.lineitemID and keep the parent query printing as normal
    Private Function LineItemExistsForGroup(ByVal itmManager As InvLineItemManager, ByVal tc As tblTimeCard) As InvLineItem
        ' Returns the item the card already points to if it is still in the manager; otherwise it
        ' returns Nothing.
        If nz(tc.LineItemID, 0) <> 0 AndAlso _
                                        itmManager.Where(Function(x As InvLineItem) _
                                                         x.LineItemID = tc.LineItemID).Count > 0 Then

            Return itmManager.Where(Function(x As InvLineItem) x.LineItemID = tc.LineItemID).First
        End If

        Return Nothing
    End Function
    Private Function LineItemExistsForGroup( _
        ByVal itmManager As InvLineItemManager, ByVal where As Func(Of InvLineItem, Boolean)) As InvLineItem

        ' Returns the first item that matches the predicate, or Nothing when none match.
        If itmManager.Where(where).Count > 0 Then

            Return itmManager.Where(where).First
        End If

        Return Nothing
    End Function

    Private Sub RefreshContactObjectIfNecessary(contactID As Integer)
        ' Clears the cached contact only when it is the contact with the given ID.
        If Not _contactObject Is Nothing AndAlso _contactObject.ContactID = contactID Then
            _contactObject = Nothing
        End If
    End Sub

    Private Sub CreateWorkCodeLineItems(detailLevel As InvoiceManager.InvoiceDetailLevel)
        ' Full detail uses the full builder, and every other detail level uses the summary
        ' builder.
        Select Case detailLevel
            Case InvoiceManager.InvoiceDetailLevel.Full_Detail
                CreateWorkCodeFullLineItems()
            Case Else
                CreateWorkCodeSummaryLineItems()
        End Select
    End Sub

#End Region

End Class
