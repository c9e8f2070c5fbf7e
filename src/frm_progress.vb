''' <summary>
''' Shows a progress window: callers show it and set its title and percent text with frmrefresh, set
''' the bar with UpdateProgress, and close it with frmClose or its button.
''' </summary>
Public Class frm_progress

    Public Sub UpdateProgress(ByVal ProgressMax As Integer, ByVal progressVal As Integer)
        ' Maximum is set first so that a value above the old maximum does not throw.
        ProgressBar.Maximum = ProgressMax
        ProgressBar.Value = progressVal
    End Sub

   
    Public Sub frmrefresh(ByVal title As String, ByVal percent As Integer)

        Me.Show()
        Me.Text = title
        ' Str puts a leading space before non-negative numbers, so 40 gives " 40% completed.
        ' Please wait...".
        Lbl_progress.Text = Str(percent) + "% completed. Please wait..."
        lbl_step_progress.Text = ""
        Me.Refresh()
    End Sub

    Public Sub frmClose()
        Me.Close()
    End Sub
    Private Sub Btn_close_Click(sender As System.Object, e As System.EventArgs) Handles Btn_close.Click
        Me.Close()
    End Sub


End Class
