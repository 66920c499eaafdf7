Imports System.DirectoryServices
Imports VB = Microsoft.VisualBasic

Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

    Friend WithEvents radAUfisoliert As System.Windows.Forms.RadioButton
    Friend WithEvents radAuf3cmneu As System.Windows.Forms.RadioButton
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents gbmodulsuche As System.Windows.Forms.GroupBox
    Friend WithEvents lblueberModuldatenbank As System.Windows.Forms.Label
    Friend WithEvents btnModulClear As System.Windows.Forms.Button
    Friend WithEvents btninvClear As System.Windows.Forms.Button
    Public WithEvents cbBenDefWRnutzen As System.Windows.Forms.CheckBox
    Friend WithEvents grpInverterunknown As System.Windows.Forms.GroupBox
    Friend WithEvents grpInvknown As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents grpexportfile As System.Windows.Forms.GroupBox
    Friend WithEvents btnexport As System.Windows.Forms.Button
    Friend WithEvents cbxml As System.Windows.Forms.CheckBox
    Friend WithEvents cbcsv As System.Windows.Forms.CheckBox
    Friend WithEvents cbexcel As System.Windows.Forms.CheckBox
    Friend WithEvents tabvergleich As System.Windows.Forms.TabPage
    Friend WithEvents btnvergleichDatei2 As System.Windows.Forms.Button
    Friend WithEvents btnvergleichDatei1 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Public WithEvents Chart1 As SysaVo.ChartFX.Chart
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblberech As System.Windows.Forms.Label
    Friend WithEvents lblgele As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnFrwd As System.Windows.Forms.Button
    Friend WithEvents btnFfwd As System.Windows.Forms.Button
    Friend WithEvents chartVergleich2 As SysaVo.ChartFX.Chart
    Friend WithEvents chartVergleich1 As SysaVo.ChartFX.Chart
    Friend WithEvents btnvergleich1vor As System.Windows.Forms.Button
    Friend WithEvents btnvergleich1zurück As System.Windows.Forms.Button
    Friend WithEvents btnvergleich2vor As System.Windows.Forms.Button
    Friend WithEvents btnvergleichzurück As System.Windows.Forms.Button
    Friend WithEvents btnrwd2 As System.Windows.Forms.Button
    Friend WithEvents btnfwd2 As System.Windows.Forms.Button
    Friend WithEvents cbvergleich2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbvergleich1 As System.Windows.Forms.ComboBox
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents grpinsertInverter As System.Windows.Forms.GroupBox
    Friend WithEvents txtinvname As System.Windows.Forms.TextBox
    Friend WithEvents txtinvhersteller As System.Windows.Forms.TextBox
    Friend WithEvents grpInsertModul As System.Windows.Forms.GroupBox
    Friend WithEvents gpvergleich1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbVergleich1Pmpp As System.Windows.Forms.CheckBox
    Friend WithEvents cbVergleich1I As System.Windows.Forms.CheckBox
    Friend WithEvents cbVergleich1U As System.Windows.Forms.CheckBox
    Friend WithEvents cbVergleich1tmes As System.Windows.Forms.CheckBox
    Friend WithEvents cbVergleich1Ptot As System.Windows.Forms.CheckBox
    Friend WithEvents gpvergleich2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbVergleich2pmpp As System.Windows.Forms.CheckBox
    Friend WithEvents cbVergleich2I As System.Windows.Forms.CheckBox
    Friend WithEvents cbVergleich2U As System.Windows.Forms.CheckBox
End Class
