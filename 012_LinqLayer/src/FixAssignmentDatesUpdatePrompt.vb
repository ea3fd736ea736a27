''' <summary>
''' Asks how FixAssignmentDates should rebuild assignment dates: recalculate the begin dates from
''' the due dates (rbCalcBegin) or the due dates from the begin dates (rbCalcDue).
''' </summary>
Public Class FixAssignmentDatesUpdatePrompt
    Inherits Form

    Friend WithEvents rbCalcBegin As New RadioButton With {.Text = "Recalculate assignment begin dates", .AutoSize = True, .Location = New Point(12, 12), .Checked = True}
    Friend WithEvents rbCalcDue As New RadioButton With {.Text = "Recalculate assignment due dates", .AutoSize = True, .Location = New Point(12, 40)}

    Public Sub New()
        Text = "Update Assignment Dates"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(320, 110)
        Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(152, 75)}
        Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(233, 75)}
        Controls.AddRange({rbCalcBegin, rbCalcDue, ok, cancel})
        AcceptButton = ok
        CancelButton = cancel
    End Sub
End Class
