''' <summary>
''' Shows one of six tips in rotation, keeping the position as the text of txtCount so that loading
''' the form and clicking Next advance the same counter. Each step turns 6 back into 0 before adding
''' one, so the tips run 1 to 6 and then start again at 1. Closing the dialog by any route brings
''' Form1 back into view.
''' </summary>
Public Class Tip

    ''' <summary>
    ''' Runs on every close, whether from btnOK or the window's close box, so Form1 is shown again
    ''' either way.
    ''' </summary>
    Private Sub Tip_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Form1.Show()
    End Sub


    Private Sub Tip_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The comparison and the addition convert txtCount.Text to a number, so it must hold
        ' numeric text. For example, 6 becomes 0 and then 1, which shows the first tip again.
        If txtCount.Text = 6 Then
            txtCount.Text = 0
        End If
        txtCount.Text = txtCount.Text + 1
        If txtCount.Text = 1 Then
            TextBox1.Text = "Important! If all you get is a grey effect, then install Movie Maker 2.6 from the help menu."
        ElseIf txtCount.Text = 2 Then
            TextBox1.Text = "For instructional videos go to the help menu."
        ElseIf txtCount.Text = 3 Then
            TextBox1.Text = "Cool effect: use no filter and reduce colors to 12."
        ElseIf txtCount.Text = 4 Then
            TextBox1.Text = "Experiment with the Setting sliders for custom effects."
        ElseIf txtCount.Text = 5 Then
            TextBox1.Text = "You can save and reuse your custom effects."
        ElseIf txtCount.Text = 6 Then
            TextBox1.Text = "Try all 40 filters."

        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub ckbNoTip_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbNoTip.CheckedChanged
        If ckbNoTip.Checked = True Then
            ckbNoTip.CheckState = CheckState.Checked
        Else
            ckbNoTip.CheckState = CheckState.Unchecked
        End If
    End Sub

    ''' <summary>
    ''' Repeats the load step, so each click shows the next tip. For example, a count of 3 becomes 4
    ''' and the sliders tip appears.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        If txtCount.Text = 6 Then
            txtCount.Text = 0
        End If
        txtCount.Text = txtCount.Text + 1
        If txtCount.Text = 1 Then
            TextBox1.Text = "Important! If all you get is a grey effect, then install Movie Maker 2.6 from the help menu."
        ElseIf txtCount.Text = 2 Then
            TextBox1.Text = "For instructional videos go to the help menu."
        ElseIf txtCount.Text = 3 Then
            TextBox1.Text = "Cool effect: use no filter and reduce colors to 12."
        ElseIf txtCount.Text = 4 Then
            TextBox1.Text = "Experiment with the Setting sliders for custom effects."
        ElseIf txtCount.Text = 5 Then
            TextBox1.Text = "You can save and reuse your custom effects."
        ElseIf txtCount.Text = 6 Then
            TextBox1.Text = "Try all 40 filters."
        End If

    End Sub
End Class
