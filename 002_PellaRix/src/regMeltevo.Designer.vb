<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class regMeltevo
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
    Friend WithEvents lblmeltevo As System.Windows.Forms.Label

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblmeltevo = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblmeltevo
        '
        Me.lblmeltevo.AutoSize = True
        Me.lblmeltevo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmeltevo.Location = New System.Drawing.Point(39, 21)
        Me.lblmeltevo.Name = "lblmeltevo"
        Me.lblmeltevo.Size = New System.Drawing.Size(0, 16)
        Me.lblmeltevo.TabIndex = 0
        '
        'regMeltevo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(223, 206)
        Me.Controls.Add(Me.lblmeltevo)
        Me.Name = "regMeltevo"
        Me.Text = "registrierte Meltevo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
