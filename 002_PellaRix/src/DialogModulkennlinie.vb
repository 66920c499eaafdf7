' Dialog whose load fills Label1 with localized text; OK and Cancel set DialogResult and close.
Option Strict On
Option Explicit On


Public Class DialogModulkennlinie


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogModulkennlinie_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Resource entries 540 to 543 are read for the current language and joined with two CRLFs
        ' each, so they show as paragraphs separated by blank lines.
        Label1.Text = res.Read_ResX(language, 540) & vbCrLf & vbCrLf & res.Read_ResX(language, 541) & vbCrLf & vbCrLf & res.Read_ResX(language, 542) & vbCrLf & vbCrLf & res.Read_ResX(language, 543)


    End Sub

End Class
