' Declares the controls of the activity list's focus panel as fields of the user control, so that
' any part of this partial class can read them and handle their events. Each focus option is a
' group of four fields: a Border, a StackPanel, an Image and a TextBlock. After the options come a
' date range grid with two date pickers, a priority area, a task filter area and five task-type
' check boxes. Every field is Nothing until something assigns it.
Imports System.Data.Linq
Imports System.Data.SqlClient
Imports Microsoft.Windows.Controls
Imports OTFInancial.OTFunctions
Imports otFileSync
Imports otSharedControls
Imports otSharedControlsLib
Imports PortalService
Imports System.Web

Partial Public Class WPFActivityList
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' As a Friend WithEvents field, this item's events can be handled with Handles clauses
    ''' anywhere in the class. Assigning a new instance moves those handlers from the old object to
    ''' the new one.
    ''' </summary>
    Friend WithEvents cboitmAssignedBy As System.Windows.Controls.ComboBoxItem
    Friend WithEvents FocusTree As System.Windows.Controls.StackPanel
    ''' <summary>
    ''' Each focus option repeats the same four fields in the same order: a Border with a b prefix,
    ''' the StackPanel with the bare name, an Image with an img prefix, and a TextBlock with a tb
    ''' prefix. A new option should follow this pattern so that its names match the others.
    ''' </summary>
    Friend WithEvents bFocusAllTasks As System.Windows.Controls.Border
    Friend WithEvents FocusAllTasks As System.Windows.Controls.StackPanel
    Friend WithEvents imgFocusAllTasks As System.Windows.Controls.Image
    Friend WithEvents tbFocusAllTasks As System.Windows.Controls.TextBlock
    Friend WithEvents bFocusInbox As System.Windows.Controls.Border
    Friend WithEvents FocusInbox As System.Windows.Controls.StackPanel
    Friend WithEvents imgFocusInbox As System.Windows.Controls.Image
    Friend WithEvents tbFocusInbox As System.Windows.Controls.TextBlock
    Friend WithEvents bFocusInProgress As System.Windows.Controls.Border
    Friend WithEvents FocusInProgress As System.Windows.Controls.StackPanel
    Friend WithEvents imgFocusInProgress As System.Windows.Controls.Image
    Friend WithEvents tbFocusInProgress As System.Windows.Controls.TextBlock
    Friend WithEvents bFocusDueToday As System.Windows.Controls.Border
    Friend WithEvents FocusDueToday As System.Windows.Controls.StackPanel
    Friend WithEvents imgFocusDueToday As System.Windows.Controls.Image
    Friend WithEvents tbFocusDueToday As System.Windows.Controls.TextBlock
    Friend WithEvents bFocusDueTomorrow As System.Windows.Controls.Border
    Friend WithEvents FocusDueTomorrow As System.Windows.Controls.StackPanel
    Friend WithEvents imgFocusDueTomorrow As System.Windows.Controls.Image
    Friend WithEvents tbFocusDueTomorrow As System.Windows.Controls.TextBlock
    Friend WithEvents bFocusDueThisWeek As System.Windows.Controls.Border
    Friend WithEvents FocusDueThisWeek As System.Windows.Controls.StackPanel
    Friend WithEvents imgFocusDueThisWeek As System.Windows.Controls.Image
    Friend WithEvents tbFocusDueThisWeek As System.Windows.Controls.TextBlock
    Friend WithEvents bFocusOverdue As System.Windows.Controls.Border
    Friend WithEvents FocusOverdue As System.Windows.Controls.StackPanel
    Friend WithEvents imgFocusOverdue As System.Windows.Controls.Image
    Friend WithEvents tbFocusOverdue As System.Windows.Controls.TextBlock
    Friend WithEvents bFocusDateRange As System.Windows.Controls.Border
    Friend WithEvents FocusDateRange As System.Windows.Controls.StackPanel
    Friend WithEvents imgFocusDateRange As System.Windows.Controls.Image
    Friend WithEvents tbFocusDateRange As System.Windows.Controls.TextBlock
    Friend WithEvents bFocusAssignedBy As System.Windows.Controls.Border
    Friend WithEvents FocusAssignedBy As System.Windows.Controls.StackPanel
    Friend WithEvents imgFocusAssignedBy As System.Windows.Controls.Image
    Friend WithEvents tbFocusAssignedBy As System.Windows.Controls.TextBlock
    Friend WithEvents DateRangeGrid As System.Windows.Controls.Grid
    ''' <summary>
    ''' Both pickers use the DatePicker type from the Microsoft.Windows.Controls namespace, not from
    ''' System.Windows.Controls, so their members and events follow that library.
    ''' </summary>
    Friend WithEvents dpFrom As Microsoft.Windows.Controls.DatePicker
    Friend WithEvents dpTo As Microsoft.Windows.Controls.DatePicker
    Friend WithEvents tbPriorityFilter As System.Windows.Controls.TextBlock
    Friend WithEvents PriorityGrid As System.Windows.Controls.Grid
    Friend WithEvents tbTaskFilter As System.Windows.Controls.TextBlock
    Friend WithEvents spTaskLong As System.Windows.Controls.StackPanel
    ''' <summary>
    ''' Each check box is its own WithEvents field, so its Checked and Unchecked events can be
    ''' handled separately or joined in one Handles list.
    ''' </summary>
    Friend WithEvents chkSchedule As System.Windows.Controls.CheckBox
    Friend WithEvents chkProjects As System.Windows.Controls.CheckBox
    Friend WithEvents chkAssignments As System.Windows.Controls.CheckBox
    Friend WithEvents chkDocuments As System.Windows.Controls.CheckBox
    Friend WithEvents chkCalls As System.Windows.Controls.CheckBox
End Class
