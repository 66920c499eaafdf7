Public Class myPrintPreviewDialog

    Dim btn As ToolStripButton
    Public Sub New()
        ' toolstrip1 is the inherited toolbar and item 0 is its print button, replaced by one that
        ' asks for a printer first.
        Dim gefunden() As Control = Controls.Find("toolstrip1", True)
        ' Monos Vorschau hat keine ToolStrip (sondern eine ToolBar): dort bleibt ihr eigener Druckknopf
        If gefunden.Length = 0 Then Return
        Dim ts As ToolStrip = gefunden(0)
        btn = ts.Items(0)
        Dim bt As New ToolStripButton("", btn.Image, New EventHandler(
           AddressOf PrintClick))
        ts.Items.RemoveAt(0)
        ts.Items.Insert(0, bt)
    End Sub

    Private Sub PrintClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim pdia As New PrintDialog
        If pdia.ShowDialog() = DialogResult.OK Then
            pdia.PrinterSettings.DefaultPageSettings.Landscape = True
            Me.Document.PrinterSettings = pdia.PrinterSettings
            ' Runs the original print action; cancelling the dialog prints nothing.
            btn.PerformClick()
        End If
    End Sub
    Private Sub myPrintPreviewDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub
End Class
