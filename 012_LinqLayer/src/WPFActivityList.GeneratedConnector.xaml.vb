' Declares the named WPF elements of the activity list user control and loads its XAML markup.
' InitializeComponent runs at most once per instance: it sets a guard flag, then passes a relative
' component URI to Application.LoadComponent, which builds the control's content from the compiled
' markup.
Imports DEControls.Controls
Imports DevExpress.Xpf.LayoutControl
Partial Public Class WPFActivityList
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector

    ''' <summary>
    ''' Because these are WithEvents fields, any Handles clauses on them bind to the events of
    ''' whatever element is assigned to the field.
    ''' </summary>
    Friend WithEvents chkToDos As System.Windows.Controls.CheckBox
    Friend WithEvents chkEmail As System.Windows.Controls.CheckBox
    Friend WithEvents chkAlerts As System.Windows.Controls.CheckBox
    Friend WithEvents spTaskShort As System.Windows.Controls.StackPanel
    Friend WithEvents chkAlerts2 As System.Windows.Controls.CheckBox
    Friend WithEvents chkProjects2 As System.Windows.Controls.CheckBox
    Friend WithEvents chkAssignments2 As System.Windows.Controls.CheckBox
    Friend WithEvents chkCalls2 As System.Windows.Controls.CheckBox
    Friend WithEvents chkDocuments2 As System.Windows.Controls.CheckBox
    Friend WithEvents chkToDos2 As System.Windows.Controls.CheckBox
    Friend WithEvents chkEmail2 As System.Windows.Controls.CheckBox
    Friend WithEvents chkSchedule2 As System.Windows.Controls.CheckBox
    Friend WithEvents ScrollViewer1 As System.Windows.Controls.ScrollViewer
    ''' <summary>
    ''' All seven of these fields share the ActivityDetailControl type, so each field is a separate
    ''' element of that type.
    ''' </summary>
    Friend WithEvents ActivitySummaryControl As ActivityDetailControl
    Friend WithEvents UncompleteActivitiesControl As ActivityDetailControl
    Friend WithEvents OverdueActivitiesControl As ActivityDetailControl
    Friend WithEvents TimeTrackingControl As ActivityDetailControl
    Friend WithEvents BillableTimeControl As ActivityDetailControl
    Friend WithEvents AssignmentsControl As ActivityDetailControl
    Friend WithEvents CompletedActivityControl As ActivityDetailControl
    Friend WithEvents AppointmentControl As DEControls.Controls.AppointmentControl
    Friend WithEvents NoteControl As DEControls.Controls.NoteControl
    ''' <summary>
    ''' Set before LoadComponent runs, so any later InitializeComponent call on the same instance
    ''' returns early instead of loading the markup again.
    ''' </summary>
    Private _contentLoaded As Boolean
    ''' InitializeComponent
    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")> _
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Dim resourceLocater As System.Uri = New System.Uri("/LinqLayer;component/wpfactivitylist.xaml", System.UriKind.Relative)
        System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub

End Class
