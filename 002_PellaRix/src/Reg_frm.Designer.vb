Partial Class Reg_frm
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents RegBox As System.Windows.Forms.TextBox
    Friend WithEvents btnRegOk As System.Windows.Forms.Button
    Friend WithEvents btnRegCancel As System.Windows.Forms.Button
    Friend WithEvents lblReg As System.Windows.Forms.Label

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Reg_frm))
        Me.lblReg = New System.Windows.Forms.Label
        Me.RegBox = New System.Windows.Forms.TextBox
        Me.btnRegOk = New System.Windows.Forms.Button
        Me.btnRegCancel = New System.Windows.Forms.Button
        Me.RegBox2 = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'lblReg
        '
        Me.lblReg.Location = New System.Drawing.Point(8, 8)
        Me.lblReg.Name = "lblReg"
        Me.lblReg.Size = New System.Drawing.Size(288, 64)
        Me.lblReg.TabIndex = 0
        Me.lblReg.Text = "Bitte geben Sie hier den Freischaltcode für Ihr Messgerät ein!"
        '
        'RegBox
        '
        Me.RegBox.Location = New System.Drawing.Point(8, 72)
        Me.RegBox.Name = "RegBox"
        Me.RegBox.Size = New System.Drawing.Size(96, 20)
        Me.RegBox.TabIndex = 1
        '
        'btnRegOk
        '
        Me.btnRegOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRegOk.Location = New System.Drawing.Point(112, 72)
        Me.btnRegOk.Name = "btnRegOk"
        Me.btnRegOk.Size = New System.Drawing.Size(75, 23)
        Me.btnRegOk.TabIndex = 2
        Me.btnRegOk.Text = "OK"
        '
        'btnRegCancel
        '
        Me.btnRegCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRegCancel.Location = New System.Drawing.Point(200, 72)
        Me.btnRegCancel.Name = "btnRegCancel"
        Me.btnRegCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnRegCancel.TabIndex = 3
        Me.btnRegCancel.Text = "Abbrechen"
        '
        'RegBox2
        '
        Me.RegBox2.Location = New System.Drawing.Point(8, 104)
        Me.RegBox2.Name = "RegBox2"
        Me.RegBox2.Size = New System.Drawing.Size(264, 20)
        Me.RegBox2.TabIndex = 4
        Me.RegBox2.Visible = False
        '
        'Reg_frm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(288, 126)
        Me.ControlBox = False
        Me.Controls.Add(Me.RegBox2)
        Me.Controls.Add(Me.btnRegCancel)
        Me.Controls.Add(Me.btnRegOk)
        Me.Controls.Add(Me.RegBox)
        Me.Controls.Add(Me.lblReg)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Reg_frm"
        Me.Text = "PellaRix Registrierung"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RegBox2 As System.Windows.Forms.TextBox
End Class
