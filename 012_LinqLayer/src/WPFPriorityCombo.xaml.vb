Imports System.Windows

Public Class WPFPriorityCombo

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        ' I guess this is a nice example of how to build a complex combo box
        Dim ResList As New List(Of PriorityItem) From {
            New PriorityItem() With {.ID = 1, .Description = "Urgent", .Image = "/OTP_lorsaRel;component/Resources/priority_high-48px.png"},
            New PriorityItem() With {.ID = 2, .Description = "Important", .Image = "/OTP_lorsaRel;component/Resources/priority_important_48px.png"},
            New PriorityItem() With {.ID = 3, .Description = "Normal", .Image = "/OTP_lorsaRel;component/Resources/priority_normal_48px.png"},
            New PriorityItem() With {.ID = 4, .Description = "Below normal", .Image = "/OTP_lorsaRel;component/Resources/priority_b_normal_48px.png"},
            New PriorityItem() With {.ID = 5, .Description = "FYI", .Image = "/OTP_lorsaRel;component/Resources/priority_FYI_48px.png"}
                                    }

        ' Once ItemsSource is set, adding to Items directly throws, so change ResList or replace
        ' ItemsSource instead.
        ItemsSource = ResList

    End Sub


    ''' <summary>
    ''' IDs run from 1 for Urgent to 5 for FYI, and members must stay public properties for WPF
    ''' bindings to read them.
    ''' </summary>
    Public Class PriorityItem
        Public Property ID As Integer
        Public Property Image As String
        Public Property Description As String
    End Class

End Class
