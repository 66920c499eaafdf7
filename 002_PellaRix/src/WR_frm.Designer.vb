<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WR_frm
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
        Me.components = New System.ComponentModel.Container()
        Me.grpETAWR = New System.Windows.Forms.GroupBox()
        Me.lblWRu1 = New System.Windows.Forms.Label()
        Me.lblWRu2 = New System.Windows.Forms.Label()
        Me.lblWRu3 = New System.Windows.Forms.Label()
        Me.nudWRo2 = New System.Windows.Forms.NumericUpDown()
        Me.nudWRn2 = New System.Windows.Forms.NumericUpDown()
        Me.nudWRo3 = New System.Windows.Forms.NumericUpDown()
        Me.nudWRn3 = New System.Windows.Forms.NumericUpDown()
        Me.nudWRo4 = New System.Windows.Forms.NumericUpDown()
        Me.nudWRn4 = New System.Windows.Forms.NumericUpDown()
        Me.nudWRo5 = New System.Windows.Forms.NumericUpDown()
        Me.nudWRn5 = New System.Windows.Forms.NumericUpDown()
        Me.nudWRo6 = New System.Windows.Forms.NumericUpDown()
        Me.nudWRn6 = New System.Windows.Forms.NumericUpDown()
        Me.lblWRKennlinienname = New System.Windows.Forms.Label()
        Me.lblWRNennP = New System.Windows.Forms.Label()
        Me.lblWrUmin = New System.Windows.Forms.Label()
        Me.lblWrUmax = New System.Windows.Forms.Label()
        Me.tboWRKennlinienname = New System.Windows.Forms.TextBox()
        Me.tboWRNennP = New System.Windows.Forms.TextBox()
        Me.tboWRUmin = New System.Windows.Forms.TextBox()
        Me.tboWRUmax = New System.Windows.Forms.TextBox()
        Me.btnWRlinie = New System.Windows.Forms.Button()
        Me.btnWRlineopen = New System.Windows.Forms.Button()
        Me.btnWRlinesave = New System.Windows.Forms.Button()
        Me.btnwrclose = New System.Windows.Forms.Button()
        Me.lblWRStatus = New System.Windows.Forms.Label()
        Me.alleToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.openKennlinieWRdlg = New System.Windows.Forms.OpenFileDialog()
        Me.saveKennlinieWRdlg = New System.Windows.Forms.SaveFileDialog()
        Me.grpETAWR.SuspendLayout()
        CType(Me.nudWRo2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudWRn2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudWRo3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudWRn3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudWRo4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudWRn4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudWRo5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudWRn5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudWRo6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudWRn6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpETAWR
        '
        Me.grpETAWR.Controls.Add(Me.lblWRu1)
        Me.grpETAWR.Controls.Add(Me.lblWRu2)
        Me.grpETAWR.Controls.Add(Me.lblWRu3)
        Me.grpETAWR.Controls.Add(Me.nudWRo2)
        Me.grpETAWR.Controls.Add(Me.nudWRn2)
        Me.grpETAWR.Controls.Add(Me.nudWRo3)
        Me.grpETAWR.Controls.Add(Me.nudWRn3)
        Me.grpETAWR.Controls.Add(Me.nudWRo4)
        Me.grpETAWR.Controls.Add(Me.nudWRn4)
        Me.grpETAWR.Controls.Add(Me.nudWRo5)
        Me.grpETAWR.Controls.Add(Me.nudWRn5)
        Me.grpETAWR.Controls.Add(Me.nudWRo6)
        Me.grpETAWR.Controls.Add(Me.nudWRn6)
        Me.grpETAWR.Location = New System.Drawing.Point(12, 12)
        Me.grpETAWR.Name = "grpETAWR"
        Me.grpETAWR.Size = New System.Drawing.Size(406, 222)
        Me.grpETAWR.TabIndex = 0
        Me.grpETAWR.TabStop = False
        Me.grpETAWR.Text = "Wirkungsgradkennlinie des Wechselrichters"
        '
        'lblWRu1
        '
        Me.lblWRu1.Location = New System.Drawing.Point(10, 22)
        Me.lblWRu1.Name = "lblWRu1"
        Me.lblWRu1.Size = New System.Drawing.Size(386, 20)
        Me.lblWRu1.TabIndex = 1
        Me.lblWRu1.Text = "Fünf Arbeitspunkte: Leistung und Wirkungsgrad"
        Me.lblWRu1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblWRu2
        '
        Me.lblWRu2.Location = New System.Drawing.Point(10, 46)
        Me.lblWRu2.Name = "lblWRu2"
        Me.lblWRu2.Size = New System.Drawing.Size(180, 20)
        Me.lblWRu2.TabIndex = 2
        Me.lblWRu2.Text = "Leistung [W]"
        Me.lblWRu2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblWRu3
        '
        Me.lblWRu3.Location = New System.Drawing.Point(210, 46)
        Me.lblWRu3.Name = "lblWRu3"
        Me.lblWRu3.Size = New System.Drawing.Size(180, 20)
        Me.lblWRu3.TabIndex = 3
        Me.lblWRu3.Text = "Wirkungsgrad [%]"
        Me.lblWRu3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nudWRo2
        '
        Me.nudWRo2.Location = New System.Drawing.Point(10, 72)
        Me.nudWRo2.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.nudWRo2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWRo2.Name = "nudWRo2"
        Me.nudWRo2.Size = New System.Drawing.Size(180, 22)
        Me.nudWRo2.TabIndex = 4
        Me.nudWRo2.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'nudWRn2
        '
        Me.nudWRn2.DecimalPlaces = 1
        Me.nudWRn2.Location = New System.Drawing.Point(210, 72)
        Me.nudWRn2.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudWRn2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWRn2.Name = "nudWRn2"
        Me.nudWRn2.Size = New System.Drawing.Size(180, 22)
        Me.nudWRn2.TabIndex = 5
        Me.nudWRn2.Value = New Decimal(New Integer() {85, 0, 0, 0})
        '
        'nudWRo3
        '
        Me.nudWRo3.Location = New System.Drawing.Point(10, 100)
        Me.nudWRo3.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.nudWRo3.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWRo3.Name = "nudWRo3"
        Me.nudWRo3.Size = New System.Drawing.Size(180, 22)
        Me.nudWRo3.TabIndex = 6
        Me.nudWRo3.Value = New Decimal(New Integer() {250, 0, 0, 0})
        '
        'nudWRn3
        '
        Me.nudWRn3.DecimalPlaces = 1
        Me.nudWRn3.Location = New System.Drawing.Point(210, 100)
        Me.nudWRn3.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudWRn3.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWRn3.Name = "nudWRn3"
        Me.nudWRn3.Size = New System.Drawing.Size(180, 22)
        Me.nudWRn3.TabIndex = 7
        Me.nudWRn3.Value = New Decimal(New Integer() {90, 0, 0, 0})
        '
        'nudWRo4
        '
        Me.nudWRo4.Location = New System.Drawing.Point(10, 128)
        Me.nudWRo4.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.nudWRo4.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWRo4.Name = "nudWRo4"
        Me.nudWRo4.Size = New System.Drawing.Size(180, 22)
        Me.nudWRo4.TabIndex = 8
        Me.nudWRo4.Value = New Decimal(New Integer() {500, 0, 0, 0})
        '
        'nudWRn4
        '
        Me.nudWRn4.DecimalPlaces = 1
        Me.nudWRn4.Location = New System.Drawing.Point(210, 128)
        Me.nudWRn4.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudWRn4.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWRn4.Name = "nudWRn4"
        Me.nudWRn4.Size = New System.Drawing.Size(180, 22)
        Me.nudWRn4.TabIndex = 9
        Me.nudWRn4.Value = New Decimal(New Integer() {93, 0, 0, 0})
        '
        'nudWRo5
        '
        Me.nudWRo5.Location = New System.Drawing.Point(10, 156)
        Me.nudWRo5.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.nudWRo5.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWRo5.Name = "nudWRo5"
        Me.nudWRo5.Size = New System.Drawing.Size(180, 22)
        Me.nudWRo5.TabIndex = 10
        Me.nudWRo5.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'nudWRn5
        '
        Me.nudWRn5.DecimalPlaces = 1
        Me.nudWRn5.Location = New System.Drawing.Point(210, 156)
        Me.nudWRn5.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudWRn5.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWRn5.Name = "nudWRn5"
        Me.nudWRn5.Size = New System.Drawing.Size(180, 22)
        Me.nudWRn5.TabIndex = 11
        Me.nudWRn5.Value = New Decimal(New Integer() {94, 0, 0, 0})
        '
        'nudWRo6
        '
        Me.nudWRo6.Location = New System.Drawing.Point(10, 184)
        Me.nudWRo6.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.nudWRo6.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWRo6.Name = "nudWRo6"
        Me.nudWRo6.Size = New System.Drawing.Size(180, 22)
        Me.nudWRo6.TabIndex = 12
        Me.nudWRo6.Value = New Decimal(New Integer() {2000, 0, 0, 0})
        '
        'nudWRn6
        '
        Me.nudWRn6.DecimalPlaces = 1
        Me.nudWRn6.Location = New System.Drawing.Point(210, 184)
        Me.nudWRn6.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudWRn6.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWRn6.Name = "nudWRn6"
        Me.nudWRn6.Size = New System.Drawing.Size(180, 22)
        Me.nudWRn6.TabIndex = 13
        Me.nudWRn6.Value = New Decimal(New Integer() {94, 0, 0, 0})
        '
        'lblWRKennlinienname
        '
        Me.lblWRKennlinienname.Location = New System.Drawing.Point(12, 246)
        Me.lblWRKennlinienname.Name = "lblWRKennlinienname"
        Me.lblWRKennlinienname.Size = New System.Drawing.Size(200, 20)
        Me.lblWRKennlinienname.TabIndex = 14
        Me.lblWRKennlinienname.Text = "Name der Kennlinie"
        Me.lblWRKennlinienname.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tboWRKennlinienname
        '
        Me.tboWRKennlinienname.Location = New System.Drawing.Point(222, 246)
        Me.tboWRKennlinienname.Name = "tboWRKennlinienname"
        Me.tboWRKennlinienname.Size = New System.Drawing.Size(196, 22)
        Me.tboWRKennlinienname.TabIndex = 15
        Me.tboWRKennlinienname.Text = ""
        '
        'lblWRNennP
        '
        Me.lblWRNennP.Location = New System.Drawing.Point(12, 276)
        Me.lblWRNennP.Name = "lblWRNennP"
        Me.lblWRNennP.Size = New System.Drawing.Size(200, 20)
        Me.lblWRNennP.TabIndex = 16
        Me.lblWRNennP.Text = "Nennleistung [W]"
        Me.lblWRNennP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tboWRNennP
        '
        Me.tboWRNennP.Location = New System.Drawing.Point(222, 276)
        Me.tboWRNennP.Name = "tboWRNennP"
        Me.tboWRNennP.Size = New System.Drawing.Size(196, 22)
        Me.tboWRNennP.TabIndex = 17
        Me.tboWRNennP.Text = "1000"
        '
        'lblWrUmin
        '
        Me.lblWrUmin.Location = New System.Drawing.Point(12, 306)
        Me.lblWrUmin.Name = "lblWrUmin"
        Me.lblWrUmin.Size = New System.Drawing.Size(200, 20)
        Me.lblWrUmin.TabIndex = 18
        Me.lblWrUmin.Text = "minimale MPP-Spannung [V]"
        Me.lblWrUmin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tboWRUmin
        '
        Me.tboWRUmin.Location = New System.Drawing.Point(222, 306)
        Me.tboWRUmin.Name = "tboWRUmin"
        Me.tboWRUmin.Size = New System.Drawing.Size(196, 22)
        Me.tboWRUmin.TabIndex = 19
        Me.tboWRUmin.Text = "0"
        '
        'lblWrUmax
        '
        Me.lblWrUmax.Location = New System.Drawing.Point(12, 336)
        Me.lblWrUmax.Name = "lblWrUmax"
        Me.lblWrUmax.Size = New System.Drawing.Size(200, 20)
        Me.lblWrUmax.TabIndex = 20
        Me.lblWrUmax.Text = "maximale MPP-Spannung [V]"
        Me.lblWrUmax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tboWRUmax
        '
        Me.tboWRUmax.Location = New System.Drawing.Point(222, 336)
        Me.tboWRUmax.Name = "tboWRUmax"
        Me.tboWRUmax.Size = New System.Drawing.Size(196, 22)
        Me.tboWRUmax.TabIndex = 21
        Me.tboWRUmax.Text = "1000"
        '
        'btnWRlinie
        '
        Me.btnWRlinie.Location = New System.Drawing.Point(12, 372)
        Me.btnWRlinie.Name = "btnWRlinie"
        Me.btnWRlinie.Size = New System.Drawing.Size(97, 28)
        Me.btnWRlinie.TabIndex = 22
        Me.btnWRlinie.Text = "Kennlinie"
        Me.btnWRlinie.UseVisualStyleBackColor = True
        '
        'btnWRlineopen
        '
        Me.btnWRlineopen.Location = New System.Drawing.Point(115, 372)
        Me.btnWRlineopen.Name = "btnWRlineopen"
        Me.btnWRlineopen.Size = New System.Drawing.Size(97, 28)
        Me.btnWRlineopen.TabIndex = 23
        Me.btnWRlineopen.Text = "Öffnen"
        Me.btnWRlineopen.UseVisualStyleBackColor = True
        '
        'btnWRlinesave
        '
        Me.btnWRlinesave.Location = New System.Drawing.Point(218, 372)
        Me.btnWRlinesave.Name = "btnWRlinesave"
        Me.btnWRlinesave.Size = New System.Drawing.Size(97, 28)
        Me.btnWRlinesave.TabIndex = 24
        Me.btnWRlinesave.Text = "Speichern"
        Me.btnWRlinesave.UseVisualStyleBackColor = True
        '
        'btnwrclose
        '
        Me.btnwrclose.Location = New System.Drawing.Point(321, 372)
        Me.btnwrclose.Name = "btnwrclose"
        Me.btnwrclose.Size = New System.Drawing.Size(97, 28)
        Me.btnwrclose.TabIndex = 25
        Me.btnwrclose.Text = "Schließen"
        Me.btnwrclose.UseVisualStyleBackColor = True
        '
        'lblWRStatus
        '
        Me.lblWRStatus.Location = New System.Drawing.Point(12, 408)
        Me.lblWRStatus.Name = "lblWRStatus"
        Me.lblWRStatus.Size = New System.Drawing.Size(406, 20)
        Me.lblWRStatus.TabIndex = 26
        Me.lblWRStatus.Text = ""
        '
        'openKennlinieWRdlg
        '
        Me.openKennlinieWRdlg.Filter = "Kennlinien-Dateien (*.wkl)|*.wkl|Alle Dateien(*.*)|*.*"
        '
        'saveKennlinieWRdlg
        '
        Me.saveKennlinieWRdlg.DefaultExt = "wkl"
        Me.saveKennlinieWRdlg.Filter = "Kennlinien-Dateien (*.wkl)|*.wkl|Alle Dateien(*.*)|*.*"
        '
        'WR_frm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(430, 438)
        Me.Controls.Add(Me.lblWRStatus)
        Me.Controls.Add(Me.btnwrclose)
        Me.Controls.Add(Me.btnWRlinesave)
        Me.Controls.Add(Me.btnWRlineopen)
        Me.Controls.Add(Me.btnWRlinie)
        Me.Controls.Add(Me.tboWRUmax)
        Me.Controls.Add(Me.lblWrUmax)
        Me.Controls.Add(Me.tboWRUmin)
        Me.Controls.Add(Me.lblWrUmin)
        Me.Controls.Add(Me.tboWRNennP)
        Me.Controls.Add(Me.lblWRNennP)
        Me.Controls.Add(Me.tboWRKennlinienname)
        Me.Controls.Add(Me.lblWRKennlinienname)
        Me.Controls.Add(Me.grpETAWR)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WR_frm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Benutzerdefinierte Wechselrichterkennlinie"
        Me.grpETAWR.ResumeLayout(False)
        CType(Me.nudWRo2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudWRn2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudWRo3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudWRn3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudWRo4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudWRn4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudWRo5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudWRn5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudWRo6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudWRn6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpETAWR As System.Windows.Forms.GroupBox
    Friend WithEvents lblWRu1 As System.Windows.Forms.Label
    Friend WithEvents lblWRu2 As System.Windows.Forms.Label
    Friend WithEvents lblWRu3 As System.Windows.Forms.Label
    Friend WithEvents nudWRo2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudWRn2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudWRo3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudWRn3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudWRo4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudWRn4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudWRo5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudWRn5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudWRo6 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudWRn6 As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblWRKennlinienname As System.Windows.Forms.Label
    Friend WithEvents lblWRNennP As System.Windows.Forms.Label
    Friend WithEvents lblWrUmin As System.Windows.Forms.Label
    Friend WithEvents lblWrUmax As System.Windows.Forms.Label
    Friend WithEvents tboWRKennlinienname As System.Windows.Forms.TextBox
    Friend WithEvents tboWRNennP As System.Windows.Forms.TextBox
    Friend WithEvents tboWRUmin As System.Windows.Forms.TextBox
    Friend WithEvents tboWRUmax As System.Windows.Forms.TextBox
    Friend WithEvents btnWRlinie As System.Windows.Forms.Button
    Friend WithEvents btnWRlineopen As System.Windows.Forms.Button
    Friend WithEvents btnWRlinesave As System.Windows.Forms.Button
    Friend WithEvents btnwrclose As System.Windows.Forms.Button
    Friend WithEvents lblWRStatus As System.Windows.Forms.Label
    Friend WithEvents alleToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents openKennlinieWRdlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents saveKennlinieWRdlg As System.Windows.Forms.SaveFileDialog
End Class
