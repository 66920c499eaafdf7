Partial Class SLMRead
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SLMRead))
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.ReadStart = New System.Windows.Forms.Button()
        Me.cboPorts = New System.Windows.Forms.ComboBox()
        Me.cboBR = New System.Windows.Forms.ComboBox()
        Me.LabelCOMPort = New System.Windows.Forms.Label()
        Me.LabelBaudRate = New System.Windows.Forms.Label()
        Me.ReadResult = New System.Windows.Forms.TextBox()
        Me.btnbeenden = New System.Windows.Forms.Button()
        Me.btnmanulese = New System.Windows.Forms.Button()
        Me.cbübertragung = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnset = New System.Windows.Forms.Button()
        Me.btnreadclock = New System.Windows.Forms.Button()
        Me.Grpmessmodus = New System.Windows.Forms.GroupBox()
        Me.rbdatenlogger = New System.Windows.Forms.RadioButton()
        Me.rbmittel = New System.Windows.Forms.RadioButton()
        Me.rbmaximum = New System.Windows.Forms.RadioButton()
        Me.grptemp = New System.Windows.Forms.GroupBox()
        Me.rbC = New System.Windows.Forms.RadioButton()
        Me.rbF = New System.Windows.Forms.RadioButton()
        Me.grpintervall = New System.Windows.Forms.GroupBox()
        Me.rb1h = New System.Windows.Forms.RadioButton()
        Me.rb6min = New System.Windows.Forms.RadioButton()
        Me.rb1min = New System.Windows.Forms.RadioButton()
        Me.rb10sec = New System.Windows.Forms.RadioButton()
        Me.grpautooff = New System.Windows.Forms.GroupBox()
        Me.rbAutoON = New System.Windows.Forms.RadioButton()
        Me.rbAutoOFF = New System.Windows.Forms.RadioButton()
        Me.grpcelltype = New System.Windows.Forms.GroupBox()
        Me.rbamorph = New System.Windows.Forms.RadioButton()
        Me.rbpoly = New System.Windows.Forms.RadioButton()
        Me.rbmono = New System.Windows.Forms.RadioButton()
        Me.btnkalib = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnmacsuchen = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cbmanuell = New System.Windows.Forms.CheckBox()
        Me.pblesen = New System.Windows.Forms.ProgressBar()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbmessungstarten = New System.Windows.Forms.CheckBox()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.grpuhr = New System.Windows.Forms.GroupBox()
        Me.grpkali = New System.Windows.Forms.GroupBox()
        Me.grplesen = New System.Windows.Forms.GroupBox()
        Me.cbmanu = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblconect = New System.Windows.Forms.Label()
        Me.Grpmessmodus.SuspendLayout()
        Me.grptemp.SuspendLayout()
        Me.grpintervall.SuspendLayout()
        Me.grpautooff.SuspendLayout()
        Me.grpcelltype.SuspendLayout()
        Me.grpuhr.SuspendLayout()
        Me.grpkali.SuspendLayout()
        Me.grplesen.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ReadStart
        '
        Me.ReadStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReadStart.Location = New System.Drawing.Point(26, 24)
        Me.ReadStart.Name = "ReadStart"
        Me.ReadStart.Size = New System.Drawing.Size(307, 30)
        Me.ReadStart.TabIndex = 0
        Me.ReadStart.Text = "Auslesen Starten"
        Me.ReadStart.UseVisualStyleBackColor = True
        '
        'cboPorts
        '
        Me.cboPorts.FormattingEnabled = True
        Me.cboPorts.Location = New System.Drawing.Point(26, 397)
        Me.cboPorts.Name = "cboPorts"
        Me.cboPorts.Size = New System.Drawing.Size(66, 23)
        Me.cboPorts.TabIndex = 2
        '
        'cboBR
        '
        Me.cboBR.FormattingEnabled = True
        Me.cboBR.Location = New System.Drawing.Point(26, 440)
        Me.cboBR.Name = "cboBR"
        Me.cboBR.Size = New System.Drawing.Size(66, 23)
        Me.cboBR.TabIndex = 3
        '
        'LabelCOMPort
        '
        Me.LabelCOMPort.AutoSize = True
        Me.LabelCOMPort.Location = New System.Drawing.Point(23, 376)
        Me.LabelCOMPort.Name = "LabelCOMPort"
        Me.LabelCOMPort.Size = New System.Drawing.Size(29, 15)
        Me.LabelCOMPort.TabIndex = 4
        Me.LabelCOMPort.Text = "Port"
        '
        'LabelBaudRate
        '
        Me.LabelBaudRate.AutoSize = True
        Me.LabelBaudRate.Location = New System.Drawing.Point(23, 421)
        Me.LabelBaudRate.Name = "LabelBaudRate"
        Me.LabelBaudRate.Size = New System.Drawing.Size(62, 15)
        Me.LabelBaudRate.TabIndex = 5
        Me.LabelBaudRate.Text = "BaudRate"
        '
        'ReadResult
        '
        Me.ReadResult.Location = New System.Drawing.Point(26, 60)
        Me.ReadResult.Multiline = True
        Me.ReadResult.Name = "ReadResult"
        Me.ReadResult.Size = New System.Drawing.Size(307, 192)
        Me.ReadResult.TabIndex = 6
        '
        'btnbeenden
        '
        Me.btnbeenden.Location = New System.Drawing.Point(1067, 567)
        Me.btnbeenden.Name = "btnbeenden"
        Me.btnbeenden.Size = New System.Drawing.Size(116, 35)
        Me.btnbeenden.TabIndex = 7
        Me.btnbeenden.Text = "Beenden"
        Me.btnbeenden.UseVisualStyleBackColor = True
        '
        'btnmanulese
        '
        Me.btnmanulese.Enabled = False
        Me.btnmanulese.Location = New System.Drawing.Point(26, 473)
        Me.btnmanulese.Name = "btnmanulese"
        Me.btnmanulese.Size = New System.Drawing.Size(141, 35)
        Me.btnmanulese.TabIndex = 8
        Me.btnmanulese.Text = "Manuell auslesen"
        Me.btnmanulese.UseVisualStyleBackColor = True
        '
        'cbübertragung
        '
        Me.cbübertragung.FormattingEnabled = True
        Me.cbübertragung.Location = New System.Drawing.Point(26, 349)
        Me.cbübertragung.Name = "cbübertragung"
        Me.cbübertragung.Size = New System.Drawing.Size(141, 23)
        Me.cbübertragung.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 323)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 15)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Übertragungsart"
        '
        'btnset
        '
        Me.btnset.Location = New System.Drawing.Point(196, 179)
        Me.btnset.Name = "btnset"
        Me.btnset.Size = New System.Drawing.Size(96, 71)
        Me.btnset.TabIndex = 19
        Me.btnset.Text = "MelteVouhr synchronisieren mit Rechneruhr"
        Me.btnset.UseVisualStyleBackColor = True
        '
        'btnreadclock
        '
        Me.btnreadclock.Location = New System.Drawing.Point(29, 179)
        Me.btnreadclock.Name = "btnreadclock"
        Me.btnreadclock.Size = New System.Drawing.Size(94, 71)
        Me.btnreadclock.TabIndex = 28
        Me.btnreadclock.Text = "Read Clock"
        Me.btnreadclock.UseVisualStyleBackColor = True
        '
        'Grpmessmodus
        '
        Me.Grpmessmodus.Controls.Add(Me.rbdatenlogger)
        Me.Grpmessmodus.Controls.Add(Me.rbmittel)
        Me.Grpmessmodus.Controls.Add(Me.rbmaximum)
        Me.Grpmessmodus.Location = New System.Drawing.Point(20, 325)
        Me.Grpmessmodus.Name = "Grpmessmodus"
        Me.Grpmessmodus.Size = New System.Drawing.Size(304, 58)
        Me.Grpmessmodus.TabIndex = 38
        Me.Grpmessmodus.TabStop = False
        Me.Grpmessmodus.Text = "Messmodus"
        '
        'rbdatenlogger
        '
        Me.rbdatenlogger.AutoSize = True
        Me.rbdatenlogger.Location = New System.Drawing.Point(217, 25)
        Me.rbdatenlogger.Name = "rbdatenlogger"
        Me.rbdatenlogger.Size = New System.Drawing.Size(93, 19)
        Me.rbdatenlogger.TabIndex = 20
        Me.rbdatenlogger.TabStop = True
        Me.rbdatenlogger.Text = "Datenlogger"
        Me.rbdatenlogger.UseVisualStyleBackColor = True
        '
        'rbmittel
        '
        Me.rbmittel.AutoSize = True
        Me.rbmittel.Location = New System.Drawing.Point(102, 27)
        Me.rbmittel.Name = "rbmittel"
        Me.rbmittel.Size = New System.Drawing.Size(78, 19)
        Me.rbmittel.TabIndex = 19
        Me.rbmittel.TabStop = True
        Me.rbmittel.Text = "Mittelwert"
        Me.rbmittel.UseVisualStyleBackColor = True
        '
        'rbmaximum
        '
        Me.rbmaximum.AutoSize = True
        Me.rbmaximum.Location = New System.Drawing.Point(11, 28)
        Me.rbmaximum.Name = "rbmaximum"
        Me.rbmaximum.Size = New System.Drawing.Size(81, 19)
        Me.rbmaximum.TabIndex = 18
        Me.rbmaximum.TabStop = True
        Me.rbmaximum.Text = "Maximum"
        Me.rbmaximum.UseVisualStyleBackColor = True
        '
        'grptemp
        '
        Me.grptemp.Controls.Add(Me.rbC)
        Me.grptemp.Controls.Add(Me.rbF)
        Me.grptemp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grptemp.Location = New System.Drawing.Point(20, 117)
        Me.grptemp.Name = "grptemp"
        Me.grptemp.Size = New System.Drawing.Size(304, 58)
        Me.grptemp.TabIndex = 37
        Me.grptemp.TabStop = False
        Me.grptemp.Text = "Temperature mode [°C,°F]"
        '
        'rbC
        '
        Me.rbC.AutoSize = True
        Me.rbC.Location = New System.Drawing.Point(151, 27)
        Me.rbC.Name = "rbC"
        Me.rbC.Size = New System.Drawing.Size(38, 19)
        Me.rbC.TabIndex = 1
        Me.rbC.TabStop = True
        Me.rbC.Text = "°C"
        Me.rbC.UseVisualStyleBackColor = True
        '
        'rbF
        '
        Me.rbF.AutoSize = True
        Me.rbF.Location = New System.Drawing.Point(11, 27)
        Me.rbF.Name = "rbF"
        Me.rbF.Size = New System.Drawing.Size(37, 19)
        Me.rbF.TabIndex = 0
        Me.rbF.TabStop = True
        Me.rbF.Text = "°F"
        Me.rbF.UseVisualStyleBackColor = True
        '
        'grpintervall
        '
        Me.grpintervall.Controls.Add(Me.rb1h)
        Me.grpintervall.Controls.Add(Me.rb6min)
        Me.grpintervall.Controls.Add(Me.rb1min)
        Me.grpintervall.Controls.Add(Me.rb10sec)
        Me.grpintervall.Location = New System.Drawing.Point(20, 63)
        Me.grpintervall.Name = "grpintervall"
        Me.grpintervall.Size = New System.Drawing.Size(304, 48)
        Me.grpintervall.TabIndex = 36
        Me.grpintervall.TabStop = False
        Me.grpintervall.Text = "Storage interval"
        '
        'rb1h
        '
        Me.rb1h.AutoSize = True
        Me.rb1h.Location = New System.Drawing.Point(217, 25)
        Me.rb1h.Name = "rb1h"
        Me.rb1h.Size = New System.Drawing.Size(42, 19)
        Me.rb1h.TabIndex = 3
        Me.rb1h.TabStop = True
        Me.rb1h.Text = "1 h"
        Me.rb1h.UseVisualStyleBackColor = True
        '
        'rb6min
        '
        Me.rb6min.AutoSize = True
        Me.rb6min.Location = New System.Drawing.Point(161, 24)
        Me.rb6min.Name = "rb6min"
        Me.rb6min.Size = New System.Drawing.Size(56, 19)
        Me.rb6min.TabIndex = 2
        Me.rb6min.TabStop = True
        Me.rb6min.Text = "6 min"
        Me.rb6min.UseVisualStyleBackColor = True
        '
        'rb1min
        '
        Me.rb1min.AutoSize = True
        Me.rb1min.Location = New System.Drawing.Point(91, 23)
        Me.rb1min.Name = "rb1min"
        Me.rb1min.Size = New System.Drawing.Size(56, 19)
        Me.rb1min.TabIndex = 1
        Me.rb1min.TabStop = True
        Me.rb1min.Text = "1 min"
        Me.rb1min.UseVisualStyleBackColor = True
        '
        'rb10sec
        '
        Me.rb10sec.AutoSize = True
        Me.rb10sec.Location = New System.Drawing.Point(11, 23)
        Me.rb10sec.Name = "rb10sec"
        Me.rb10sec.Size = New System.Drawing.Size(61, 19)
        Me.rb10sec.TabIndex = 0
        Me.rb10sec.TabStop = True
        Me.rb10sec.Text = "10 sec"
        Me.rb10sec.UseVisualStyleBackColor = True
        '
        'grpautooff
        '
        Me.grpautooff.Controls.Add(Me.rbAutoON)
        Me.grpautooff.Controls.Add(Me.rbAutoOFF)
        Me.grpautooff.Location = New System.Drawing.Point(20, 181)
        Me.grpautooff.Name = "grpautooff"
        Me.grpautooff.Size = New System.Drawing.Size(304, 58)
        Me.grpautooff.TabIndex = 35
        Me.grpautooff.TabStop = False
        Me.grpautooff.Text = "Auto Power_OFF mode"
        '
        'rbAutoON
        '
        Me.rbAutoON.AutoSize = True
        Me.rbAutoON.Location = New System.Drawing.Point(11, 25)
        Me.rbAutoON.Name = "rbAutoON"
        Me.rbAutoON.Size = New System.Drawing.Size(43, 19)
        Me.rbAutoON.TabIndex = 15
        Me.rbAutoON.TabStop = True
        Me.rbAutoON.Text = "ON"
        Me.rbAutoON.UseVisualStyleBackColor = True
        '
        'rbAutoOFF
        '
        Me.rbAutoOFF.AutoSize = True
        Me.rbAutoOFF.Location = New System.Drawing.Point(151, 28)
        Me.rbAutoOFF.Name = "rbAutoOFF"
        Me.rbAutoOFF.Size = New System.Drawing.Size(48, 19)
        Me.rbAutoOFF.TabIndex = 14
        Me.rbAutoOFF.TabStop = True
        Me.rbAutoOFF.Text = "OFF"
        Me.rbAutoOFF.UseVisualStyleBackColor = True
        '
        'grpcelltype
        '
        Me.grpcelltype.Controls.Add(Me.rbamorph)
        Me.grpcelltype.Controls.Add(Me.rbpoly)
        Me.grpcelltype.Controls.Add(Me.rbmono)
        Me.grpcelltype.Location = New System.Drawing.Point(20, 261)
        Me.grpcelltype.Name = "grpcelltype"
        Me.grpcelltype.Size = New System.Drawing.Size(304, 58)
        Me.grpcelltype.TabIndex = 34
        Me.grpcelltype.TabStop = False
        Me.grpcelltype.Text = "Silicium typ selector "
        '
        'rbamorph
        '
        Me.rbamorph.AutoSize = True
        Me.rbamorph.Location = New System.Drawing.Point(217, 23)
        Me.rbamorph.Name = "rbamorph"
        Me.rbamorph.Size = New System.Drawing.Size(75, 19)
        Me.rbamorph.TabIndex = 20
        Me.rbamorph.TabStop = True
        Me.rbamorph.Text = "Amorphe"
        Me.rbamorph.UseVisualStyleBackColor = True
        '
        'rbpoly
        '
        Me.rbpoly.AutoSize = True
        Me.rbpoly.Location = New System.Drawing.Point(102, 23)
        Me.rbpoly.Name = "rbpoly"
        Me.rbpoly.Size = New System.Drawing.Size(78, 19)
        Me.rbpoly.TabIndex = 19
        Me.rbpoly.TabStop = True
        Me.rbpoly.Text = "Poly/Multi"
        Me.rbpoly.UseVisualStyleBackColor = True
        '
        'rbmono
        '
        Me.rbmono.AutoSize = True
        Me.rbmono.Location = New System.Drawing.Point(11, 23)
        Me.rbmono.Name = "rbmono"
        Me.rbmono.Size = New System.Drawing.Size(57, 19)
        Me.rbmono.TabIndex = 18
        Me.rbmono.TabStop = True
        Me.rbmono.Text = "Mono"
        Me.rbmono.UseVisualStyleBackColor = True
        '
        'btnkalib
        '
        Me.btnkalib.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnkalib.Location = New System.Drawing.Point(20, 421)
        Me.btnkalib.Name = "btnkalib"
        Me.btnkalib.Size = New System.Drawing.Size(304, 23)
        Me.btnkalib.TabIndex = 32
        Me.btnkalib.Text = "Parameter einstellen"
        Me.btnkalib.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(200, 333)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(146, 71)
        Me.Label7.TabIndex = 44
        Me.Label7.Text = "Für das manuelle Auslesen ist die Eingabe der Übertragungsart, des Ports und der " & _
            "Baudrate nötig !"
        '
        'btnmacsuchen
        '
        Me.btnmacsuchen.Location = New System.Drawing.Point(38, 3)
        Me.btnmacsuchen.Name = "btnmacsuchen"
        Me.btnmacsuchen.Size = New System.Drawing.Size(307, 31)
        Me.btnmacsuchen.TabIndex = 45
        Me.btnmacsuchen.Text = "verfügbaren MelteVo suchen"
        Me.btnmacsuchen.UseVisualStyleBackColor = True
        '
        'cbmanuell
        '
        Me.cbmanuell.AutoSize = True
        Me.cbmanuell.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbmanuell.Location = New System.Drawing.Point(38, 326)
        Me.cbmanuell.Name = "cbmanuell"
        Me.cbmanuell.Size = New System.Drawing.Size(330, 20)
        Me.cbmanuell.TabIndex = 46
        Me.cbmanuell.Text = "Manuelles Auslesen aktivieren (only RS232)"
        Me.cbmanuell.UseVisualStyleBackColor = True
        '
        'pblesen
        '
        Me.pblesen.Location = New System.Drawing.Point(12, 569)
        Me.pblesen.Maximum = 10000
        Me.pblesen.Name = "pblesen"
        Me.pblesen.Size = New System.Drawing.Size(1038, 32)
        Me.pblesen.TabIndex = 48
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(17, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(307, 40)
        Me.Label2.TabIndex = 49
        Me.Label2.Text = "Parameter können NICHT während einer laufenden Langzeitmessung geändert werden!"
        '
        'cbmessungstarten
        '
        Me.cbmessungstarten.AutoSize = True
        Me.cbmessungstarten.Location = New System.Drawing.Point(20, 393)
        Me.cbmessungstarten.Name = "cbmessungstarten"
        Me.cbmessungstarten.Size = New System.Drawing.Size(124, 19)
        Me.cbmessungstarten.TabIndex = 50
        Me.cbmessungstarten.Text = "Messung starten?"
        Me.cbmessungstarten.UseVisualStyleBackColor = True
        '
        'grpuhr
        '
        Me.grpuhr.BackColor = System.Drawing.Color.Transparent
        Me.grpuhr.Controls.Add(Me.btnreadclock)
        Me.grpuhr.Controls.Add(Me.btnset)
        Me.grpuhr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpuhr.Location = New System.Drawing.Point(387, 45)
        Me.grpuhr.Name = "grpuhr"
        Me.grpuhr.Size = New System.Drawing.Size(342, 518)
        Me.grpuhr.TabIndex = 51
        Me.grpuhr.TabStop = False
        Me.grpuhr.Text = "Uhr des MelteVo stellen"
        '
        'grpkali
        '
        Me.grpkali.Controls.Add(Me.cbmessungstarten)
        Me.grpkali.Controls.Add(Me.Label2)
        Me.grpkali.Controls.Add(Me.Grpmessmodus)
        Me.grpkali.Controls.Add(Me.grptemp)
        Me.grpkali.Controls.Add(Me.grpintervall)
        Me.grpkali.Controls.Add(Me.grpautooff)
        Me.grpkali.Controls.Add(Me.grpcelltype)
        Me.grpkali.Controls.Add(Me.btnkalib)
        Me.grpkali.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpkali.Location = New System.Drawing.Point(746, 45)
        Me.grpkali.Name = "grpkali"
        Me.grpkali.Size = New System.Drawing.Size(384, 516)
        Me.grpkali.TabIndex = 52
        Me.grpkali.TabStop = False
        Me.grpkali.Text = "MelteVo kalibieren und Messung starten. "
        '
        'grplesen
        '
        Me.grplesen.Controls.Add(Me.cbmanu)
        Me.grplesen.Controls.Add(Me.Panel1)
        Me.grplesen.Controls.Add(Me.Label7)
        Me.grplesen.Controls.Add(Me.Label1)
        Me.grplesen.Controls.Add(Me.cbübertragung)
        Me.grplesen.Controls.Add(Me.btnmanulese)
        Me.grplesen.Controls.Add(Me.ReadResult)
        Me.grplesen.Controls.Add(Me.LabelBaudRate)
        Me.grplesen.Controls.Add(Me.LabelCOMPort)
        Me.grplesen.Controls.Add(Me.cboBR)
        Me.grplesen.Controls.Add(Me.cboPorts)
        Me.grplesen.Controls.Add(Me.ReadStart)
        Me.grplesen.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grplesen.Location = New System.Drawing.Point(12, 45)
        Me.grplesen.Name = "grplesen"
        Me.grplesen.Size = New System.Drawing.Size(354, 518)
        Me.grplesen.TabIndex = 53
        Me.grplesen.TabStop = False
        Me.grplesen.Text = "Daten aus MelteVo auslesen "
        '
        'cbmanu
        '
        Me.cbmanu.AutoSize = True
        Me.cbmanu.Location = New System.Drawing.Point(26, 295)
        Me.cbmanu.Name = "cbmanu"
        Me.cbmanu.Size = New System.Drawing.Size(15, 14)
        Me.cbmanu.TabIndex = 46
        Me.cbmanu.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblconect)
        Me.Panel1.Location = New System.Drawing.Point(26, 254)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(307, 35)
        Me.Panel1.TabIndex = 45
        '
        'lblconect
        '
        Me.lblconect.AutoSize = True
        Me.lblconect.Location = New System.Drawing.Point(51, 9)
        Me.lblconect.Name = "lblconect"
        Me.lblconect.Size = New System.Drawing.Size(0, 15)
        Me.lblconect.TabIndex = 0
        '
        'SLMRead
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1192, 613)
        Me.ControlBox = False
        Me.Controls.Add(Me.grplesen)
        Me.Controls.Add(Me.grpkali)
        Me.Controls.Add(Me.grpuhr)
        Me.Controls.Add(Me.pblesen)
        Me.Controls.Add(Me.cbmanuell)
        Me.Controls.Add(Me.btnmacsuchen)
        Me.Controls.Add(Me.btnbeenden)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SLMRead"
        Me.Text = "MelteVo Interface"
        Me.Grpmessmodus.ResumeLayout(False)
        Me.Grpmessmodus.PerformLayout()
        Me.grptemp.ResumeLayout(False)
        Me.grptemp.PerformLayout()
        Me.grpintervall.ResumeLayout(False)
        Me.grpintervall.PerformLayout()
        Me.grpautooff.ResumeLayout(False)
        Me.grpautooff.PerformLayout()
        Me.grpcelltype.ResumeLayout(False)
        Me.grpcelltype.PerformLayout()
        Me.grpuhr.ResumeLayout(False)
        Me.grpkali.ResumeLayout(False)
        Me.grpkali.PerformLayout()
        Me.grplesen.ResumeLayout(False)
        Me.grplesen.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
