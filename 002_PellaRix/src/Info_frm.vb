' Shows the text of info.txt from the executable's folder in a label. The text is loaded once,
' when the form is constructed, and the close button hides the form instead of disposing it.
Imports System.IO
Public Class Info_frm
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.infotext()
    End Sub

    Private Sub btnCloseInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseInfo.Click

        Me.Visible = False

    End Sub

    Sub infotext()

        ' Sets the shared propfad to the executable's folder; ftpdown and frmspeicherort also
        ' build their file paths from it.
        propfad = Path.GetDirectoryName(Application.ExecutablePath)
        Dim information As String = propfad + "\info.txt"

        Dim infos As StreamReader = File.OpenText(information)
        Dim readfile As String = " "
        ' The " " seed lets the loop start. The pass that reads Nothing at end of file still
        ' appends one more line feed.
        Do While Not readfile Is Nothing
            readfile = infos.ReadLine()
            Me.lblInfo.Text += ControlChars.Lf & readfile
        Loop
        infos.Close()
    End Sub

    Private Sub Info_frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Visible = False
    End Sub

    Private Sub Info_frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
