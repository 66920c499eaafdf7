' Modal dialog whose OK and Cancel buttons store the matching DialogResult and close the form, so
' a ShowDialog caller can tell which button ended it.
Imports System.Windows.Forms

Public Class DialogWRKennlinie

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Set before Close so that ShowDialog returns OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogWRKennlinie_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
