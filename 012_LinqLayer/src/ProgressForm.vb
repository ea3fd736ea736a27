''' <summary>
''' Shows a progress dialog that worker threads can drive. StartUpdateProgress and
''' StartCloseProgress use Invoke to move onto the UI thread when needed, then OnUpdateProgress sets
''' the caption, maximum and value. Each update after the first records the seconds since the
''' previous update. The average of these times, multiplied by the steps still to go, gives the
''' time-remaining label. The timing history is cleared when the maximum changes, and closing resets
''' the last update time.
''' </summary>
Public Class ProgressForm
    Public Sub StartUpdateProgress(ByVal caption As String, ByVal maximum As Integer, ByVal value As Integer, Optional ByVal showPercent As Boolean = False, Optional ByVal showTime As Boolean = True)
        Dim args() As Object = {caption, maximum, value, showPercent, showTime}
        ' Show is only called here when already on the UI thread; otherwise the invoked
        ' OnUpdateProgress shows the form itself.
        If Not Me.Visible AndAlso Not progressBar.InvokeRequired Then
            Me.Show()
        End If
        If progressBar.InvokeRequired Then
            progressBar.Invoke(New UpdateProgress(AddressOf OnUpdateProgress), args)
        Else
            OnUpdateProgress(caption, maximum, value, showPercent, showTime)
        End If
    End Sub

    ''' <summary>
    ''' Nothing until the first update of a run, so no estimate is shown until at least one interval
    ''' has been measured.
    ''' </summary>
    Private lastUpdateTime As Date?
    ''' <summary>
    ''' Seconds between successive updates; their mean is the per-step estimate.
    ''' </summary>
    Private values As New List(Of Double)
    Public Delegate Sub UpdateProgress(ByVal caption As String, ByVal maximum As Integer, ByVal value As Integer, ByVal showPercent As Boolean, ByVal showTime As Boolean)

    Public Sub OnUpdateProgress(ByVal caption As String, ByVal maximum As Integer, ByVal value As Integer, Optional ByVal showPercent As Boolean = False, Optional ByVal showTime As Boolean = True)
        Me.Show()


        ' A new maximum means a different task, so interval times from the earlier one are
        ' dropped.
        If maximum <> progressBar.Maximum Then
            values.Clear()
        End If
        Me.TopMost = True
        ' On the first update, or when showTime is False, the else branch hides the label and only
        ' stamps the current time.
        If lastUpdateTime IsNot Nothing And showTime Then


            If Not showPercent Then

                progressBar.ShowProgressIndicators = False
            End If
            lblTime.Visible = True
            Dim ts As TimeSpan = Date.Now.Subtract(lastUpdateTime)
            lastUpdateTime = Date.Now


            values.Add(ts.TotalSeconds)
            Dim avg As Double = values.Sum / values.Count
            ' This uses the bar's value before this update's value is assigned below. With an
            ' average of 2 seconds, maximum 100 and Value1 40, that is 60 steps, 120 seconds,
            ' shown as "Time Remaining : 2 minutes 0 seconds".
            Dim remainingSteps As Integer = progressBar.Maximum - progressBar.Value1

            Dim timeRemaining As TimeSpan = TimeSpan.FromSeconds(avg * remainingSteps)
            Dim s As String = ""
            If timeRemaining.Hours = 0 Then
                s = String.Format("Time Remaining : {0} minutes {1} seconds", timeRemaining.Minutes, timeRemaining.Seconds)
            Else
                s = String.Format("Time Remaining : {0} hours {1} minutes {2} seconds", timeRemaining.Hours, timeRemaining.Minutes, timeRemaining.Seconds)
            End If


            lblTime.Text = s



        Else
            lblTime.Visible = False
            lastUpdateTime = Date.Now
        End If


        lblprogress.Text = caption

        progressBar.Maximum = maximum
        progressBar.Value1 = value
        progressBar.Invalidate()
        ' Lets the form repaint when a long loop on the UI thread calls this directly.
        Application.DoEvents()

    End Sub


    Public Delegate Sub CloseProgress()
    Public Sub StartCloseProgress()
        If Me.InvokeRequired Then
            Me.Invoke(New CloseProgress(AddressOf OnCloseProgress))
        Else
            OnCloseProgress()
        End If
    End Sub
    Public Sub OnCloseProgress()
        lastUpdateTime = Nothing
        Me.Close()
    End Sub

End Class
