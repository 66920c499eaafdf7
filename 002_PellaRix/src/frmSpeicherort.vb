''' <summary>
''' Lets the user choose a storage folder. The choice is kept in the shared speicherort, shown in
''' the text box, and written to speicherort.txt in the propfad folder, replacing its earlier
''' content.
''' </summary>
Public Class frmspeicherort

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnduchsuchen.Click
        ' Cancelling the dialog leaves both speicherort and the file unchanged.
        If FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            speicherort = FolderBrowserDialog1.SelectedPath
            txtpfad.Text = speicherort
            Dim sw As New System.IO.StreamWriter(propfad + "/speicherort.txt")
            sw.Write(speicherort)
            sw.Close()
        End If
    End Sub

    Private Sub frmspeicherort_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtpfad.Text = speicherort
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
