Partial Class myPrintPreviewDialog
    Inherits PrintPreviewDialog

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'myPrintPreviewDialog
        '
        Me.ClientSize = New System.Drawing.Size(400, 300)
        Me.Name = "myPrintPreviewDialog"
        Me.ResumeLayout(False)

    End Sub
End Class
