<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmspeicherort
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtpfad = New System.Windows.Forms.TextBox
        Me.btnduchsuchen = New System.Windows.Forms.Button
        Me.DirectorySearcher1 = New System.DirectoryServices.DirectorySearcher
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.Button2 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txtpfad
        '
        Me.txtpfad.Location = New System.Drawing.Point(26, 28)
        Me.txtpfad.Name = "txtpfad"
        Me.txtpfad.Size = New System.Drawing.Size(144, 20)
        Me.txtpfad.TabIndex = 0
        '
        'btnduchsuchen
        '
        Me.btnduchsuchen.Location = New System.Drawing.Point(176, 28)
        Me.btnduchsuchen.Name = "btnduchsuchen"
        Me.btnduchsuchen.Size = New System.Drawing.Size(104, 21)
        Me.btnduchsuchen.TabIndex = 1
        Me.btnduchsuchen.Text = "Durchsuchen"
        Me.btnduchsuchen.UseVisualStyleBackColor = True
        '
        'DirectorySearcher1
        '
        Me.DirectorySearcher1.ClientTimeout = System.TimeSpan.Parse("-00:00:01")
        Me.DirectorySearcher1.ServerPageTimeLimit = System.TimeSpan.Parse("-00:00:01")
        Me.DirectorySearcher1.ServerTimeLimit = System.TimeSpan.Parse("-00:00:01")
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(296, 28)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 22)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "Speichern"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'frmspeicherort
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(383, 62)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.btnduchsuchen)
        Me.Controls.Add(Me.txtpfad)
        Me.Name = "frmspeicherort"
        Me.Text = "Speicherort festlegen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtpfad As System.Windows.Forms.TextBox
    Friend WithEvents btnduchsuchen As System.Windows.Forms.Button
    Friend WithEvents DirectorySearcher1 As System.DirectoryServices.DirectorySearcher
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Button2 As System.Windows.Forms.Button
End Class
