Partial Public Class valTblTimeCardExpenseCode

End Class
