<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmdateinanhängen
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
        Me.txtdat1 = New System.Windows.Forms.TextBox
        Me.txtdat2 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btndurch2 = New System.Windows.Forms.Button
        Me.btndurch1 = New System.Windows.Forms.Button
        Me.btnverbinden = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.OpenFileDialog2 = New System.Windows.Forms.OpenFileDialog
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnzu = New System.Windows.Forms.Button
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.SuspendLayout()
        '
        'txtdat1
        '
        Me.txtdat1.Location = New System.Drawing.Point(12, 136)
        Me.txtdat1.Name = "txtdat1"
        Me.txtdat1.Size = New System.Drawing.Size(106, 20)
        Me.txtdat1.TabIndex = 0
        '
        'txtdat2
        '
        Me.txtdat2.Location = New System.Drawing.Point(222, 136)
        Me.txtdat2.Name = "txtdat2"
        Me.txtdat2.Size = New System.Drawing.Size(100, 20)
        Me.txtdat2.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 117)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Datei 1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(219, 117)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Datei 2"
        '
        'btndurch2
        '
        Me.btndurch2.Location = New System.Drawing.Point(222, 162)
        Me.btndurch2.Name = "btndurch2"
        Me.btndurch2.Size = New System.Drawing.Size(100, 23)
        Me.btndurch2.TabIndex = 4
        Me.btndurch2.Text = "Durchsuchen"
        Me.btndurch2.UseVisualStyleBackColor = True
        '
        'btndurch1
        '
        Me.btndurch1.Location = New System.Drawing.Point(12, 162)
        Me.btndurch1.Name = "btndurch1"
        Me.btndurch1.Size = New System.Drawing.Size(106, 23)
        Me.btndurch1.TabIndex = 5
        Me.btndurch1.Text = "Durchsuchen"
        Me.btndurch1.UseVisualStyleBackColor = True
        '
        'btnverbinden
        '
        Me.btnverbinden.Location = New System.Drawing.Point(12, 210)
        Me.btnverbinden.Name = "btnverbinden"
        Me.btnverbinden.Size = New System.Drawing.Size(106, 23)
        Me.btnverbinden.TabIndex = 6
        Me.btnverbinden.Text = "Dateien verbinden"
        Me.btnverbinden.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'OpenFileDialog2
        '
        Me.OpenFileDialog2.FileName = "OpenFileDialog2"
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Location = New System.Drawing.Point(12, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(313, 65)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Startdatum wird aus Datei 1 genommen" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Enddatum wird berechnet" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "MacNr es " & _
            "werden beide geprüft" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Die Intervalle müssen übereinstimmen" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "" & _
            ""
        '
        'btnzu
        '
        Me.btnzu.Location = New System.Drawing.Point(222, 210)
        Me.btnzu.Name = "btnzu"
        Me.btnzu.Size = New System.Drawing.Size(100, 23)
        Me.btnzu.TabIndex = 9
        Me.btnzu.Text = "Schließen"
        Me.btnzu.UseVisualStyleBackColor = True
        '
        'frmdateinanhängen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(337, 257)
        Me.Controls.Add(Me.btnzu)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnverbinden)
        Me.Controls.Add(Me.btndurch1)
        Me.Controls.Add(Me.btndurch2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtdat2)
        Me.Controls.Add(Me.txtdat1)
        Me.Name = "frmdateinanhängen"
        Me.Text = "Dateien aneinander hängen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtdat1 As System.Windows.Forms.TextBox
    Friend WithEvents txtdat2 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btndurch2 As System.Windows.Forms.Button
    Friend WithEvents btndurch1 As System.Windows.Forms.Button
    Friend WithEvents btnverbinden As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents OpenFileDialog2 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnzu As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
End Class
