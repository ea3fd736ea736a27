' Holds two helper types nested in the activity list control: a comparer that orders activity
' items by due date, and an argument object that carries an ActivityManager, an employee ID and a
' multi-staff flag along with a print request.
Imports Telerik.WinControls.UI.Localization
Imports System.Windows.Threading
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports Newtonsoft
Imports System.ServiceModel.Security
Imports DEControls

Partial Public Class WPFActivityList
    Inherits System.Windows.Controls.UserControl


#Region "Declarations"
    Public Class OrderByDueDate
        Implements IComparer(Of WPFActivityListItem)

        ''' <summary>
        ''' Orders items ascending by DueDate, with Nothing items placed before any real item and
        ''' two Nothing items treated as equal; for example, an item due earlier than the other
        ''' gives a negative result.
        ''' </summary>
        Public Function Compare(x As WPFActivityListItem, y As WPFActivityListItem) As Integer Implements IComparer(Of WPFActivityListItem).Compare
            If x Is Nothing And y Is Nothing Then
                Return 0
            ElseIf x Is Nothing Then
                Return -1
            ElseIf y Is Nothing Then
                Return 1
            Else
                Return x.DueDate.CompareTo(y.DueDate)
            End If
        End Function
    End Class

#End Region

    Public Class PrintRequestedEventArgs

#Region "Constructors"
        ''' <summary>
        ''' Sets only DataSet, so EmployeeID stays 0 and MultiStaff stays False until a caller
        ''' assigns them.
        ''' </summary>
        Public Sub New(ByVal am As ActivityManager)
            DataSet = am
        End Sub
#End Region


        Private _dataSet As ActivityManager
        Public Property DataSet() As ActivityManager
            Get
                Return Me._dataSet
            End Get
            Set(ByVal value As ActivityManager)
                Me._dataSet = value
            End Set
        End Property

        Private _employeeID As Integer
        Public Property EmployeeID() As Integer
            Get
                Return Me._employeeID
            End Get
            Set(ByVal value As Integer)
                Me._employeeID = value
            End Set
        End Property

        Private _multiStaff As Boolean
        Public Property MultiStaff() As Boolean
            Get
                Return Me._multiStaff
            End Get
            Set(ByVal value As Boolean)
                Me._multiStaff = value
            End Set
        End Property

    End Class


End Class
