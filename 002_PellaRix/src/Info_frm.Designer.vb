Partial Class Info_frm
    Inherits System.Windows.Forms.Form


    Private components As System.ComponentModel.IContainer

    'Usually the designer only supports a single page of code.
    'If you dare you can use more than one, but just remember it 
    '    is your responsability to keep all of your code pages
    '    working.

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Public WithEvents btnCloseInfo As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Info_frm))
        Me.btnCloseInfo = New System.Windows.Forms.Button
        Me.lblInfo = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnCloseInfo
        '
        Me.btnCloseInfo.Location = New System.Drawing.Point(184, 417)
        Me.btnCloseInfo.Name = "btnCloseInfo"
        Me.btnCloseInfo.Size = New System.Drawing.Size(75, 23)
        Me.btnCloseInfo.TabIndex = 0
        Me.btnCloseInfo.Text = "Schließen"
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(0, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(448, 414)
        Me.lblInfo.TabIndex = 1
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Info_frm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(448, 452)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.btnCloseInfo)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Info_frm"
        Me.Text = "PellaRix-Info"
        Me.ResumeLayout(False)

    End Sub

End Class
