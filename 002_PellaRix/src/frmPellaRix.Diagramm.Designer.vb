Partial Class frmPellaRix
    Inherits System.Windows.Forms.Form

    Friend WithEvents ChcPtot As System.Windows.Forms.CheckBox
    Friend WithEvents ChcPmpp As System.Windows.Forms.CheckBox
    Friend WithEvents ChcUmpp As System.Windows.Forms.CheckBox
    friend WithEvents ChcTmes As System.Windows.Forms.CheckBox
    Friend WithEvents ChcTmod As System.Windows.Forms.CheckBox
    Friend WithEvents ChcPmppv As System.Windows.Forms.CheckBox
    Friend WithEvents menOptSprIt As System.Windows.Forms.MenuItem
    Friend WithEvents menOptSprEn As MenuItem
    Friend WithEvents tabChart As System.Windows.Forms.TabPage
    Friend WithEvents tabResultall As System.Windows.Forms.TabPage
    Friend WithEvents tabResultpart As System.Windows.Forms.TabPage
    Friend WithEvents dgResultAllTable As DataGrid
    Friend WithEvents lblNoDiagram As Label
    Friend WithEvents menOptReg As MenuItem
End Class
