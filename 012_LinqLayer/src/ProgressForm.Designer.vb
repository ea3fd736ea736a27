<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblprogress = New System.Windows.Forms.Label()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.progressBar = New Telerik.WinControls.UI.RadProgressBar()
        Me.SuspendLayout()
        '
        'lblprogress
        '
        Me.lblprogress.AutoEllipsis = True
        Me.lblprogress.Location = New System.Drawing.Point(12, 9)
        Me.lblprogress.Name = "lblprogress"
        Me.lblprogress.Size = New System.Drawing.Size(410, 20)
        Me.lblprogress.TabIndex = 0
        '
        'progressBar
        '
        Me.progressBar.Location = New System.Drawing.Point(12, 32)
        Me.progressBar.Name = "progressBar"
        Me.progressBar.ShowProgressIndicators = True
        Me.progressBar.Size = New System.Drawing.Size(410, 24)
        Me.progressBar.TabIndex = 1
        '
        'lblTime
        '
        Me.lblTime.Location = New System.Drawing.Point(12, 62)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(410, 20)
        Me.lblTime.TabIndex = 2
        Me.lblTime.Visible = False
        '
        'ProgressForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(434, 91)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.progressBar)
        Me.Controls.Add(Me.lblprogress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "ProgressForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Progress"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblprogress As System.Windows.Forms.Label
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents progressBar As Telerik.WinControls.UI.RadProgressBar
End Class
