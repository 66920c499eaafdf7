Public Class myPrintPreviewDialog

    Dim btn As ToolStripButton
    Public Sub New()
        ' toolstrip1 is the inherited toolbar and item 0 is its print button, replaced by one that
        ' asks for a printer first.
        Dim gefunden() As Control = Controls.Find("toolstrip1", True)
        ' Monos Vorschau hat keine ToolStrip, sondern eine ToolBar, deren Druckknopf (der erste) nur
        ' "do print here" schreibt: er druckt hier über PrintClick
        If gefunden.Length = 0 Then
            Dim tb As ToolBar = Controls.OfType(Of ToolBar)().First()
            AddHandler tb.ButtonClick, Sub(s, e) If e.Button Is tb.Buttons(0) Then PrintClick(s, e)
            Return
        End If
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
            ' Runs the original print action; cancelling the dialog prints nothing. Under Mono the
            ' document prints itself, with the standard controller (the preview leaves its own on it).
            If btn Is Nothing Then
                Me.Document.PrintController = New System.Drawing.Printing.StandardPrintController
                Me.Document.Print()
            Else
                btn.PerformClick()
            End If
        End If
    End Sub
    Private Sub myPrintPreviewDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub
End Class
