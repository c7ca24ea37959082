''' <summary>
''' Memo entry dialog: OK and Cancel close it with the matching DialogResult, the memo box takes
''' focus on load, and the font button applies a chosen colour to the memo text.
''' </summary>
Public Class frmFusen

    ''' <summary>
    ''' Public fields for the caller to set or read; nothing in this form uses them.
    ''' </summary>
    Public intPoint As Integer
    Public dblYPoint As Double

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmFusen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextMemo.Select()
    End Sub

    Private Sub btnFsnFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFsnFont.Click
        ' Cancelling the colour dialog leaves the memo's text colour unchanged.
        If ColorDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TextMemo.ForeColor = ColorDialog1.Color
        End If
    End Sub
End Class
