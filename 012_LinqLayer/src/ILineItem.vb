''' <summary>
''' Line item contracts for invoice-style rows. Expense and basic items expose Total as read-only,
''' so a total change goes through UpdateTotal, and rate and quantity overrides go through their own
''' Update methods. Expense items also link to a time card expense row and an expense code.
''' </summary>
Public Interface IExpenseLineItem
    Property ExpenseTable As tblTimeCardExpense
    Property Group As String
    Property Quantity As Double
    Property Rate As Double
    ReadOnly Property Total As Double
    Property Description As String
    Property ExpenseCodeID As Integer

    Sub UpdateRate(Override As Double)
    Sub UpdateQuantity(Override As Double)
    Sub UpdateTotal(Override As Double)
    Sub UpdateExpenseCode(ExpCodeID As Integer)
End Interface

Public Interface IBasicLineItem
    Property Group As String
    Property Quantity As Double
    Property Rate As Double
    ReadOnly Property Total As Double
    Property Description As String

    Sub UpdateRate(Override As Double)
    Sub UpdateQuantity(Override As Double)
    Sub UpdateTotal(Override As Double)
End Interface

''' <summary>
''' Finance or discount rows carry only a description and a total, and the total is settable
''' directly or through UpdateTotal.
''' </summary>
Public Interface IFinanceOrDiscountLineItem
    Property Total As Double
    Property Description As String

    Sub UpdateTotal(Override As Double)
End Interface

''' <summary>
''' Time card based line with staff, date, hours and rate, plus an override beside the original
''' amount.
''' </summary>
Public Interface IFullLineItem
    Event OverrideChanged(Item As IFullLineItem)
    Property TimeCardID As Integer
    Property Staff As String
    Property Description As String
    Property OriginalAmount As Double
    Property [Override] As Double
    Property TimeCardDate As Date
    Property Hours As Double
    Property Rate As Double
End Interface
