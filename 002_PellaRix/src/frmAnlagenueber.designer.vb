<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAnlagenueber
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAnlagenueber))
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.radtxt = New System.Windows.Forms.RadioButton()
        Me.radsld = New System.Windows.Forms.RadioButton()
        Me.radcsv = New System.Windows.Forms.RadioButton()
        Me.radexcel = New System.Windows.Forms.RadioButton()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnduchsuchen = New System.Windows.Forms.Button()
        Me.txtpfad = New System.Windows.Forms.TextBox()
        Me.SerialPort2 = New System.IO.Ports.SerialPort(Me.components)
        Me.btnstop = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnstart = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cbports = New System.Windows.Forms.ComboBox()
        Me.lbltmes = New System.Windows.Forms.Label()
        Me.lblptot = New System.Windows.Forms.Label()
        Me.lbltext = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SerialPort1
        '
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.radtxt)
        Me.GroupBox1.Controls.Add(Me.radsld)
        Me.GroupBox1.Controls.Add(Me.radcsv)
        Me.GroupBox1.Controls.Add(Me.radexcel)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0I, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(7, 109)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(231, 79)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Export"
        '
        'radtxt
        '
        Me.radtxt.AutoSize = True
        Me.radtxt.Location = New System.Drawing.Point(120, 53)
        Me.radtxt.Name = "radtxt"
        Me.radtxt.Size = New System.Drawing.Size(43, 19)
        Me.radtxt.TabIndex = 3
        Me.radtxt.TabStop = True
        Me.radtxt.Text = ".txt"
        Me.radtxt.UseVisualStyleBackColor = True
        '
        'radsld
        '
        Me.radsld.AutoSize = True
        Me.radsld.Enabled = False
        Me.radsld.Location = New System.Drawing.Point(6, 53)
        Me.radsld.Name = "radsld"
        Me.radsld.Size = New System.Drawing.Size(77, 19)
        Me.radsld.TabIndex = 2
        Me.radsld.TabStop = True
        Me.radsld.Text = "PellaRix"
        Me.radsld.UseVisualStyleBackColor = True
        '
        'radcsv
        '
        Me.radcsv.AutoSize = True
        Me.radcsv.Location = New System.Drawing.Point(120, 19)
        Me.radcsv.Name = "radcsv"
        Me.radcsv.Size = New System.Drawing.Size(48, 19)
        Me.radcsv.TabIndex = 1
        Me.radcsv.TabStop = True
        Me.radcsv.Text = ".csv"
        Me.radcsv.UseVisualStyleBackColor = True
        '
        'radexcel
        '
        Me.radexcel.AutoSize = True
        Me.radexcel.Location = New System.Drawing.Point(6, 19)
        Me.radexcel.Name = "radexcel"
        Me.radexcel.Size = New System.Drawing.Size(56, 19)
        Me.radexcel.TabIndex = 0
        Me.radexcel.TabStop = True
        Me.radexcel.Text = "Excel"
        Me.radexcel.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0I, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(121, 15)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Pfad und Dateiname"
        '
        'btnduchsuchen
        '
        Me.btnduchsuchen.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0I, Byte))
        Me.btnduchsuchen.Location = New System.Drawing.Point(6, 71)
        Me.btnduchsuchen.Name = "btnduchsuchen"
        Me.btnduchsuchen.Size = New System.Drawing.Size(101, 20)
        Me.btnduchsuchen.TabIndex = 11
        Me.btnduchsuchen.Text = "Durchsuchen"
        Me.btnduchsuchen.UseVisualStyleBackColor = True
        '
        'txtpfad
        '
        Me.txtpfad.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0I, Byte))
        Me.txtpfad.Location = New System.Drawing.Point(6, 45)
        Me.txtpfad.Name = "txtpfad"
        Me.txtpfad.Size = New System.Drawing.Size(232, 21)
        Me.txtpfad.TabIndex = 10
        '
        'SerialPort2
        '
        '
        'btnstop
        '
        Me.btnstop.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0I, Byte))
        Me.btnstop.Location = New System.Drawing.Point(163, 283)
        Me.btnstop.Name = "btnstop"
        Me.btnstop.Size = New System.Drawing.Size(75, 23)
        Me.btnstop.TabIndex = 9
        Me.btnstop.Text = "STOP"
        Me.btnstop.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0I, Byte))
        Me.Label1.Location = New System.Drawing.Point(4, 207)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(31, 15)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Port"
        '
        'btnstart
        '
        Me.btnstart.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0I, Byte))
        Me.btnstart.Location = New System.Drawing.Point(7, 283)
        Me.btnstart.Name = "btnstart"
        Me.btnstart.Size = New System.Drawing.Size(75, 23)
        Me.btnstart.TabIndex = 2
        Me.btnstart.Text = "START"
        Me.btnstart.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.GroupBox1)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.btnduchsuchen)
        Me.GroupBox2.Controls.Add(Me.txtpfad)
        Me.GroupBox2.Controls.Add(Me.btnstop)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.cbports)
        Me.GroupBox2.Controls.Add(Me.btnstart)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0I, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(12, 31)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(276, 348)
        Me.GroupBox2.TabIndex = 19
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Einstellungen"
        '
        'cbports
        '
        Me.cbports.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0I, Byte))
        Me.cbports.FormattingEnabled = True
        Me.cbports.Location = New System.Drawing.Point(7, 223)
        Me.cbports.Name = "cbports"
        Me.cbports.Size = New System.Drawing.Size(231, 23)
        Me.cbports.TabIndex = 4
        '
        'lbltmes
        '
        Me.lbltmes.BackColor = System.Drawing.Color.Transparent
        Me.lbltmes.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0I, Byte))
        Me.lbltmes.Image = CType(resources.GetObject("lbltmes.Image"), System.Drawing.Image)
        Me.lbltmes.Location = New System.Drawing.Point(605, 183)
        Me.lbltmes.Name = "lbltmes"
        Me.lbltmes.Size = New System.Drawing.Size(85, 44)
        Me.lbltmes.TabIndex = 23
        '
        'lblptot
        '
        Me.lblptot.BackColor = System.Drawing.Color.Transparent
        Me.lblptot.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0I, Byte))
        Me.lblptot.Image = CType(resources.GetObject("lblptot.Image"), System.Drawing.Image)
        Me.lblptot.Location = New System.Drawing.Point(507, 183)
        Me.lblptot.Name = "lblptot"
        Me.lblptot.Size = New System.Drawing.Size(91, 44)
        Me.lblptot.TabIndex = 22
        '
        'lbltext
        '
        Me.lbltext.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0I, Byte))
        Me.lbltext.Image = CType(resources.GetObject("lbltext.Image"), System.Drawing.Image)
        Me.lbltext.Location = New System.Drawing.Point(504, 154)
        Me.lbltext.Name = "lbltext"
        Me.lbltext.Size = New System.Drawing.Size(188, 29)
        Me.lbltext.TabIndex = 21
        Me.lbltext.Text = "Ptot      Tmes"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(413, 31)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(367, 505)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 20
        Me.PictureBox1.TabStop = False
        '
        'frmAnlagenueber
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.Controls.Add(Me.lbltmes)
        Me.Controls.Add(Me.lblptot)
        Me.Controls.Add(Me.lbltext)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Name = "frmAnlagenueber"
        Me.Text = "System monitoring"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents radtxt As System.Windows.Forms.RadioButton
    Friend WithEvents radsld As System.Windows.Forms.RadioButton
    Friend WithEvents radcsv As System.Windows.Forms.RadioButton
    Friend WithEvents radexcel As System.Windows.Forms.RadioButton
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnduchsuchen As System.Windows.Forms.Button
    Friend WithEvents txtpfad As System.Windows.Forms.TextBox
    Friend WithEvents SerialPort2 As System.IO.Ports.SerialPort
    Friend WithEvents btnstop As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnstart As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbports As System.Windows.Forms.ComboBox
    Friend WithEvents lbltmes As System.Windows.Forms.Label
    Friend WithEvents lblptot As System.Windows.Forms.Label
    Friend WithEvents lbltext As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
