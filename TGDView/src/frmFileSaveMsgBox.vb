''' <summary>
''' Prompts whether to save, offering Yes, Yes-to-all and No. Each button sets the form's
''' DialogResult (Yes, OK or No) and closes it, so the caller reads the choice from ShowDialog. The
''' Y, A and N keys run the matching button handler, and other keys are ignored.
''' </summary>
Public Class frmFileSaveMsgBox

    Private Sub frmFileSaveMsgBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Y Then
            cmdYes_Click(sender, e)
        ElseIf e.KeyCode = Keys.A Then
            cmdAllYes_Click(sender, e)
        ElseIf e.KeyCode = Keys.N Then
            cmdNo_Click(sender, e)
        End If
    End Sub

    Private Sub cmdYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdYes.Click
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub cmdAllYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAllYes.Click
        ' Yes-to-all is reported as OK rather than Yes, so callers can tell it apart from a single
        ' Yes.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNo.Click
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub
End Class
