<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class eta_frm
    Inherits System.Windows.Forms.Form

    'Overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents btnKennlinie_laden As System.Windows.Forms.Button
    Friend WithEvents btnKennlinie_Speichern As System.Windows.Forms.Button
    Friend WithEvents dgEtak As System.Windows.Forms.DataGrid
    Friend WithEvents openKennliniedlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveKennlinieDlg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents alleToolTips As System.Windows.Forms.ToolTip
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(eta_frm))
        Dim TitleDockable5 As SysaVo.ChartFX.TitleDockable = New SysaVo.ChartFX.TitleDockable
        Me.RB_low = New System.Windows.Forms.RadioButton
        Me.RB_middel = New System.Windows.Forms.RadioButton
        Me.RB_high = New System.Windows.Forms.RadioButton
        Me.TrackBarQ = New System.Windows.Forms.TrackBar
        Me.btnKennlinie_laden = New System.Windows.Forms.Button
        Me.btnKennlinie_Speichern = New System.Windows.Forms.Button
        Me.dgEtak = New System.Windows.Forms.DataGrid
        Me.openKennliniedlg = New System.Windows.Forms.OpenFileDialog
        Me.SaveKennlinieDlg = New System.Windows.Forms.SaveFileDialog
        Me.alleToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.TrackBarMax = New System.Windows.Forms.TrackBar
        Me.TrackBarMin = New System.Windows.Forms.TrackBar
        Me.TabControl2 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lbl_Info = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.lbl_save = New System.Windows.Forms.Label
        Me.lbl_Low_Offsetvalue = New System.Windows.Forms.Label
        Me.lbl_High_Offsetvalue = New System.Windows.Forms.Label
        Me.lbl_Low_Offset = New System.Windows.Forms.Label
        Me.lbl_High_Offset = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnCancelEta = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.dgAuswahl = New System.Windows.Forms.DataGrid
        Me.dgconfig = New System.Windows.Forms.DataGrid
        Me.lblModule_txt = New System.Windows.Forms.Label
        Me.lblModule_g = New System.Windows.Forms.Label
        Me.NumericMn = New System.Windows.Forms.NumericUpDown
        Me.NumericSn = New System.Windows.Forms.NumericUpDown
        Me.lblModule_n = New System.Windows.Forms.Label
        Me.lblModule_s = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.etachart = New SysaVo.ChartFX.Chart
        Me.btnCloseEta = New System.Windows.Forms.Button
        CType(Me.TrackBarQ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgEtak, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarMax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarMin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.dgAuswahl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgconfig, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericMn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericSn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'RB_low
        '
        Me.RB_low.AutoSize = True
        Me.RB_low.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RB_low.Location = New System.Drawing.Point(126, 94)
        Me.RB_low.Name = "RB_low"
        Me.RB_low.Size = New System.Drawing.Size(69, 22)
        Me.RB_low.TabIndex = 47
        Me.RB_low.TabStop = True
        Me.RB_low.Text = "niedrig"
        Me.RB_low.UseVisualStyleBackColor = True
        '
        'RB_middel
        '
        Me.RB_middel.AutoSize = True
        Me.RB_middel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RB_middel.Location = New System.Drawing.Point(126, 71)
        Me.RB_middel.Name = "RB_middel"
        Me.RB_middel.Size = New System.Drawing.Size(61, 22)
        Me.RB_middel.TabIndex = 46
        Me.RB_middel.TabStop = True
        Me.RB_middel.Text = "mittel"
        Me.RB_middel.UseVisualStyleBackColor = True
        '
        'RB_high
        '
        Me.RB_high.AutoSize = True
        Me.RB_high.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RB_high.Location = New System.Drawing.Point(126, 48)
        Me.RB_high.Name = "RB_high"
        Me.RB_high.Size = New System.Drawing.Size(59, 22)
        Me.RB_high.TabIndex = 45
        Me.RB_high.TabStop = True
        Me.RB_high.Text = "hoch"
        Me.RB_high.UseVisualStyleBackColor = True
        '
        'TrackBarQ
        '
        Me.TrackBarQ.AutoSize = False
        Me.TrackBarQ.Location = New System.Drawing.Point(33, 22)
        Me.TrackBarQ.Maximum = 100
        Me.TrackBarQ.Name = "TrackBarQ"
        Me.TrackBarQ.Size = New System.Drawing.Size(348, 53)
        Me.TrackBarQ.TabIndex = 44
        Me.TrackBarQ.Value = 25
        '
        'btnKennlinie_laden
        '
        Me.btnKennlinie_laden.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnKennlinie_laden.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnKennlinie_laden.Location = New System.Drawing.Point(213, 221)
        Me.btnKennlinie_laden.Name = "btnKennlinie_laden"
        Me.btnKennlinie_laden.Size = New System.Drawing.Size(146, 45)
        Me.btnKennlinie_laden.TabIndex = 10
        Me.btnKennlinie_laden.Text = "Kennlinien laden"
        '
        'btnKennlinie_Speichern
        '
        Me.btnKennlinie_Speichern.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnKennlinie_Speichern.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnKennlinie_Speichern.Location = New System.Drawing.Point(61, 221)
        Me.btnKennlinie_Speichern.Name = "btnKennlinie_Speichern"
        Me.btnKennlinie_Speichern.Size = New System.Drawing.Size(146, 45)
        Me.btnKennlinie_Speichern.TabIndex = 9
        Me.btnKennlinie_Speichern.Text = "Kennlinien speichern"
        '
        'dgEtak
        '
        Me.dgEtak.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgEtak.CaptionText = "Einstrahlungsabhängiger Wirkungsgrad"
        Me.dgEtak.DataMember = ""
        Me.dgEtak.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgEtak.Location = New System.Drawing.Point(3, 325)
        Me.dgEtak.Name = "dgEtak"
        Me.dgEtak.ReadOnly = True
        Me.dgEtak.Size = New System.Drawing.Size(420, 184)
        Me.dgEtak.TabIndex = 38
        '
        'openKennliniedlg
        '
        '
        'SaveKennlinieDlg
        '
        '
        'alleToolTips
        '
        Me.alleToolTips.ShowAlways = True
        '
        'TrackBarMax
        '
        Me.TrackBarMax.AutoSize = False
        Me.TrackBarMax.Location = New System.Drawing.Point(33, 81)
        Me.TrackBarMax.Maximum = 100
        Me.TrackBarMax.Name = "TrackBarMax"
        Me.TrackBarMax.Size = New System.Drawing.Size(348, 53)
        Me.TrackBarMax.TabIndex = 40
        Me.TrackBarMax.Value = 100
        '
        'TrackBarMin
        '
        Me.TrackBarMin.AutoSize = False
        Me.TrackBarMin.Location = New System.Drawing.Point(33, 140)
        Me.TrackBarMin.Maximum = 100
        Me.TrackBarMin.Name = "TrackBarMin"
        Me.TrackBarMin.Size = New System.Drawing.Size(348, 53)
        Me.TrackBarMin.TabIndex = 41
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage1)
        Me.TabControl2.Controls.Add(Me.TabPage2)
        Me.TabControl2.Location = New System.Drawing.Point(3, 13)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(420, 304)
        Me.TabControl2.TabIndex = 42
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.lbl_Info)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(412, 278)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Vordefinierte Kennlinie"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.RB_middel)
        Me.GroupBox1.Controls.Add(Me.RB_low)
        Me.GroupBox1.Controls.Add(Me.RB_high)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(396, 165)
        Me.GroupBox1.TabIndex = 49
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "dynamischer Wirkungsgrad"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(21, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 18)
        Me.Label2.TabIndex = 48
        Me.Label2.Text = "Modulqualität:"
        '
        'lbl_Info
        '
        Me.lbl_Info.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_Info.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Info.Location = New System.Drawing.Point(7, 181)
        Me.lbl_Info.Name = "lbl_Info"
        Me.lbl_Info.Padding = New System.Windows.Forms.Padding(10)
        Me.lbl_Info.Size = New System.Drawing.Size(399, 94)
        Me.lbl_Info.TabIndex = 48
        Me.lbl_Info.Text = "Der dynamische Wirkungsgrad gibt an, wie stark der Wirkungsgrad des gewählten Sola" & _
            "rmoduls im Schwachlichtbereich nachgibt"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lbl_save)
        Me.TabPage2.Controls.Add(Me.lbl_Low_Offsetvalue)
        Me.TabPage2.Controls.Add(Me.lbl_High_Offsetvalue)
        Me.TabPage2.Controls.Add(Me.lbl_Low_Offset)
        Me.TabPage2.Controls.Add(Me.lbl_High_Offset)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.btnKennlinie_Speichern)
        Me.TabPage2.Controls.Add(Me.TrackBarMin)
        Me.TabPage2.Controls.Add(Me.btnKennlinie_laden)
        Me.TabPage2.Controls.Add(Me.TrackBarMax)
        Me.TabPage2.Controls.Add(Me.TrackBarQ)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(412, 278)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Benutzerdefinierte Kennlinie"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lbl_save
        '
        Me.lbl_save.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_save.Location = New System.Drawing.Point(3, 196)
        Me.lbl_save.Name = "lbl_save"
        Me.lbl_save.Size = New System.Drawing.Size(409, 23)
        Me.lbl_save.TabIndex = 50
        Me.lbl_save.Text = "lbl_save"
        Me.lbl_save.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl_save.Visible = False
        '
        'lbl_Low_Offsetvalue
        '
        Me.lbl_Low_Offsetvalue.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_Low_Offsetvalue.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Low_Offsetvalue.Location = New System.Drawing.Point(185, 173)
        Me.lbl_Low_Offsetvalue.Name = "lbl_Low_Offsetvalue"
        Me.lbl_Low_Offsetvalue.Size = New System.Drawing.Size(77, 17)
        Me.lbl_Low_Offsetvalue.TabIndex = 49
        Me.lbl_Low_Offsetvalue.Text = "0 W/m²"
        Me.lbl_Low_Offsetvalue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbl_High_Offsetvalue
        '
        Me.lbl_High_Offsetvalue.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_High_Offsetvalue.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_High_Offsetvalue.Location = New System.Drawing.Point(185, 114)
        Me.lbl_High_Offsetvalue.Name = "lbl_High_Offsetvalue"
        Me.lbl_High_Offsetvalue.Size = New System.Drawing.Size(77, 17)
        Me.lbl_High_Offsetvalue.TabIndex = 48
        Me.lbl_High_Offsetvalue.Text = "1000 W/m²"
        Me.lbl_High_Offsetvalue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbl_Low_Offset
        '
        Me.lbl_Low_Offset.AutoSize = True
        Me.lbl_Low_Offset.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_Low_Offset.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Low_Offset.Location = New System.Drawing.Point(45, 173)
        Me.lbl_Low_Offset.Name = "lbl_Low_Offset"
        Me.lbl_Low_Offset.Size = New System.Drawing.Size(137, 17)
        Me.lbl_Low_Offset.TabIndex = 47
        Me.lbl_Low_Offset.Text = "Unterer Schwellwert:"
        '
        'lbl_High_Offset
        '
        Me.lbl_High_Offset.AutoSize = True
        Me.lbl_High_Offset.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_High_Offset.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_High_Offset.Location = New System.Drawing.Point(45, 114)
        Me.lbl_High_Offset.Name = "lbl_High_Offset"
        Me.lbl_High_Offset.Size = New System.Drawing.Size(134, 17)
        Me.lbl_High_Offset.TabIndex = 46
        Me.lbl_High_Offset.Text = "Oberer Schwellwert:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(45, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 17)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "Modulqualität"
        '
        'btnCancelEta
        '
        Me.btnCancelEta.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelEta.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancelEta.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelEta.Location = New System.Drawing.Point(873, 390)
        Me.btnCancelEta.Name = "btnCancelEta"
        Me.btnCancelEta.Size = New System.Drawing.Size(177, 50)
        Me.btnCancelEta.TabIndex = 43
        Me.btnCancelEta.Text = "Abbrechen"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(0, 1)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1076, 588)
        Me.TabControl1.TabIndex = 44
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Button2)
        Me.TabPage3.Controls.Add(Me.Button1)
        Me.TabPage3.Controls.Add(Me.dgAuswahl)
        Me.TabPage3.Controls.Add(Me.dgconfig)
        Me.TabPage3.Controls.Add(Me.lblModule_txt)
        Me.TabPage3.Controls.Add(Me.lblModule_g)
        Me.TabPage3.Controls.Add(Me.NumericMn)
        Me.TabPage3.Controls.Add(Me.NumericSn)
        Me.TabPage3.Controls.Add(Me.lblModule_n)
        Me.TabPage3.Controls.Add(Me.lblModule_s)
        Me.TabPage3.Controls.Add(Me.PictureBox1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(992, 543)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "Modulanordnung"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(776, 482)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(177, 58)
        Me.Button2.TabIndex = 49
        Me.Button2.Text = "Abbrechen"
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.Enabled = False
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(570, 482)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(177, 58)
        Me.Button1.TabIndex = 48
        Me.Button1.Text = "Übernehmen"
        '
        'dgAuswahl
        '
        Me.dgAuswahl.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgAuswahl.CaptionText = "Ihre Modulauswahl"
        Me.dgAuswahl.DataMember = ""
        Me.dgAuswahl.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgAuswahl.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgAuswahl.Location = New System.Drawing.Point(0, 0)
        Me.dgAuswahl.Name = "dgAuswahl"
        Me.dgAuswahl.ReadOnly = True
        Me.dgAuswahl.Size = New System.Drawing.Size(986, 84)
        Me.dgAuswahl.TabIndex = 39
        '
        'dgconfig
        '
        Me.dgconfig.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgconfig.CaptionText = "Anlagenkonfiguration"
        Me.dgconfig.DataMember = ""
        Me.dgconfig.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgconfig.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgconfig.Location = New System.Drawing.Point(0, 361)
        Me.dgconfig.Name = "dgconfig"
        Me.dgconfig.ReadOnly = True
        Me.dgconfig.Size = New System.Drawing.Size(986, 84)
        Me.dgconfig.TabIndex = 41
        '
        'lblModule_txt
        '
        Me.lblModule_txt.AutoSize = True
        Me.lblModule_txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModule_txt.Location = New System.Drawing.Point(222, 151)
        Me.lblModule_txt.Name = "lblModule_txt"
        Me.lblModule_txt.Size = New System.Drawing.Size(16, 17)
        Me.lblModule_txt.TabIndex = 47
        Me.lblModule_txt.Text = "1"
        '
        'lblModule_g
        '
        Me.lblModule_g.AutoSize = True
        Me.lblModule_g.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModule_g.Location = New System.Drawing.Point(19, 151)
        Me.lblModule_g.Name = "lblModule_g"
        Me.lblModule_g.Size = New System.Drawing.Size(155, 17)
        Me.lblModule_g.TabIndex = 46
        Me.lblModule_g.Text = "Anzahl Module gesamt:"
        '
        'NumericMn
        '
        Me.NumericMn.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericMn.Location = New System.Drawing.Point(225, 123)
        Me.NumericMn.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.NumericMn.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericMn.Name = "NumericMn"
        Me.NumericMn.Size = New System.Drawing.Size(58, 23)
        Me.NumericMn.TabIndex = 45
        Me.NumericMn.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumericSn
        '
        Me.NumericSn.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericSn.Location = New System.Drawing.Point(225, 97)
        Me.NumericSn.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.NumericSn.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericSn.Name = "NumericSn"
        Me.NumericSn.Size = New System.Drawing.Size(58, 23)
        Me.NumericSn.TabIndex = 44
        Me.NumericSn.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblModule_n
        '
        Me.lblModule_n.AutoSize = True
        Me.lblModule_n.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModule_n.Location = New System.Drawing.Point(19, 125)
        Me.lblModule_n.Name = "lblModule_n"
        Me.lblModule_n.Size = New System.Drawing.Size(171, 17)
        Me.lblModule_n.TabIndex = 43
        Me.lblModule_n.Text = "Anzahl Module pro String:"
        '
        'lblModule_s
        '
        Me.lblModule_s.AutoSize = True
        Me.lblModule_s.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModule_s.Location = New System.Drawing.Point(19, 99)
        Me.lblModule_s.Name = "lblModule_s"
        Me.lblModule_s.Size = New System.Drawing.Size(103, 17)
        Me.lblModule_s.TabIndex = 42
        Me.lblModule_s.Text = "Anzahl Strings:"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox1.Location = New System.Drawing.Point(389, 68)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(474, 303)
        Me.PictureBox1.TabIndex = 40
        Me.PictureBox1.TabStop = False
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.btnCancelEta)
        Me.TabPage4.Controls.Add(Me.etachart)
        Me.TabPage4.Controls.Add(Me.btnCloseEta)
        Me.TabPage4.Controls.Add(Me.TabControl2)
        Me.TabPage4.Controls.Add(Me.dgEtak)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(1068, 562)
        Me.TabPage4.TabIndex = 0
        Me.TabPage4.Text = "Dynamischer Wirkungsgrad"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'etachart
        '
        Me.etachart.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.etachart.BorderEffect = CType(1, SysaVo.ChartFX.BorderEffect)
        Me.etachart.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.etachart.Location = New System.Drawing.Point(429, 23)
        Me.etachart.Name = "etachart"
        Me.etachart.Size = New System.Drawing.Size(621, 371)
        Me.etachart.TabIndex = 50
        Me.etachart.Titles.AddRange(New SysaVo.ChartFX.TitleDockable() {TitleDockable5})
        '
        'btnCloseEta
        '
        Me.btnCloseEta.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCloseEta.Enabled = False
        Me.btnCloseEta.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCloseEta.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCloseEta.Location = New System.Drawing.Point(653, 390)
        Me.btnCloseEta.Name = "btnCloseEta"
        Me.btnCloseEta.Size = New System.Drawing.Size(177, 50)
        Me.btnCloseEta.TabIndex = 43
        Me.btnCloseEta.Text = "Übernehmen"
        '
        'eta_frm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(1088, 601)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "eta_frm"
        Me.Text = "Modulkennlinie"
        CType(Me.TrackBarQ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgEtak, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarMax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarMin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.dgAuswahl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgconfig, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericMn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericSn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TrackBarQ As System.Windows.Forms.TrackBar
    Friend WithEvents TrackBarMax As System.Windows.Forms.TrackBar
    Friend WithEvents TrackBarMin As System.Windows.Forms.TrackBar
    Friend WithEvents RB_high As System.Windows.Forms.RadioButton
    Friend WithEvents RB_low As System.Windows.Forms.RadioButton
    Friend WithEvents RB_middel As System.Windows.Forms.RadioButton
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents btnCancelEta As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbl_High_Offsetvalue As System.Windows.Forms.Label
    Friend WithEvents lbl_Low_Offset As System.Windows.Forms.Label
    Friend WithEvents lbl_High_Offset As System.Windows.Forms.Label
    Friend WithEvents lbl_Low_Offsetvalue As System.Windows.Forms.Label
    Friend WithEvents lbl_Info As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lbl_save As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents dgAuswahl As System.Windows.Forms.DataGrid
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents dgconfig As System.Windows.Forms.DataGrid
    Friend WithEvents lblModule_s As System.Windows.Forms.Label
    Friend WithEvents lblModule_txt As System.Windows.Forms.Label
    Friend WithEvents lblModule_g As System.Windows.Forms.Label
    Friend WithEvents NumericMn As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericSn As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblModule_n As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnCloseEta As System.Windows.Forms.Button
    Friend WithEvents etachart As SysaVo.ChartFX.Chart
    Friend WithEvents Button2 As System.Windows.Forms.Button
End Class
