<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmstartdatum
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
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker
        Me.txth = New System.Windows.Forms.TextBox
        Me.txtmin = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnübernehmen = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.Label6 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.cbneueDatei = New System.Windows.Forms.CheckBox
        Me.cbüberschreiben = New System.Windows.Forms.CheckBox
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.btnbeenden = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Location = New System.Drawing.Point(60, 35)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(288, 20)
        Me.DateTimePicker1.TabIndex = 0
        '
        'txth
        '
        Me.txth.Location = New System.Drawing.Point(60, 94)
        Me.txth.Name = "txth"
        Me.txth.Size = New System.Drawing.Size(37, 20)
        Me.txth.TabIndex = 1
        '
        'txtmin
        '
        Me.txtmin.Location = New System.Drawing.Point(160, 94)
        Me.txtmin.Name = "txtmin"
        Me.txtmin.Size = New System.Drawing.Size(35, 20)
        Me.txtmin.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(129, 97)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(10, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = ":"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 76)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Uhrzeit"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Datum"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(69, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(13, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "h"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(165, 76)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(23, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "min"
        '
        'btnübernehmen
        '
        Me.btnübernehmen.Location = New System.Drawing.Point(58, 231)
        Me.btnübernehmen.Name = "btnübernehmen"
        Me.btnübernehmen.Size = New System.Drawing.Size(93, 23)
        Me.btnübernehmen.TabIndex = 8
        Me.btnübernehmen.Text = "Übernehmen"
        Me.btnübernehmen.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 127)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Datei"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(60, 155)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(179, 20)
        Me.TextBox1.TabIndex = 10
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(256, 155)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(92, 21)
        Me.Button2.TabIndex = 11
        Me.Button2.Text = "Durchsuchen"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'cbneueDatei
        '
        Me.cbneueDatei.AutoSize = True
        Me.cbneueDatei.Location = New System.Drawing.Point(58, 197)
        Me.cbneueDatei.Name = "cbneueDatei"
        Me.cbneueDatei.Size = New System.Drawing.Size(121, 17)
        Me.cbneueDatei.TabIndex = 14
        Me.cbneueDatei.Text = "Neue Datei anlegen"
        Me.cbneueDatei.UseVisualStyleBackColor = True
        '
        'cbüberschreiben
        '
        Me.cbüberschreiben.AutoSize = True
        Me.cbüberschreiben.Location = New System.Drawing.Point(227, 197)
        Me.cbüberschreiben.Name = "cbüberschreiben"
        Me.cbüberschreiben.Size = New System.Drawing.Size(121, 17)
        Me.cbüberschreiben.TabIndex = 15
        Me.cbüberschreiben.Text = "Datei überschreiben"
        Me.cbüberschreiben.UseVisualStyleBackColor = True
        '
        'btnbeenden
        '
        Me.btnbeenden.Location = New System.Drawing.Point(256, 231)
        Me.btnbeenden.Name = "btnbeenden"
        Me.btnbeenden.Size = New System.Drawing.Size(92, 23)
        Me.btnbeenden.TabIndex = 16
        Me.btnbeenden.Text = "Beenden"
        Me.btnbeenden.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(208, 97)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(153, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "HH:MM (i.e. 20:25 for 8:25 pm)"
        '
        'frmstartdatum
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(373, 266)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.btnbeenden)
        Me.Controls.Add(Me.cbüberschreiben)
        Me.Controls.Add(Me.cbneueDatei)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.btnübernehmen)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtmin)
        Me.Controls.Add(Me.txth)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Name = "frmstartdatum"
        Me.Text = "Startdatum festlegen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents txth As System.Windows.Forms.TextBox
    Friend WithEvents txtmin As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnübernehmen As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents cbneueDatei As System.Windows.Forms.CheckBox
    Friend WithEvents cbüberschreiben As System.Windows.Forms.CheckBox
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnbeenden As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
End Class
