''' <summary>
''' Item that exposes a reference string, with ToString also declared as part of the contract.
''' </summary>
Public Interface IQbRefItem
    ReadOnly Property RefString As String
    Function ToString() As String
End Interface
