Partial Public Class WPFActivityList
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector

    Friend WithEvents imgSearchBack As System.Windows.Controls.Image

    Friend WithEvents txtSearch As System.Windows.Controls.TextBox

    Friend WithEvents imgSearchClear As System.Windows.Controls.Image

    Friend WithEvents btnPrint As System.Windows.Controls.Image

    Friend WithEvents btnRefresh As System.Windows.Controls.Image

    Friend WithEvents btnUndo As System.Windows.Controls.Image

    Friend WithEvents btnMissedCalls As System.Windows.Controls.Image

    Friend WithEvents imgView As System.Windows.Controls.Image

    Friend WithEvents mnuView As System.Windows.Controls.ContextMenu

    Friend WithEvents itmDueDate As System.Windows.Controls.MenuItem

    Friend WithEvents itmAssignedDate As System.Windows.Controls.MenuItem

    Friend WithEvents itmProjDueDate As System.Windows.Controls.MenuItem

    Friend WithEvents itmReceivedDate As System.Windows.Controls.MenuItem

    Friend WithEvents itmDeliveryDate As System.Windows.Controls.MenuItem

    Friend WithEvents imgSort As System.Windows.Controls.Image

    Friend WithEvents mnuSort As System.Windows.Controls.ContextMenu

    Friend WithEvents itmDateSort As System.Windows.Controls.MenuItem

    Friend WithEvents itmTaskSort As System.Windows.Controls.MenuItem

    Friend WithEvents itmDescSort As System.Windows.Controls.MenuItem

    Friend WithEvents itmContactSort As System.Windows.Controls.MenuItem

    Friend WithEvents itmPrioritySort As System.Windows.Controls.MenuItem

    Friend WithEvents itmStaffSort As System.Windows.Controls.MenuItem

    Friend WithEvents imgPrev As System.Windows.Controls.Image

    Friend WithEvents tbNext As System.Windows.Controls.TextBlock

    Friend WithEvents imgNext As System.Windows.Controls.Image

    Friend WithEvents imgUnDock As System.Windows.Controls.Image

    Friend WithEvents FilterPanel As System.Windows.Controls.Grid

    Friend WithEvents ScrollViewer2 As System.Windows.Controls.ScrollViewer

    Friend WithEvents tcActivityList As System.Windows.Controls.TabControl

    Friend WithEvents tabActivityList As System.Windows.Controls.TabItem

    Friend WithEvents tabDashboard As System.Windows.Controls.TabItem

    Friend WithEvents FilterStack As System.Windows.Controls.StackPanel

    Friend WithEvents TaskContext As System.Windows.Controls.ContextMenu

    Friend WithEvents itmCheckAll As System.Windows.Controls.MenuItem

    Friend WithEvents itmUncheckAll As System.Windows.Controls.MenuItem

    Friend WithEvents DashboardStack As System.Windows.Controls.StackPanel

    Friend WithEvents tbTypeDashboardFilter As System.Windows.Controls.TextBlock

    Friend WithEvents typeStackDashboard As System.Windows.Controls.StackPanel

    Friend WithEvents rbStaffDashboard As System.Windows.Controls.RadioButton

    Friend WithEvents rbFirmDashboard As System.Windows.Controls.RadioButton

    Friend WithEvents tbEmployeeFilter As System.Windows.Controls.TextBlock

    Friend WithEvents EmployeeStack As System.Windows.Controls.StackPanel

    Friend WithEvents cboEmployee As System.Windows.Controls.ComboBox

    Friend WithEvents cmdAllStaff As System.Windows.Controls.Button

    Friend WithEvents tbStaffItems As System.Windows.Controls.TextBlock

    Friend WithEvents tbFocusFilter As System.Windows.Controls.TextBlock

    Friend WithEvents cboFocus As System.Windows.Controls.ComboBox

    Friend WithEvents cboitmAllTasks As System.Windows.Controls.ComboBoxItem

    Friend WithEvents cboitmInbox As System.Windows.Controls.ComboBoxItem

    Friend WithEvents cboitmInProgress As System.Windows.Controls.ComboBoxItem

    Friend WithEvents cboitmDueToday As System.Windows.Controls.ComboBoxItem

    Friend WithEvents cboitmDueTomorrow As System.Windows.Controls.ComboBoxItem

    Friend WithEvents cboitmDueThisWeek As System.Windows.Controls.ComboBoxItem

    Friend WithEvents cboitmOverdue As System.Windows.Controls.ComboBoxItem

    Friend WithEvents cboitmDateRange As System.Windows.Controls.ComboBoxItem

End Class
