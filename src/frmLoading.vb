' Shows a progress window for long work running on the UI thread. InitializeForm places and shows
' the window, then calls ResetProgressBar. Callers then either call IncrementProgressBar once per
' item or call UpdateForm to set a value and label directly. Each redraw sleeps briefly and calls
' Application.DoEvents, so the window repaints while the caller's loop is still running.
Imports System.Threading

Public Class frmLoading

    ''' <summary>
    ''' Number of IncrementProgressBar calls between redraws.
    ''' </summary>
    Private increment As Integer
    Private value As Integer

    Public Sub InitializeForm(owner As Form, text As String, pbar_max As Integer)

        If owner IsNot Nothing Then

            ' Set the start position of the form
            Dim loc_x As Integer = Int(owner.Location.X + (0.5 * owner.Size.Width) - (0.5 * Me.Width))
            Dim loc_y As Integer = Int(owner.Location.Y + (0.5 * owner.Size.Height) - (0.5 * Me.Height))
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = New Point(loc_x, loc_y)

        Else

            Me.StartPosition = FormStartPosition.WindowsDefaultLocation

        End If

        ' Shows the form
        Me.Show()
        ' Resets the value of the form
        Me.ResetProgressBar(text, pbar_max)
    End Sub

    Public Sub ResetProgressBar(text As String, pbar_max As Integer)

        Me.lblLoadingData.Text = text
        Me.pbarLoading.Value = 0
        value = 0
        Me.pbarLoading.Maximum = pbar_max

        If pbar_max > 50 Then
            ' Large maximums redraw about 25 times; for example, 1000 gives an increment of 40,
            ' and 60 gives Int(2.4)=2.
            increment = Int(pbar_max / 25)
        Else
            increment = 1
        End If

        ' Refresh the form
        Me.lblLoadingData.Update()
        Me.pbarLoading.Update()

        ' Sleeps for 10 ms
        Threading.Thread.Sleep(10)
        Application.DoEvents()

    End Sub

    Public Sub IncrementProgressBar()
        value += 1
        ' Redrawing only on multiples of the increment limits the cost of the sleep and DoEvents.
        If value Mod increment = 0 Then
            Me.pbarLoading.Value = value
            ' Refresh the form
            Me.pbarLoading.Update()
            ' Sleeps for 10 ms
            Threading.Thread.Sleep(10)
            Application.DoEvents()
        End If
    End Sub

    Public Sub UpdateForm(text As String, pbar_value As Integer)
        ' Keeps the counter in step, so later increments continue from this value.
        value = pbar_value
        Me.lblLoadingData.Text = text
        Me.pbarLoading.Value = pbar_value

        ' Refresh the form
        Me.lblLoadingData.Update()
        Me.pbarLoading.Update()

        ' Sleeps for 10 ms
        Threading.Thread.Sleep(10)
        Application.DoEvents()
    End Sub


End Class
