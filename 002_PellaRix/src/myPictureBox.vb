Public Class myPictureBox
    Inherits PictureBox

    Protected Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
        MyBase.OnPaint(pe)
        If Me.BackColor = Color.LightGray Then
            ' The border follows the whole client area and is drawn after the base paint,
            ' so the image stays beneath it.
            ControlPaint.DrawBorder(pe.Graphics, Me.ClientRectangle, Color.Gray, ButtonBorderStyle.Solid)
        Else
            ControlPaint.DrawBorder(pe.Graphics, Me.ClientRectangle, Color.Green, ButtonBorderStyle.Dashed)
        End If
    End Sub

    Private Sub myPictureBox_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click
        If Me.BackColor = Color.LightGray Then
            Me.BackColor = Color.White
        Else
            Me.BackColor = Color.LightGray
        End If
    End Sub
End Class
