' Contract for a bindable, change-notifying list of T that tracks edited fields and new status and
' persists items.
Imports System.ComponentModel

Public Interface IBoundDataItem(Of T As Class)
    Inherits INotifyPropertyChanged, IBindingList
    Sub Save()
    Sub Save(itm As T)
    Sub Delete(itm As T)
    Property ChangedFields As Dictionary(Of String, String)
    Property IsNew As Boolean
    Function GetSqlString() As String
End Interface
